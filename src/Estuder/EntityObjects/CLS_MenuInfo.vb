' Describes one menu option: its id, parent id, code, name, description, active flag and program
' code. FieldName holds the matching column names.
Namespace Estuder.EntityObjects

Public Class CLS_MenuInfo

    ''' <summary>
    ''' All column names except Id end in 00. IsShortcut, Permit and SystemId have no constant here.
    ''' </summary>
    Class FieldName
        Public Const Id As String = "Id"
        Public Const ParentId As String = "IdPadre00"
        Public Const Code As String = "Claves00"
        Public Const OptionName As String = "Opcion00"
        Public Const OptionDescription As String = "Descri00"
        Public Const IsActive As String = "Activa00"
        Public Const ProgramCode As String = "ProgramCode00"
    End Class

    Public Property Id As Integer
    Public Property ParentId As Integer
    Public Property Code As String = String.Empty
    Public Property OptionName As String = String.Empty
    Public Property Description As String = String.Empty
    Public Property IsActive As Boolean
    Public Property IsShortcut As Boolean
    Public Property Permit As Integer
    Public Property SystemId As Integer
    ''' <summary>
    ''' ProgramCode has no initializer, so unlike Code, OptionName and Description it starts as
    ''' Nothing rather than an empty string.
    ''' </summary>
    Public Property ProgramCode As String

End Class
End Namespace
