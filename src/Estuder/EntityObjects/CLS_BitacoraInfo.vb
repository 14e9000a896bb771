' Holds one log entry: who wrote it, when, what kind of event it was, its text and the station it
' came from. FieldName pairs each property with a column name.
Namespace Estuder.EntityObjects
Public Class CLS_BitacoraInfo

    ''' <summary>
    ''' Members carry explicit numbers 1 to 13 and none is 0, so a LogType left at its default of 0
    ''' matches no named member.
    ''' </summary>
    Public Enum eType
        Login = 1
        Logout = 2
        EnterMenuOption = 3
        ExitMenuOption = 4
        SystemConfiguration = 5
        Process = 6
        GeneralError = 7
        FirmaDeDocumento = 8
        ClickABoton = 9
        Execute = 10
        Backup = 11
        Satellites = 12
        Chk_Version = 13
    End Enum
    ''' <summary>
    ''' Most column names differ from the property names. For example, Message pairs with DescBita
    ''' and Station with NetBita; only Id is the same.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "Id"
        Public Const UserId As String = "UserBita"
        Public Const CreationDate As String = "FhaBita"
        Public Const LogType As String = "TipoBita"
        Public Const Message As String = "DescBita"
        Public Const Station As String = "NetBita"
    End Class
    Public Property Id As Integer
    Public Property UserId As Integer
    Public Property CreationDate As Date
    Public Property LogType As eType
    Public Property Message As String
    Public Property Station As String

End Class
End Namespace
