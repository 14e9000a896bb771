' Describes one button placed on a visual menu: its key, name, description, button type, focus
' color, X/Y coordinates and linked IdOpcion. FieldName maps each property one for one to a column
' name. CLS_MenuVisualInfo.Botones holds lists of these objects.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_MenuVisualBotonInfo

    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const IdMenuVisual As String = "IdMenuVisual"
        Public Const Clave As String = "Clave"
        Public Const Nombre As String = "Nombre"
        Public Const Descripcion As String = "Descripcion"
        Public Const TipoBoton As String = "TipoBoton"
        Public Const ColorFoco As String = "ColorFoco"
        Public Const CoordenadaX As String = "CoordenadaX"
        Public Const CoordenadaY As String = "CoordenadaY"
        Public Const IdOpcion As String = "IdOpcion"

    End Class

    ''' <summary>
    ''' Members take implicit values 0, 1 and 2 in declaration order, so inserting or reordering
    ''' members changes the number behind each name.
    ''' </summary>
    Public Enum eTipoBoton
        Boton
        Foco
        Link
    End Enum

    ''' <summary>
    ''' Morado is 0 through Naranja 7; as with eTipoBoton, these numbers follow declaration order.
    ''' </summary>
    Public Enum eColorFoco
        Morado
        Rosa
        Amarillo
        Azul
        Gris
        Verde
        Rojo
        Naranja
    End Enum

    Public Property Id As Integer
    Public Property IdMenuVisual As Integer
    Public Property Clave As String
    Public Property Nombre As String
    Public Property Descripcion As String
    Public Property TipoBoton As eTipoBoton
    Public Property ColorFoco As eColorFoco
    Public Property CoordenadaX As Integer
    Public Property CoordenadaY As Integer
    Public Property IdOpcion As Integer

End Class
End Namespace
