' Holds one signature on a document: who signed, from which group, in which cycle and when,
' together with the signed value and its cancellation and return state. FieldName gives the
' database column for each property. Several column names differ from their property names, so
' mapping must go through these constants.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_FirmaDelDocumentoInfo

#Region "Campos de la Base De datos"
    Public Class FieldName
        ''' <summary>
        ''' The key column is "NUM_DOC", and DocId and Ciclo map to "IdDocumento" and "IdCiclo", not
        ''' to their own names.
        ''' </summary>
        Public Const Id = "NUM_DOC"

        Public Const FechaFirmado = "FechaFirmado"
        Public Const Iniciales = "Iniciales"
        Public Const GrupoFirmante = "GrupoFirmante"
        Public Const docId = "IdDocumento"
        Public Const Ciclo = "IdCiclo"

        Public Const FirmaEncriptada = "FirmaEncriptada"

        Public Const Cancelada = "Cancelada"
        Public Const FechaCancelacion = "FechaCancelacion"

        Public Const GrupoOrden = "GrupoOrden"
        Public Const DocumentoBookId = "DocumentoBookId"

        Public Const Devuelto As String = "Devuelto"
        Public Const FechaDevolucion = "FechaDevolucion"

    End Class
#End Region


    ''' <summary>
    ''' Indice Auto numerico
    ''' </summary>
    Public Property Id As Integer

    ''' <summary>
    ''' Unset Date properties here and below hold the default Date value (Nothing), not a null.
    ''' </summary>
    Public Property FechaFirmado As Date
    Public Property Iniciales As String
    Public Property GrupoFirmante As Integer
    Public Property DocId As Integer
    Public Property Ciclo As Integer
    Public Property FirmaEncriptada As String
    ''' <summary>
    ''' Cancelada is an Integer, while Devuelto below is a Boolean, so the two are read and written
    ''' differently.
    ''' </summary>
    Public Property Cancelada As Integer
    Public Property FechaCancelacion As Date
    Public Property GrupoOrden As Integer
    Public Property DocumentoBookId As Integer

    Public Property Devuelto As Boolean
    Public Property FechaDevolucion As Date

End Class
End Namespace
