' Holds an Id, Clave and Descripcion record plus constants naming its database columns; Id maps to
' the "Num_Doc" column.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_TipoMovimientosInfo
#Region "Campos"
    Public Property Id As Integer
    Public Property Clave As String
    Public Property Descripcion As String

    Public Class FieldNames
        Public Const Clave As String = "Clave"
        Public Const Descripcion As String = "Descripcion"
        Public Const Id As String = "Num_Doc"
    End Class
#End Region
End Class
End Namespace
