' Holds one catalog configuration record: an identity, name, code and description, plus the tree
' configuration and catalog it belongs to and account settings. DataBaseFieldName gives the column
' name for each property.
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace eBook.EntityObjects.InternalBooks

#Region "CLS_CatalogoConfigInfo"
Public Class CLS_CatalogoConfigInfo

	Public Class DataBaseFieldName
		Public Const Id As String = "Num_Doc"
		Public Const Name As String = "Name"
        Public Const Code As String = "Code"
        Public Const Description As String = "Description"

        Public Const IdTreeConfig As String = "IdTreeConfig"
        Public Const IdCatalog As String = "IdCatalog"
        Public Const DigitosCta As String = "DigitosCta"
		Public Const IsCuentaContable As String = "IsCuentaContable"

	End Class

	Public Property Id As Integer
	Public Property Name As String
    Public Property Code As String
    Public Property Description As String

    '------------------------------------SE CAMBIO POR IdCatalog. Busco por Catalogo
    Public Property IdTreeConfig As Integer
    Public Property IdCatalog As Integer
    Public Property DigitosCta As Integer
	''' <summary>
	''' This flag is stored as a Double rather than a Boolean, so callers compare it against a
	''' number.
	''' </summary>
	Public Property IsCuentaContable As Double

End Class
#End Region

End Namespace
