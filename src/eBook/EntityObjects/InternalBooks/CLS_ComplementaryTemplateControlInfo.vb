' Holds the layout and data-binding description of one extra control placed on a template page:
' its kind, caption, page and position, size, tab order, where its data comes from, and a list of
' field-to-prompt relations. Every member is a plain field behind a read/write property with no
' validation, so any value a caller assigns is stored as is, including negative coordinates or
' sizes. Each relation entry is a CLS_ComplementaryTemplateControlRelationInfo that pairs a source
' field name with a target prompt.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_ComplementaryTemplateControlInfo


#Region "Tipos de datos"


    ''' <summary>
    ''' The members take the implicit values DataGrid = 0 and Label = 1, so a new instance whose
    ''' ControlType is never set reports DataGrid.
    ''' </summary>
    Public Enum eTemplateComplementaryControlTypes
        DataGrid
        Label
    End Enum

    ''' <summary>
    ''' None is the zero member, so a fresh instance has SourceType None and SourceId 0 until both
    ''' are assigned.
    ''' </summary>
    Public Enum eControlSourceTypes
        None
        Report
        Book
        View
    End Enum

#End Region

#Region "Atributos"

    Private mId As Integer
    Private mControlType As eTemplateComplementaryControlTypes
    Private mName As String
    Private mCaption As String
    ''' <summary>
    ''' Coordinates, page index and size are Short, so their values are limited to the range -32768
    ''' to 32767.
    ''' </summary>
    Private mCoordX As Short
    Private mCoordY As Short
    Private mTemplateId As Integer
    Private mPageIndex As Short
    ''' <summary>
    ''' Height and Width start at 112 and 100 rather than zero, so a control created without an
    ''' explicit size still has a nonzero area.
    ''' </summary>
    Private mHeight As Short = 112
    Private mWidth As Short = 100
    Private mSourceType As eControlSourceTypes
    Private mSourceId As Integer
    Private mTabIndex As Integer
    ''' <summary>
    ''' No list is created here, so Relations returns Nothing until a caller assigns one, and code
    ''' that adds relations must set the list first.
    ''' </summary>
    Private mRelations As List(Of CLS_ComplementaryTemplateControlRelationInfo)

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

    Public Property ControlType() As eTemplateComplementaryControlTypes
        Get
            Return Me.mControlType
        End Get
        Set(ByVal value As eTemplateComplementaryControlTypes)
            Me.mControlType = value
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

    Public Property Caption() As String
        Get
            Return Me.mCaption
        End Get
        Set(ByVal value As String)
            Me.mCaption = value
        End Set
    End Property

    Public Property CoordX() As Short
        Get
            Return Me.mCoordX
        End Get
        Set(ByVal value As Short)
            Me.mCoordX = value
        End Set
    End Property

    Public Property CoordY() As Short
        Get
            Return Me.mCoordY
        End Get
        Set(ByVal value As Short)
            Me.mCoordY = value
        End Set
    End Property

    Public Property TemplateId() As Integer
        Get
            Return Me.mTemplateId
        End Get
        Set(ByVal value As Integer)
            Me.mTemplateId = value
        End Set
    End Property

    Public Property PageIndex() As Short
        Get
            Return Me.mPageIndex
        End Get
        Set(ByVal value As Short)
            Me.mPageIndex = value
        End Set
    End Property

    Public Property Height() As Short
        Get
            Return Me.mHeight
        End Get
        Set(ByVal value As Short)
            Me.mHeight = value
        End Set
    End Property

    Public Property Width() As Short
        Get
            Return Me.mWidth
        End Get
        Set(ByVal value As Short)
            Me.mWidth = value
        End Set
    End Property

    Public Property SourceType() As eControlSourceTypes
        Get
            Return Me.mSourceType
        End Get
        Set(ByVal value As eControlSourceTypes)
            Me.mSourceType = value
        End Set
    End Property

    Public Property SourceId() As Integer
        Get
            Return Me.mSourceId
        End Get
        Set(ByVal value As Integer)
            Me.mSourceId = value
        End Set
    End Property

    Public Property TabIndex() As Integer
        Get
            Return Me.mTabIndex
        End Get
        Set(ByVal value As Integer)
            Me.mTabIndex = value
        End Set
    End Property

    Public Property Relations() As List(Of CLS_ComplementaryTemplateControlRelationInfo)
        Get
            Return Me.mRelations
        End Get
        Set(ByVal value As List(Of CLS_ComplementaryTemplateControlRelationInfo))
            Me.mRelations = value
        End Set
    End Property

#End Region

End Class
End Namespace
