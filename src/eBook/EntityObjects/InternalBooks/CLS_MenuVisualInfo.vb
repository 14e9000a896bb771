' Holds a visual menu and its buttons. FieldName covers only the scalar columns, so Imagen and
' Botones have no column name here.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_MenuVisualInfo

    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const Clave As String = "Clave"
        Public Const Nombre As String = "Nombre"
        Public Const Descripcion As String = "Descripcion"
        Public Const NombreImagen As String = "NombreImagen"

    End Class

    Public Property Id As Integer
    Public Property Clave As String
    Public Property Nombre As String
    Public Property Descripcion As String
    Public Property NombreImagen As String
    Public Property Imagen As Byte()
    ''' <summary>
    ''' Starts as Nothing, so a list must be assigned before buttons are added.
    ''' </summary>
    Public Property Botones As List(Of CLS_MenuVisualBotonInfo)

End Class
End Namespace
