Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' Integrator configuration: base book, view, schedule, email button and per-action Sys/No values.
''' </summary>
Public Class CLS_IntegradorConfigInfo

   Property Id As Integer
   ''' <summary> Un clave no admite '-'</summary>
   Property Clave As String
   Property Nombre As String
   Property Descripcion As String
   ''' <summary> True si se desea habilitar la agenda para control de usuarios </summary>
   Property UsarAgenda As Boolean
   ''' <summary> Libro base de configuracion </summary>
   Property BookId As Integer
   ''' <summary> Vista base del integrador </summary>
   Property ViewId As Integer
   Property ScheduleId As Integer
   ''' <summary> Mostrar los botones para iniciar correo de notificaciones </summary>
   Property ShowEmailButton As Boolean
   ''' <summary>
   ''' Add, edit, delete, tracing and tools each have a Sys and a No value, each stored in a column
   ''' of the same name.
   ''' </summary>
   Property SysAdd As Integer
   Property NoAdd As Integer
   Property SysEdit As Integer
   Property NoEdit As Integer
   Property SysDelete As Integer
   Property NoDelete As Integer
   Property SysTracing As Integer
   Property NoTracing As Integer
   Property SysTools As Integer
   Property NoTools As Integer
   ''' <summary> hace que el sistema genere automaticamente el resumen de integradores </summary>
   Property AutoSummaryTypeNum As Boolean

   Class FieldName
      ''' <summary>
      ''' This is lowercase num_doc, while the other records use NUM_DOC. Keep the spelling as
      ''' written wherever column names are compared case-sensitively.
      ''' </summary>
      Public Const Id As String = "num_doc"
      Public Const Clave As String = "Clave"
      Public Const Nombre As String = "Nombre"
      Public Const Descripcion As String = "Descripcion"
      Public Const UsarAgenda As String = "UsarAgenda"
      Public Const BookId As String = "BookId"
      Public Const ViewId As String = "ViewId"
      Public Const ScheduleId As String = "ScheduleId"
      Public Const ShowEmailButton As String = "ShowEmailButton"

      Public Const SysAdd As String = "SysAdd"
      Public Const NoAdd As String = "NoAdd"
      Public Const SysEdit As String = "SysEdit"
      Public Const NoEdit As String = "NoEdit"
      Public Const SysDelete As String = "SysDelete"
      Public Const NoDelete As String = "NoDelete"
      Public Const SysTracing As String = "SysTracing"
      Public Const NoTracing As String = "NoTracing"
      Public Const SysTools As String = "SysTools"
      Public Const NoTools As String = "NoTools"
      Public Const AutoSummaryTypeNum As String = "AutoSummaryTypeNum"
   End Class

End Class

End Namespace
