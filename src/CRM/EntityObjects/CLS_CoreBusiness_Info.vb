Namespace CRM.EntityObjects

''' <summary>
''' Holds one record's key and core business text, each property paired with a constant naming its
''' field.
''' </summary>
Public Class CLS_CoreBusiness_Info
'''<summary>Campo Clave</summary>
Public Const Field_Id As String = "num_doc"
''' <summary>
''' Defaults to 0 until assigned; its field name is num_doc, not Id.
''' </summary>
Public Property Id As Integer

 
'''<summary>Campo CoreBusiness</summary>
Public Const Field_CoreBusiness As String = "CoreBusiness"
''' <summary>
''' Starts as an empty string, so it is never Nothing unless assigned so.
''' </summary>
Public Property CoreBusiness As String = String.Empty

End Class

End Namespace
