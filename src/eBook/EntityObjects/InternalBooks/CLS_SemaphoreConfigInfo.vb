' Holds one semaphore configuration record: identity and descriptive text, workspace and schedule
' ids, and a filter id, report id and description for each of green, yellow and red, plus a
' principal report id and a Boolean flag. The nested constants give the field name string for each
' property.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_SemaphoreConfigInfo
#Region "Class members"

    ''' <summary>
    ''' Each constant's text equals its property's name except Id, which maps to NUM_DOC.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const Code As String = "Codigo"
        Public Const Name As String = "Nombre"
        Public Const Description As String = "Descripcion"
        Public Const WorkspaceId As String = "WorkspaceId"
        Public Const ScheduleId As String = "ScheduleId"
        Public Const GreenFilterId As String = "GreenFilterId"
        Public Const YellowFilterId As String = "YellowFilterId"
        Public Const RedFilterId As String = "RedFilterId"
        Public Const ReportGreenId As String = "ReportGreenId"
        Public Const ReportYellowId As String = "ReportYellowId"
        Public Const ReportRedId As String = "ReportRedId"
        Public Const PrincipalReportId As String = "PrincipalReportId"
        Public Const DescriptionGreen As String = "DescriptionGreen"
        Public Const DescriptionYellow As String = "DescriptionYellow"
        Public Const DescriptionRed As String = "DescriptionRed"
        Public Const UsarAgenda As String = "UsarAgenda"
    End Class

#End Region

#Region "Properties"
    ''' <summary>
    ''' Auto-implemented properties start at their defaults until set: zero for Integer, Nothing for
    ''' String and False for Boolean.
    ''' </summary>
    Property Id As Integer
    Property Code As String
    Property Name As String
    Property Description As String
    Property WorkspaceId As Integer
    Property ScheduleId As Integer
    ''' <summary>
    ''' Green, yellow and red each have a matching filter id, report id and description, so the
    ''' three colours form parallel sets.
    ''' </summary>
    Property GreenFilterId As Integer
    Property YellowFilterId As Integer
    Property RedFilterId As Integer
    Property ReportGreenId As Integer
    Property ReportYellowId As Integer
    Property ReportRedId As Integer
    Property PrincipalReportId As Integer
    Property DescriptionGreen As String
    Property DescriptionYellow As String
    Property DescriptionRed As String
    Property UsarAgenda As Boolean
#End Region
End Class
End Namespace
