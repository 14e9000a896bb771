' Holds the settings of one field inside a policy capture configuration. DBFieldName gives the
' column for each property, and ConfigurationId is stored in IdCaptura. The Boolean flags mark the
' role the field plays.
Namespace eBook.EntityObjects.InternalBooks
	Public Class CLS_PolicyFieldConfigInfo
		Public Class DBFieldName
			Public Const Id As String = "Num_doc"
			Public Const ConfigurationId As String = "IdCaptura"
			Public Const FieldName As String = "NombreCampo"
			Public Const FieldType As String = "TipoCampo"
			Public Const SectionType As String = "Seccion"
			''' <summary>
			''' IsGroupField, IsChargeField and IsCreditField map to the properties IsGroup,
			''' IsCharge and IsCredit, so here constant and property names do not match.
			''' </summary>
			Public Const IsGroupField As String = "IsGrupo"
			Public Const IsChargeField As String = "IsCargo"
			Public Const IsCreditField As String = "IsAbono"
			Public Const IsIdCaptura As String = "IsIdCaptura"
		End Class

		''' <summary>
		''' Only the three strings start empty. Id, ConfigurationId and every flag keep their
		''' defaults of 0 and False.
		''' </summary>
		Public Sub New()
			FieldName = String.Empty
			FieldType = String.Empty
			SectionType = String.Empty
		End Sub

		Public Property Id As Integer

		Public Property ConfigurationId As Integer

		Public Property FieldName As String

		Public Property FieldType As String

		Public Property SectionType As String

		Public Property IsGroup As Boolean

		Public Property IsCharge As Boolean

		Public Property IsCredit As Boolean

		Public Property IsIdCaptura As Boolean
	End Class
End Namespace
