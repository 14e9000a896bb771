' Describes a policy capture configuration: FieldName lists the column behind each property, and
' the class carries those values for display and binding. The ComponentModel attributes on most
' properties tell designers and property grids how to group, label and lock them. The constructor
' sets starting values, and the nested eStatus enum gives meaning to the status value.
Namespace eBook.EntityObjects.InternalBooks
	Public Class CLS_PolicyConfigInfo
		''' <summary>
		''' Several columns differ from the property names, for example Name is stored in Nombre,
		''' Status in Estatus and ActualFolio in FolioAct_Grupo, so the constants identify the
		''' columns.
		''' </summary>
		Public Class FieldName
			Public Const Id As String = "Num_doc"
			Public Const Code As String = "Code"
			Public Const Name As String = "Nombre"
			Public Const Status As String = "Estatus"
			Public Const BookId As String = "Book"
			Public Const TemplateId As String = "Plantilla"
			Public Const ActualFolio As String = "FolioAct_Grupo"
			Public Const AccountingSystemId As String = "AccountingSystemId"
		End Class

		''' <summary>
		''' Only Code and Name start as empty strings. Other properties keep their type defaults, so
		''' Status starts as Inactivo (0) and the numeric ids and folio start at 0.
		''' </summary>
		Public Sub New()
			Code = String.Empty
			Name = String.Empty
		End Sub

		''' <summary>
		''' ReadOnly(True) makes a property grid show the value without letting the user edit it
		''' there. It does not stop code from setting the property.
		''' </summary>
		<System.ComponentModel.Category("Datos"), _
		System.ComponentModel.Bindable(True), _
		System.ComponentModel.Browsable(True), _
		System.ComponentModel.Description("Indica el id de la configuración."), _
		System.ComponentModel.ReadOnly(True), _
		System.ComponentModel.DesignOnly(False)> _
		Public Property Id As Integer

		<System.ComponentModel.Category("Datos"), _
		System.ComponentModel.Bindable(True), _
		System.ComponentModel.Browsable(True), _
		System.ComponentModel.Description("Indica la clave de la configuración."), _
		System.ComponentModel.ReadOnly(True), _
		System.ComponentModel.DesignOnly(False)> _
		Public Property Code As String

		''' <summary>
		''' DisplayName replaces the label a property grid shows, here Nombre instead of Name. Id
		''' and Code have no DisplayName and show their own names.
		''' </summary>
		<System.ComponentModel.Category("Datos"), _
		System.ComponentModel.Bindable(True), _
		System.ComponentModel.Browsable(True), _
		System.ComponentModel.Description("Indica el id de la configuración."), _
		System.ComponentModel.ReadOnly(True), _
		System.ComponentModel.DesignOnly(False), _
		System.ComponentModel.DisplayName("Nombre")> _
		Public Property Name As String

		<System.ComponentModel.Category("Datos"), _
		System.ComponentModel.Bindable(True), _
		System.ComponentModel.Browsable(True), _
		System.ComponentModel.Description("Indica el estatus de la configuración."), _
		System.ComponentModel.ReadOnly(True), _
		System.ComponentModel.DesignOnly(False), _
		System.ComponentModel.DisplayName("Estatus")> _
		Public Property Status As eStatus

		<System.ComponentModel.Category("Datos"), _
		System.ComponentModel.Bindable(True), _
		System.ComponentModel.Browsable(True), _
		System.ComponentModel.Description("Indica el id del book que se captura en esta configuración."), _
		System.ComponentModel.ReadOnly(True), _
		System.ComponentModel.DesignOnly(False), _
		System.ComponentModel.DisplayName("IdBook")> _
		Public Property BookId As Integer

		<System.ComponentModel.Category("Datos"), _
		System.ComponentModel.Bindable(True), _
		System.ComponentModel.Browsable(True), _
		System.ComponentModel.Description("Indica el id de la plantilla que usa esta configuración."), _
		System.ComponentModel.ReadOnly(True), _
		System.ComponentModel.DesignOnly(False), _
		System.ComponentModel.DisplayName("IdPlantilla")> _
		Public Property TemplateId As Integer

		''' <summary>
		''' Declared as Long rather than Integer, so the folio can go past Integer.MaxValue
		''' (2,147,483,647).
		''' </summary>
		<System.ComponentModel.Category("Datos"), _
		System.ComponentModel.Bindable(True), _
		System.ComponentModel.Browsable(True), _
		System.ComponentModel.Description("Indica el folio actual que lleva la configuracion."), _
		System.ComponentModel.ReadOnly(True), _
		System.ComponentModel.DesignOnly(False), _
		System.ComponentModel.DisplayName("SiguienteFolio")> _
		Public Property ActualFolio As Long

		''' <summary>
		''' Unlike the properties above, it has no ComponentModel attributes. A property grid
		''' therefore lists it under the default category and lets the user edit it.
		''' </summary>
		Public Property AccountingSystemId As Integer

		''' <summary>
		''' The underlying values are 0 and 1, so a stored Estatus of 1 reads as Activo and 0 as
		''' Inactivo.
		''' </summary>
		Public Enum eStatus
			Inactivo = 0
			Activo = 1
		End Enum
	End Class
End Namespace
