Imports LORVAVEX.MINETRA.ProcLorvavex.eBook.EntityObjects.Procesos.FirmasElectronicas

Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' Signer group record: workflow step, filter, digitizer folder and integrator button flags.
''' </summary>
Public Class CLS_GruposFirmantesInfo

   Property Id As Integer
   Property Clave As String
   Property Nombre As String
   Property Descripcion As String
   Property OrdenJerarquico As Integer
   ''' <summary> 0 sin configurar o eliminado, 1 activo, 2- desactivado </summary>
   Property CicloId As Integer
   Property PasoFlujoTrabajo As Integer
   Property FiltroId As Integer
   Property DirDigitalizador As String

#Region "Configuraciones de botones del integrador"
   ''' <summary> Se usara para la fima de reportes excel o de invitaciones a juntas </summary>
   Property ActivarFirma As Boolean

   ''' <summary> Para el boton de cancelar </summary>
   Property ActivarCancelar As Boolean

   ''' <summary> Para el boton de descartar </summary>
   Property ActivarDescartar As Boolean

   ''' <summary> Para el boton de anticipar </summary>
   Property ActivarAnticipar As Boolean

   ''' <summary> Para mostrar el boton para sustituir el usuario en la tarea del grupo </summary>
   Property ActivarSustitucion As Boolean

   Property DeleteDigiFile As Boolean
#End Region

   Class FieldName
      ''' <summary>
      ''' Id maps to the NUM_DOC column, not to a column named Id.
      ''' </summary>
      Public Const Id As String = "NUM_DOC"
      Public Const Clave As String = "Clave"
      Public Const Nombre As String = "Nombre"
      Public Const Descripcion As String = "Descripcion"
      Public Const OrdenJerarquico As String = "OrdenJerarquico"
      Public Const CicloId As String = "CicloId"
      Public Const PasoFlujoTrabajo As String = "PasoFlujoTrabajo"
      Public Const FiltroId As String = "FiltroId"
      Public Const DirDigitalizador As String = "DirDigitalizador"

#Region "Configuraciones de botones del integrador"
      Public Const ActivarFirma As String = "ActivarFirma"
      Public Const ActivarCancelar As String = "ActivarCancelar"
      Public Const ActivarDescartar As String = "ActivarDescartar"
      Public Const ActivarAnticipar As String = "ActivarAnticipar"
      Public Const ActivarSustitucion As String = "ActivarSustitucion"
      ''' <summary>
      ''' The column name is reversed from the property name. DeleteDigiFile is stored as
      ''' DigiFileDelete, so a rename on either side must keep this mapping.
      ''' </summary>
      Public Const DeleteDigiFile As String = "DigiFileDelete"
#End Region
   End Class


End Class

End Namespace
