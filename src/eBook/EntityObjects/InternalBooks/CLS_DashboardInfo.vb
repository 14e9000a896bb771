' Describes one dashboard: its identity, name, description, XML content and XML name, an update
' flag and a dashboard category, along with the column names under which those values are stored.
' The constructor switches UpdateByChk on, and every string starts as String.Empty rather than
' Nothing.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_DashboardInfo

#Region "Constructores"

    Public Sub New()
        ' Boolean fields default to False, so this line is what makes a new dashboard start with
        ' UpdateByChk set to True.
        UpdateByChk = True
    End Sub

#End Region

#Region "Nombre de los campos"

    Public Class FieldName
        ''' <summary>
        ''' The column names mix cases (num_doc, name and description beside XMLContent, UpdateByChk
        ''' and DashboardType), so keep them exactly as written when mapping.
        ''' </summary>
        Public Const Id As String = "num_doc"
        Public Const Name As String = "name"
        Public Const Description As String = "description"
        Public Const XMLContent As String = "XMLContent"
        Public Const XMLName As String = "XMLName"
        Public Const UpdateByChk As String = "UpdateByChk"
        Public Const DashboardType As String = "DashboardType"
    End Class

#End Region

#Region "Atributos"

    Private mId As Integer
    Private mName As String = String.Empty
    Private mDescription As String = String.Empty
    Private mXMLContent As String = String.Empty
    Private mXMLName As String = String.Empty
    Private mUpdateByChk As Boolean
    ''' <summary>
    ''' This field has no initializer, so a new dashboard has DashboardsDeUsuario, the enum's zero
    ''' member, as its type.
    ''' </summary>
    Private mDashboardType As eDashboardType

#End Region

#Region "Propiedades"

    Public Property Id() As Integer
        Get
            Return Me.mId
        End Get
        Set(ByVal value As Integer)
            Me.mId = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return Me.mName
        End Get
        Set(ByVal value As String)
            Me.mName = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return Me.mDescription
        End Get
        Set(ByVal value As String)
            Me.mDescription = value
        End Set
    End Property

    Public Property XMLContent() As String
        Get
            Return Me.mXMLContent
        End Get
        Set(ByVal value As String)
            Me.mXMLContent = value
        End Set
    End Property

    Public Property XMLName() As String
        Get
            Return Me.mXMLName
        End Get
        Set(ByVal value As String)
            Me.mXMLName = value
        End Set
    End Property

    Public Property UpdateByChk() As Boolean
        Get
            Return Me.mUpdateByChk
        End Get
        Set(ByVal value As Boolean)
            Me.mUpdateByChk = value
        End Set
    End Property

    Public Property DashboardType() As eDashboardType
        Get
            Return Me.mDashboardType
        End Get
        Set(ByVal value As eDashboardType)
            Me.mDashboardType = value
        End Set
    End Property


#End Region

#Region "Tipos de datos"

    ''' <summary>
    ''' Because the enum is nested in the class, outside code refers to it as
    ''' CLS_DashboardInfo.eDashboardType. Its members take the implicit values 0, 1 and 2 in
    ''' declaration order.
    ''' </summary>
    Public Enum eDashboardType
        DashboardsDeUsuario
        DashboardsDeLosModulos
        DashboardsInternos
    End Enum

#End Region

End Class
End Namespace
