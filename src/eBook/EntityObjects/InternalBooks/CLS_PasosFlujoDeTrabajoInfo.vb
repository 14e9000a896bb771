' Holds one workflow step record; the nested FieldNames constants give the column behind each
' property, and the class only carries values, with no logic or defaults.
Namespace eBook.EntityObjects.InternalBooks
	Public Class CLS_PasosFlujoDeTrabajoInfo
		Public class FieldNames
			''' <summary>
			''' Id maps to the column Num_Doc rather than a column named Id, so the constant, not
			''' the property name, identifies the column.
			''' </summary>
			Public Const Id As String = "Num_Doc"
			Public Const IdCiclo As String = "IdCiclo"
			Public Const ClavePaso As String = "ClavePaso"
			Public Const Nombre As String = "Nombre"
			Public Const Descripcion As String = "Descripcion"
			Public Const OrdenDelPaso As String = "OrdenDelPaso"
			Public Const PermiteImportarDocto As String = "PermiteImportarDocto"
			Public Const DigitalizaParaFirmar As String = "DigitalizaParaFirmar"
			Public Const ReglasPaso As String = "ReglasPaso"
		End Class

		Public Property Id As Integer
		Public Property IdCiclo As String
		Public Property ClavePaso As String
		Public Property Nombre As String
		Public Property Descripcion As String
		Public Property OrdenDelPaso As Integer
		Public Property PermiteImportarDocto As Boolean
		Public Property DigitalizaParaFirmar As Boolean
		Public Property ReglasPaso As String
	End Class
End Namespace
