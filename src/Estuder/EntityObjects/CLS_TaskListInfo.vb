' Holds one task list record as a plain data object whose properties carry ComponentModel
' attributes, so property grids and data binding show them under the "Data" category with Spanish
' display names. The nested FieldName class supplies the stored field name that pairs with each
' property, so code that reads or writes records can use constants instead of literals. No
' behaviour lives here: callers fill and read the object.
Imports System.ComponentModel

Namespace Estuder.EntityObjects
    Public Class CLS_TaskListInfo

        ''' <summary>
        ''' Representacion de los nombres de los campos
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "TaskList_Id"
            Public Const Code As String = "Code"
            Public Const Name As String = "TaskList_Name"
            Public Const Description As String = "Description"
            Public Const EnabledStatus As String = "Enabled_Status"
            Public Const CreationDate As String = "Create_Date"
            Public Const CreationUser As String = "Create_User"
            Public Const CurrentStep As String = "Current_Step"
            Public Const IsSilenceMode As String = "Silence_Mode"
        End Class

        ''' <summary>
        ''' The ReadOnly attribute only tells property grids and designers not to offer editing;
        ''' code can still assign each property here, since all are auto-properties with public
        ''' setters.
        ''' </summary>
        <Bindable(True)>
        <[ReadOnly](True)>
        <Browsable(True)>
        <Category("Data")>
        <Description("Indica el id de la lista de tareas")>
        <DesignOnly(False)>
        <DisplayName("Id")>
        Public Property Id As Integer

        ''' <summary>
        ''' String properties start as String.Empty, so an unfilled instance gives empty text rather
        ''' than Nothing unless a caller assigns Nothing.
        ''' </summary>
        <Bindable(True)>
        <DesignOnly(False)>
        <Description("Indica la clave de la tarea")>
        <Category("Data")>
        <DisplayName("Clave")>
        <[ReadOnly](True)>
        <Browsable(True)>
        Public Property Code As String = String.Empty

        <[ReadOnly](True)>
        <Bindable(True)>
        <DesignOnly(False)>
        <Browsable(True)>
        <Category("Data")>
        <DisplayName("Nombre")>
        <Description("Indica el nombre de la lista de tareas")>
        Public Property Name As String = String.Empty

        <DesignOnly(False)>
        <Description("Indica la descripción de la lista de tareas")>
        <DisplayName("Descripcion")>
        <Category("Data")>
        <Browsable(True)>
        <Bindable(True)>
        <[ReadOnly](True)>
        Public Property Description As String = String.Empty

        <Category("Data")>
        <DesignOnly(False)>
        <Bindable(True)>
        <[ReadOnly](True)>
        <DisplayName("Activa")>
        <Description("Indica si la lista está habilitada o deshabilitada")>
        <Browsable(True)>
        Public Property EnabledStatus As Boolean

        ''' <summary>
        ''' CreationDate has no initializer, so an unfilled record reads as Date.MinValue.
        ''' </summary>
        <Browsable(True)>
        <[ReadOnly](True)>
        <Category("Data")>
        <DisplayName("FechaCreacion")>
        <DesignOnly(False)>
        <Bindable(True)>
        <Description("Indica la fecha de creación de la lista de tareas")>
        Public Property CreationDate As Date

        <Browsable(True)>
        <Bindable(True)>
        <[ReadOnly](True)>
        <DesignOnly(False)>
        <Description("Indica el usuario que creó la lista de tareas")>
        <DisplayName("UsuarioCreacion")>
        <Category("Data")>
        Public Property CreationUser As String = String.Empty

        ''' <summary>
        ''' CurrentStep, like Id, defaults to 0.
        ''' </summary>
        <DisplayName("PasoActual")>
        <Category("Data")>
        <Bindable(True)>
        <Description("Indica el paso en el cual se encuentra la ejecución de la lista de tareas")>
        <[ReadOnly](True)>
        <Browsable(True)>
        <DesignOnly(False)>
        Public Property CurrentStep As Integer

        <Bindable(True)>
        <[ReadOnly](True)>
        <DesignOnly(False)>
        <Browsable(True)>
        <Category("Data")>
        <DisplayName("ModoSilecionso")>
        <Description("Indica si la lista de tareas debe ejecutarse sin la pantalla de interacción con el usuario.")>
        Public Property IsSilenceMode As Boolean = False

    End Class
End Namespace
