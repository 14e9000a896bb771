' Holds one signature cycle definition and its links to a book and a schedule, with settings for
' cancel, discard, batch signing, returns and reports. FieldName gives the column name for each
' property, and eTipoDeCiclo lists the allowed cycle kinds.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_CicloDeFirmasInfo

	Public Class FieldName

		''' <summary>
		''' Id maps to "NUM_DOC". The column ReporteLote fills the property ReporteLotes, which has
		''' a different name. TipoDeCiclo and TipodeCiclo differ only in case, and Visual Basic
		''' treats them as the same identifier.
		''' </summary>
		Public Const Id As String = "NUM_DOC"
		Public Const Clave As String = "Clave"
		Public Const Nombre As String = "Nombre"
		Public Const Descripcion As String = "Descripcion"
		Public Const BookId As String = "BookId"
		Public Const TipoDeCiclo As String = "TipoDeCiclo"
		Public Const PermitirCancelar As String = "PermitirCancelar"
		Public Const PermitirDescartar As String = "PermitirDescartar"
		Public Const ProcesoTerminalCiclo As String = "ProcesoTerminalCiclo"
		Public Const UseSchedule As String = "UseSchedule"
		Public Const ScheduleId As String = "ScheduleId"
		Public Const ActivarFirmaLote As String = "ActivarFirmaLote"
		Public Const AutoFinalizaProceso As String = "AutoFinalizaProceso"
        Public Const ReporteLote As String = "ReporteLote"
        Public Const ActivaDevolucion As String = "ActivaDevolucion"
        Public Const ReporteDevolucion As String = "ReporteDevolucion"
        Public Const CamposValidacionSustitucion As String = "CamposValidacionSustitucion"
    End Class


	''' <summary>
	''' The values are explicit, so reordering the members does not change the stored codes.
	''' </summary>
	Public Enum eTipoDeCiclo

		Mancomunada = 0
		Jerarquica = 1
		FlujoDeTrabajo = 2
	End Enum

	Public Property Id As Integer
	Public Property Clave As String
	Public Property Nombre As String
	Public Property Descripcion As String
	Public Property BookId As Integer
	''' <summary>
	''' A new instance starts at Mancomunada (0) because no initializer is given.
	''' </summary>
	Public Property TipodeCiclo As eTipoDeCiclo
	''' <summary>
	''' These three settings are Integers, while the other on/off settings here are Booleans.
	''' </summary>
	Public Property PermitirCancelar As Integer
	Public Property PermitirDescartar As Integer
	Public Property ProcesoTerminalCiclo As Integer
	Public Property UseSchedule As Boolean
	Public Property ScheduleId As Integer
	Public Property ActivarFirmaLote As Boolean
	Public Property AutoFinalizaProceso As Boolean
	Public Property ReporteLotes As Integer
	Public Property ActivaDevolucion As Boolean
    Public Property ReporteDevolucion As Integer
    Public Property CamposValidacionSustitucion As String

End Class

End Namespace
