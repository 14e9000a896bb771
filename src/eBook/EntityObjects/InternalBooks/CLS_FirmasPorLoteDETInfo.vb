' Holds one detail row of a signature batch, linking a document (IdDocumento) to a batch (IdLote)
' with a returned flag.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_FirmasPorLoteDETInfo
#Region "Campos de la Base De datos"
    Public Class FieldName
        ''' <summary>
        ''' The key column is "NUM_DOC", not "Id".
        ''' </summary>
        Public Const Id = "NUM_DOC"

        Public Const IdDocumento = "IdDocumento"
        Public Const IdLote = "IdLote"
        Public Const Devuelto = "Devuelto"
    End Class
#End Region

    Public Property Id As Integer
    Public Property IdDocumento As Integer
    Public Property IdLote As Integer
    Public Property Devuelto As Boolean

End Class
End Namespace
