' Holds one filter question: its variable name, prompt text, data type, source table and field,
' comparison operator, default value, report id, help id and environment variable, plus the
' Obligatorio, SoloLectura, FiltroPadre and AyudaMultiple settings. FieldsNames lists the column
' name behind each value. Several property names differ from their column constants and backing
' fields, so mappings should follow the pairs shown here rather than matching names.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_DashboardQuestionInfo

#Region "Campos"
    ''' <summary>
    ''' Most column names are upper case, but Obligatorio, SoloLectura, FiltroPadre and
    ''' AyudaMultiple keep mixed case, so case-sensitive lookups must use these exact strings.
    ''' </summary>
    Public Class FieldsNames
        Public Const Id As String = "ID"
        Public Const FilterNAme As String = "VARIABLE"
        Public Const Description As String = "DESCRIPCION"
        Public Const FieldType As String = "TIPO_DATO"
        Public Const FieldTable As String = "TABLADATO"
        Public Const FieldName As String = "CAMPO"
        ''' <summary>
        ''' The square brackets let the keyword Operator serve as a constant name. The matching
        ''' property is CompareOperator.
        ''' </summary>
        Public Const [Operator] As String = "COMPARATIVO"
        Public Const DefaultValue As String = "DEFVALUE"
        Public Const ReportId As String = "ID_CONF"
        Public Const HelpId As String = "HELPID"
        ''' <summary>
        ''' The constant and the field are spelled EnviromentVariable while the property is
        ''' EnvironmentVariable. All three refer to the same Integer value.
        ''' </summary>
        Public Const EnviromentVariable As String = "ENVIRONMENTVARIABLE"
        Public Const Obligatorio As String = "Obligatorio"
        Public Const SoloLectura As String = "SoloLectura"
        Public Const FiltroPadre As String = "FiltroPadre"
        Public Const AyudaMultiple As String = "AyudaMultiple"
    End Class
#End Region

#Region "Atributos"
    Private mId As Integer
    Private mFilterNAme As String
    Private mDescription As String
    Private mFieldType As String
    Private mFieldTable As String
    Private mFieldName As String
    Private mOperator As String
    Private mDefaultValue As String
    Private mReportId As Integer
    Private mHelpId As Integer
    Private mEnviromentVariable As Integer
    Private mSoloLectura As Boolean
    Private mObligatorio As Boolean
    ''' <summary>
    ''' Only FiltroPadre starts as String.Empty. The other string fields are Nothing until assigned,
    ''' so code that reads them must allow for Nothing.
    ''' </summary>
    Private mFiltroPadre As String = String.Empty
    Private mAyudaMultiple As Boolean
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

    Public Property FilterName() As String
        Get
            Return Me.mFilterNAme
        End Get
        Set(ByVal value As String)
            Me.mFilterNAme = value
        End Set
    End Property

    ''' <summary>
    ''' FilterPrompt reads and writes mDescription, the value stored under the DESCRIPCION column,
    ''' so Description and FilterPrompt name the same data.
    ''' </summary>
    Public Property FilterPrompt() As String
        Get
            Return Me.mDescription
        End Get
        Set(ByVal value As String)
            Me.mDescription = value
        End Set
    End Property

    Public Property FieldType() As String
        Get
            Return Me.mFieldType
        End Get
        Set(ByVal value As String)
            Me.mFieldType = value
        End Set
    End Property

    Public Property FieldTable() As String
        Get
            Return Me.mFieldTable
        End Get
        Set(ByVal value As String)
            Me.mFieldTable = value
        End Set
    End Property

    Public Property FieldName() As String
        Get
            Return Me.mFieldName
        End Get
        Set(ByVal value As String)
            Me.mFieldName = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes mOperator, the value under the COMPARATIVO column, as free text with no check
    ''' against any set of operators.
    ''' </summary>
    Public Property CompareOperator() As String
        Get
            Return Me.mOperator
        End Get
        Set(ByVal value As String)
            Me.mOperator = value
        End Set
    End Property

    Public Property DefaultValue() As String
        Get
            Return Me.mDefaultValue
        End Get
        Set(ByVal value As String)
            Me.mDefaultValue = value
        End Set
    End Property

    Public Property ReportId() As Integer
        Get
            Return Me.mReportId
        End Get
        Set(ByVal value As Integer)
            Me.mReportId = value
        End Set
    End Property

    Public Property HelpId() As Integer
        Get
            Return Me.mHelpId
        End Get
        Set(ByVal value As Integer)
            Me.mHelpId = value
        End Set
    End Property

    Public Property EnvironmentVariable() As Integer
        Get
            Return Me.mEnviromentVariable
        End Get
        Set(ByVal value As Integer)
            Me.mEnviromentVariable = value
        End Set
    End Property
    ''' <summary>
    ''' These four properties use the same names as their column constants, unlike some of the
    ''' properties above.
    ''' </summary>
    Public Property SoloLectura As Boolean
        Get
            Return mSoloLectura
        End Get
        Set(ByVal value As Boolean)
            mSoloLectura = value
        End Set
    End Property
    Public Property Obligatorio As Boolean
        Get
            Return mObligatorio
        End Get
        Set(ByVal value As Boolean)
            mObligatorio = value
        End Set
    End Property
    Public Property FiltroPadre As String
        Get
            Return mFiltroPadre
        End Get
        Set(ByVal value As String)
            mFiltroPadre = value
        End Set
    End Property
    Public Property AyudaMultiple As Boolean
        Get
            Return mAyudaMultiple
        End Get
        Set(value As Boolean)
            mAyudaMultiple = value
        End Set
    End Property
#End Region


End Class
End Namespace
