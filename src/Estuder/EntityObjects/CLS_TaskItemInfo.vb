' Holds one item of a task list: the list and item ids, item type, parameter, order, enabled and
' run status, the next item on success and on failure, input and output variable text, and the
' last run time. FieldName supplies the column for each property. The constructor gives text
' fields empty strings instead of Nothing.
Namespace Estuder.EntityObjects

    ''' <summary>
    ''' Modelo de objeto para la clase de Elementos de una Lista de tareas
    ''' </summary>
    Public Class CLS_TaskItemInfo

#Region "Definicion enumeracion de campos de la tabla"
        ''' <summary>
        ''' Constantes con los nombre de los campos de la tabla
        ''' </summary>
        Public Class FieldName
            Public Const TaskListId As String = "TaskList_Id"
            Public Const ItemId As String = "Item_Id"
            Public Const ItemDescription As String = "Item_Desc"
            Public Const ItemTypeId As String = "ItemTypeId"
            Public Const ItemParam As String = "ItemParam"
            Public Const ItemOrder As String = "Item_Order"
            Public Const NextItemSucc As String = "Next_Item_Succ"
            Public Const NextItemFail As String = "Next_Item_Fail"
            Public Const EnabledStatus As String = "EnabledStatus"
            ''' <summary>
            ''' Several properties do not share their column's name: ExecutionStatus maps to
            ''' Run_Status, InputVariables to Pre_Proc, OutputVariables to Post_Proc, and
            ''' LastExecution to Last_Run.
            ''' </summary>
            Public Const RunStatus As String = "Run_Status"
            Public Const InputVariables As String = "Pre_Proc"
            Public Const OutputVariables As String = "Post_Proc"
            Public Const LastExecution As String = "Last_Run"
        End Class
#End Region


        Public Property TaskListId As Integer
        Public Property ItemId As Integer
        Public Property ItemDescription As String
        Public Property ItemTypeId As Integer
        Public Property ItemParam As String
        Public Property ItemOrder As Integer
        ''' <summary>
        ''' With no initializer, the id, order, successor and status integers all start at 0 until
        ''' loaded.
        ''' </summary>
        Public Property NextItemSucc As Integer
        Public Property NextItemFail As Integer
        Public Property EnabledStatus As Integer
        Public Property ExecutionStatus As Integer
        Public Property LastExecution As DateTime
        Public Property InputVariables As String
        Public Property OutputVariables As String

        ''' <summary>
        ''' LastExecution takes Today, which is the current date at midnight with no time part.
        ''' </summary>
        Public Sub New()
            Me.ItemDescription = String.Empty
            Me.ItemParam = String.Empty
            Me.LastExecution = Today
            Me.InputVariables = String.Empty
            Me.OutputVariables = String.Empty
        End Sub
    End Class
End Namespace
