' Holds one system's Id, code, description and working path; the three String properties start as
' Nothing, and FieldName gives the field name for each property.
Namespace ABCP.EntityObjects
Public Class CLS_SystemInfo

    Public Property Id As Integer

    Public Property Code As String

    Public Property Description As String

    Public Property WorkingPath As String

    Public Class FieldName
        Public Const Id As String = "ID"
        Public Const Code As String = "CVESIS99"
        Public Const Description As String = "DESSIS99"
        Public Const WorkingPath As String = "DIRTRA99"

    End Class

End Class
End Namespace
