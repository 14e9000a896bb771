' Holds one validation entry for a layout field: a risk level, alert message, comparator type and
' value, and a Regex string, with constants naming each column.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_eLayoutFieldValidation_Info
    Public Property Id As Integer
    Public Property eLayoutFieldConfigId As Integer
    Public Property LevelRisk As Double
    Public Property MessageAlert As String
    Public Property ComparatorType As Integer
    Public Property ComparatorValue As String
    ''' <summary>
    ''' Kept as plain text; nothing in this class compiles or checks the pattern.
    ''' </summary>
    Public Property Regex As String

    Public Class FieldNames
        Public Const Id As String = "NUM_DOC"
        Public Const eLayoutFieldConfigId As String = "eLayoutFieldConfigId"
        Public Const LevelRisk As String = "LevelRisk"
        Public Const MessageAlert As String = "MessageAlert"
        Public Const ComparatorType As String = "ComparatorType"
        Public Const ComparatorValue As String = "ComparatorValue"
        Public Const Regex As String = "Regex"
    End Class
End Class
End Namespace
