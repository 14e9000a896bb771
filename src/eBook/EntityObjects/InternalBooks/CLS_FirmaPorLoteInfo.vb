' Holds one batch of signatures, with its key, description, folio, signature cycle, step and
' signing date. FieldName maps the scalar properties to their columns. Detalle carries the batch's
' detail rows.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_FirmaPorLoteInfo

#Region "Campos de la Base De datos"
    Public Class FieldName
        Public Const Id = "NUM_DOC"

        Public Const ClaveLote = "ClaveLote"
        Public Const DescripcionLote = "DescripcionLote"
        Public Const FechaFirmado As String = "FechaFirmado"

        Public Const FolioLote = "FolioLote"
        Public Const CicloFirmaId = "CicloFirmaId"
        Public Const Paso = "Paso"

    End Class
#End Region

    Public Property Id As Integer
    Public Property ClaveLote As String
    Public Property DescripcionLote As String

    Public Property FechaFirmado As Date
    Public Property FolioLote As Integer
    Public Property CicloFirmaId As Integer
    Public Property Paso As Integer

#Region "objetos de Negocio en Control"
    ''' <summary>
    ''' Detalle has no FieldName entry, and it is Nothing until assigned.
    ''' </summary>
    Public Property Detalle As List(Of CLS_FirmasPorLoteDETInfo)

#End Region

End Class
End Namespace
