' Holds one module variable record: its module name, variable name, description, data type,
' creation date and mode. The nested FieldName class gives the table column name for each
' property. The System.ComponentModel attributes on every property tell a property grid or
' designer how to show it. All six are shown and editable, grouped under "Datos" except the
' creation date, with Spanish display names and descriptions.
Imports System.ComponentModel


Namespace Estuder.EntityObjects

    ''' <summary>
    ''' Esquema del modelo de objetos de las variables de modulo
    ''' </summary>
    Public Class CLS_ModuleVariablesInfo

#Region "Definicion enumeracion de campos de la tabla"
        ''' <summary>
        ''' Constantes con los nombre de los campos de la tabla
        ''' </summary>
        Public Class FieldName
            ''' <summary>
            ''' Column names differ from the property names (VariableName is stored as VAR_NAME), so
            ''' mapping code has to use these constants rather than the property names.
            ''' </summary>
            Public Const ModuleName As String = "MODULE_NAME"
            Public Const VariableName As String = "VAR_NAME"
            Public Const Description As String = "VAR_DESC"
            Public Const Type As String = "VAR_TYPE"
            Public Const CreateDate As String = "CREATE_DATE"
            Public Const Mode As String = "VAR_MODE"
        End Class
#End Region



        ''' <summary>
        ''' Browsable(True) and ReadOnly(False) keep each property visible and editable in a
        ''' property grid, while Bindable(False) marks it as not meant for data binding.
        ''' </summary>
        <Browsable(True), DesignOnly(False), Bindable(False), [ReadOnly](False), Category("Datos"), Description("Indica el nombre del modulo de minetra."),
        DisplayName("Nombre del Modulo")>
        Public Property ModuleName As String

        <Browsable(True), DesignOnly(False), Bindable(False), [ReadOnly](False), Category("Datos"), Description("Indica el nombre de la variable para minetra."),
        DisplayName("Nombre de Variable")>
        Public Property VariableName As String

        <Browsable(True), DesignOnly(False), Bindable(False), [ReadOnly](False), Category("Datos"), Description("Indica la descripcion de la variable."),
        DisplayName("Descripcion")>
        Public Property Description As String

        <Browsable(True), DesignOnly(False), Bindable(False), [ReadOnly](False), Category("Datos"), Description("Indica el tipo de dato de la variable de minetra."),
        DisplayName("Tipo de dato")>
        Public Property Type As String

        ''' <summary>
        ''' The only property under "Fecha", so a categorized grid shows it in a group of its own.
        ''' It has no initializer, so a new instance holds DateTime.MinValue until it is set.
        ''' </summary>
        <Browsable(True), DesignOnly(False), Bindable(False), [ReadOnly](False), Category("Fecha"), Description("indica la fecha de creacion del regitro."),
        DisplayName("Fecha de creacion")>
        Public Property CreateDate As DateTime

        <Browsable(True), DesignOnly(False), Bindable(False), [ReadOnly](False), Category("Datos"), Description("Indica si l a variable es de entrada o salida"),
        DisplayName("Modalidad")>
        Public Property Mode As String
    End Class
End Namespace
