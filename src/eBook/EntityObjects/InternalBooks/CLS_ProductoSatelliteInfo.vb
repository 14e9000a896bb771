Namespace eBook.EntityObjects.InternalBooks
	''' <summary>
	''' Lo implementamos para que esto funcione mejor con el IngresaEditaSatellite
	''' la DaDatosNodoSatellite se regresa un CLS_ProductoSatelliteInfo pero a veces
	''' se necesita visibilidad para edicion y para captura 
	''' </summary>
	Public Class CLS_ProductoSatelliteInfo
		Public Class Fieldnames
			''' <summary>
			''' The License property maps to the ProductLicense column, not to License.
			''' </summary>
			Public Const Id As String = "NUM_DOC"
			Public Const Name As String = "Name"
			Public Const Version As String = "Version"
			Public Const Description As String = "Description"
			Public Const URL As String = "URL"
			Public Const ExeFile As String = "ExeFile"
			Public Const Icon As String = "Icon"
			Public Const ExpirationDate As String = "ExpirationDate"
			Public Const InstallationDate As String = "InstallationDate"
			Public Const License As String = "ProductLicense"
		End Class
		''' <summary>
		''' Date.MinValue stands for "no date". Callers should test for it before comparing
		''' expiration or installation dates.
		''' </summary>
		Public Sub New()
			ExpirationDate = Date.MinValue
			InstallationDate = Date.MinValue
		End Sub
		''' <summary>
		''' Si te preguntas por que no lo pones a autodecrement
		''' o por que no pones un sequence en la tabla
		''' es porque desde aqui nos cuidamos para sacar los Id que faltan
		''' y estos los rellenamos con los que se han borrado
		''' </summary>
		Public Property Id As Integer
		Public Property Name As String
		Public Property Version As String
		Public Property Description As String
		Public Property URL As String

		Public Property ExeFile As String
		Public Property Icon As String
		''' <summary>
		''' A value of Date.MinValue means no expiration date is set.
		''' </summary>
		Public Property ExpirationDate As Date
		Public Property License As String

		Public Property InstallationDate As Date

	End Class
End Namespace
