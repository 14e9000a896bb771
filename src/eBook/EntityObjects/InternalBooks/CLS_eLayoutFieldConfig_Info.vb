' Holds one field's layout settings (name, index, length and a mandatory flag) plus constants
' naming each database column; Id maps to "NUM_DOC".
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_eLayoutFieldConfig_Info
    Public Property Id As Integer
    Public Property eLayoutBookConfigId As Integer
    Public Property FieldName As String
    ''' <summary>
    ''' No range is enforced on index or length here, and both stay 0 until set.
    ''' </summary>
    Public Property ValueIndex As Integer
    Public Property ValueLenght As Integer
    Public Property IsMandatory As Boolean

    Public Class FieldNames
        Public Const Id As String = "NUM_DOC"
        Public Const eLayoutBookConfigId As String = "eLayoutBookConfigId"
        Public Const FieldName As String = "FieldName"
        Public Const ValueIndex As String = "ValueIndex"
        Public Const ValueLenght As String = "ValueLenght"
        Public Const IsMandatory As String = "IsMandatory"
    End Class

End Class
End Namespace
