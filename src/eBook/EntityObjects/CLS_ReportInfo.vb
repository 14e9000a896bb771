' Holds one report definition as a plain set of auto-properties, with a nested class of string
' constants giving the field name that pairs with each property. Nothing here reads or writes
' data, so the initializers are the only logic. A new instance starts with empty strings in place
' of Nothing for its text settings, and with IsActive, ReporteX and ActualizarPorChk set to True.
Namespace eBook.EntityObjects

    Public Class CLS_ReportInfo

#Region " Names "


        ''' <summary>
        ''' The explicit values keep each member's integer fixed even if the members are reordered.
        ''' </summary>
        Public Enum eReportType
            ReportesDeUsuario = 0
            ReportesDeLosModulos = 1
            ReportesInternos = 2
        End Enum

        Public Class FieldsNames

            Public Const Id As String = "ID"
            Public Const Name As String = "NOMBRE"
            Public Const Configuration As String = "CADENA"
            Public Const Basico As String = "BASICO"
            Public Const SQLStatement As String = "SENTENCIASQL"
            Public Const ReporteX As String = "REPORTEX"
            ''' <summary>
            ''' The name "TABLERO" here pairs with the property BookWorkSpaceId.
            ''' </summary>
            Public Const BookWorkspaceId As String = "TABLERO"
            Public Const StoredProcedure As String = "STOREDPROC"
            Public Const IsActive As String = "ESTATUS"
            Public Const IsCommonTemplate As String = "COMMON_TEMPLATE"
            Public Const GenerateXls As String = "GENERATEXLS"
            Public Const GenerateXml As String = "GENERATEXML"
            ''' <summary>
            ''' The constant is named MailHelpId, but the matching property is IdMailHelp.
            ''' </summary>
            Public Const MailHelpId As String = "IdHelpMail"
            Public Const Description As String = "Description"
            Public Const ReportType As String = "ReportType"
            Public Const ActualizarPorChk As String = "ActualizarPorChk"

        End Class

#End Region

#Region " Attributes "

        Public Property Id As Integer
        ''' <summary>
        ''' Name has no initializer, so it is Nothing until set, unlike the string properties below
        ''' it.
        ''' </summary>
        Public Property Name As String
        Public Property Configuration As String = String.Empty
        Public Property IsBasic As Boolean = False
        Public Property SQLStatement As String = String.Empty
        Public Property ReporteX As Boolean = True
        Public Property BookWorkSpaceId As Integer
        Public Property StoredProcedure As String = String.Empty
        Public Property IsActive As Boolean = True
        Public Property IsCommonTemplate As Boolean = False
        Public Property GenerateXls As Boolean
        Public Property GenerateXml As Boolean
        Public Property IdMailHelp As Integer
        Public Property Description As String = String.Empty
        ''' <summary>
        ''' If this is never set, it holds 0, which is ReportesDeUsuario.
        ''' </summary>
        Public Property ReportType As eReportType
        Public Property ActualizarPorChk As Boolean = True

#End Region

    End Class
End Namespace
