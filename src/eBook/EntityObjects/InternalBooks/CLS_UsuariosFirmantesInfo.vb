' Holds a user entry with user id, initials, name and group id, plus constants naming its columns;
' Id maps to "NUM_DOC" and is kept distinct from IdUsuario.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_UsuariosFirmantesInfo
#Region "Campos"
    Public Property Id As Integer
    Public Property IdUsuario As Integer
    Public Property Iniciales As String
    Public Property Nombre As String
    Public Property IdGrupo As Integer

    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const IdUsuario As String = "IdUsuario"
        Public Const Iniciales As String = "Iniciales"
        Public Const Nombre As String = "Nombre"
        Public Const IdGrupo As String = "IdGrupo"
    End Class
#End Region
End Class
End Namespace
