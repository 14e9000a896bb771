' Carries one signature-history record for a document, with its signing group, cycle, step,
' encrypted signature and cancellation data, while FieldName pairs each property with the column
' name it is stored under.
Imports LORVAVEX.MINETRA.ProcLorvavex.eBook.EntityObjects

Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_HistorialDeFirmasInfo

   Property Id As Integer
   Property FechaVisto As Date
   Property Iniciales As String
   Property GrupoFirmante As Integer
   Property DocId As Integer
   Property Ciclo As Integer
   Property FirmaEncriptada As String
   Property Cancelada As Integer
   Property FechaCancelacion As Date
   Property GrupoOrden As Integer
   Property DocumentoBookId As Integer
   Property OrdenPaso As Integer
   Property Devuelto As Boolean

   ''' <summary>
   ''' Column names differ from property names for Id, DocId and Ciclo, so those three cannot be
   ''' found by property name.
   ''' </summary>
   Class FieldName
      Public Const Id As String = "NUM_DOC"
      Public Const FechaVisto As String = "FechaVisto"
      Public Const Iniciales As String = "Iniciales"
      Public Const GrupoFirmante As String = "GrupoFirmante"
      ''' <summary>
      ''' Visual Basic ignores case, so FieldName.DocId also resolves to this docId constant.
      ''' </summary>
      Public Const docId As String = "IdDocumento"
      Public Const Ciclo As String = "IdCiclo"
      Public Const FirmaEncriptada As String = "FirmaEncriptada"
      Public Const Cancelada As String = "Cancelada"
      Public Const FechaCancelacion As String = "FechaCancelacion"
      Public Const GrupoOrden As String = "GrupoOrden"
      Public Const DocumentoBookId As String = "DocumentoBookId"
      Public Const OrdenPaso As String = "OrdenPaso"
      Public Const Devuelto As String = "Devuelto"
   End Class

End Class

End Namespace
