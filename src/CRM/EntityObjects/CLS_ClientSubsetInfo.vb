' Describes a named client subset along with its description and its Sentencia text. FieldName
' holds the column names.
Namespace CRM.EntityObjects

    Public Class CLS_ClientSubsetInfo

        Public Property Id As Integer
        Public Property Nombre As String = String.Empty
        Public Property Descripcion As String = String.Empty
        Public Property Sentencia As String = String.Empty


        ''' <summary>
        ''' Returns Nombre so that string conversion and display show the subset's name. The result
        ''' is empty when Nombre was never set.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Nombre
        End Function


        Public Class FieldName
            Public Const Id As String = "num_doc"
            Public Const Nombre As String = "Nombre"
            Public Const Descripcion As String = "Descripcion"
            Public Const Sentencia As String = "Sentencia"
        End Class

    End Class


End Namespace
