' Holds one permission entry: its Id, index number, description and owning system Id, with
' FieldName giving the field name for each property.
Namespace ABCP.EntityObjects
Public Class CLS_PermissionInfo

    Public Property Id As Integer

    Public Property Index As Integer

    Public Property Description As String = String.Empty

    Public Property SystemId As Integer


    Public Class FieldName
        Public Const Id As String = "ID"
        Public Const Index As String = "PERMISO"
        Public Const Description As String = "DESPERMIT"
        Public Const SystemId As String = "CVESIST"
    End Class

End Class
End Namespace
