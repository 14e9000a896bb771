' Links one user to one group with a status and creation details; FieldName gives a field name for
' each of the six core properties, while ClaveGroup and Iniciales have none.
Namespace ABCP.EntityObjects
Public Class CLS_RelGroupUserInfo

    Public Property Id As Long

    Public Property GroupId As Integer

    Public Property UserId As Integer

    ''' <summary>
    ''' Active is 0, so a new link reads Active until Status is set.
    ''' </summary>
    Public Enum eStatus
        Active = 0
        Inactive = 1
    End Enum

    Public Property Status As eStatus

    Public Property CreateDate As Date

    Public Property CreateUser As Integer

    Public Property ClaveGroup As String = String.Empty

    Public Property Iniciales As String

    Public Class FieldName
        Public Const Id As String = "Id"
        Public Const GroupId As String = "Group_Id"
        Public Const UserId As String = "User_Id"
        Public Const Status As String = "Status"
        Public Const CreateDate As String = "Create_Date"
        Public Const CreateUser As String = "Create_User"

    End Class

End Class
End Namespace
