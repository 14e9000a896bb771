' Holds one stored procedure record with DataBaseFieldNames giving each property's column; with no
' constructor, every String property starts as Nothing.
Namespace eBook.EntityObjects.InternalBooks
	Public Class CLS_ProceduresDbInfo
		Public Class DataBaseFieldNames
			Public Const Id As String = "NUM_DOC"
			Public Const Code As String = "Code"
			Public Const Name As String = "Name"
			Public Const Description As String = "Description"
			Public Const StoredProcedure As String = "StoredProcedure"
		End Class
		Public Property Id As Integer
		Public Property Code As String
		Public Property Name As String
		Public Property Description As String
		Public Property StoredProcedure As String

	End Class
End Namespace
