' Holds a record of text fields and three integer flags, with nested constants naming each
' property's database column; only Id maps to a differently named column, "num_Doc".
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_TriggersSQL_Info
#Region "Campos"
    Public Property Id As Integer
    Public Property Name As String
    Public Property Description As String
    Public Property Code As String
    Public Property TriggerScript As String
    Public Property BookNameTrigger As String
    ''' <summary>
    ''' These flags are Integer rather than Boolean, so any conversion to or from True and False is
    ''' left to the code that fills them.
    ''' </summary>
    Public Property IsTriggerInserted As Integer
    Public Property IsTriggerUpdated As Integer
    Public Property IsTriggerDeleted As Integer

    Public Class FieldNames
        Public Const Id As String = "num_Doc"
        Public Const Name As String = "Name"
        Public Const Description As String = "Description"
        Public Const Code As String = "Code"
        Public Const TriggerScript As String = "TriggerScript"
        Public Const BookNameTrigger As String = "BookNameTrigger"
        Public Const IsTriggerInserted As String = "IsTriggerInserted"
        Public Const IsTriggerUpdated As String = "IsTriggerUpdated"
        Public Const IsTriggerDeleted As String = "IsTriggerDeleted"
    End Class
#End Region
End Class
End Namespace
