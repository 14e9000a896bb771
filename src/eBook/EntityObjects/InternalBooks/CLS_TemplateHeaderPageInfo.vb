' Describes one header page of a template as a plain data object, with System.ComponentModel
' attributes that tell a property grid how to show each property and nested constants naming the
' matching database columns. Id and TemplateId are hidden from the grid, and Order is shown but
' read-only.
Imports System.ComponentModel

Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_TemplateHeaderPageInfo
#Region "Constructores"
    Public Sub New()
    End Sub
#End Region

#Region "Campos"
    <[ReadOnly](True), Bindable(False), Category("Datos"), Description("Indicates the control's id assigned in database."), DesignOnly(False), Browsable(False)>
    Public Property Id As Integer

    <DesignOnly(False), Description("Indicates the number id of the template assigned."), Bindable(False), Browsable(False), Category("Datos"), [ReadOnly](True)>
    Public Property TemplateId As Integer

    ''' <summary>
    ''' DefaultValue only informs designers about reset and serialization; the initializer is what
    ''' actually sets the starting empty string.
    ''' </summary>
    <Browsable(True), DesignOnly(False), DefaultValue("Nombre"), Bindable(False), [ReadOnly](False), Description("Indica el nombre de la pestaña de encabezado."), Category("Datos")>
    Public Property Name As String = String.Empty

    <Category("Datos"), Browsable(True), DesignOnly(False), Description("Indica la descripción larga de la página de encabezado."), Bindable(False), DefaultValue("Descripción"), [ReadOnly](False)>
    Public Property Description As String = String.Empty

    <Description("Indica el orden asignado a la página."), Category("Datos"), Browsable(True), DefaultValue(0), Bindable(False), [ReadOnly](True), DesignOnly(False)>
    Public Property [Order] As Integer

    Public Class FieldName
        ''' <summary>
        ''' Column names differ from property names (Id maps to "num_doc" and Name to "PageName"),
        ''' so mapping code must use these constants.
        ''' </summary>
        Public Const Id As String = "num_doc"
        Public Const TemplateId As String = "TemplateId"
        Public Const PageName As String = "PageName"
        Public Const PageDescription As String = "PageDescription"
        Public Const PageOrder As String = "PageOrder"
    End Class
#End Region

End Class
End Namespace
