' Holds general settings: an id, whether front replication is allowed, and the next client code.
' Each setting has a constant that names its column.
Namespace CRM.EntityObjects

Public Class CLS_GeneralConfigInfo
'''<summary>Campo Clave</summary>
Public Const Field_Id As String = "num_doc"
Public Property Id As Integer

 
'''<summary>Campo FrontReplication</summary>
Public Const Field_AllowFrontReplication As String = "FrontReplication"
Public Property AllowFrontReplication As Boolean

    Public Property ClientNextCode As String = String.Empty


    Public Const Field_ClientNextCode As String = "ClientNextCode"

End Class

End Namespace
