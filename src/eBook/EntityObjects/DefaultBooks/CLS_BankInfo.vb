' Holds a bank's id, key, short name and legal name, plus constant strings naming each property.
Namespace eBook.EntityObjects.DefaultBooks

    Public Class CLS_BankInfo

        Public Sub New()

        End Sub

        Public Property Id As Integer
        Public Property Clave As String
        Public Property NombreCorto As String
        Public Property RazonSocial As String


        Public Class FieldName

            ''' <summary>
            ''' Id pairs with the upper-case name NUM_DOC rather than with its own property name.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            Public Const Clave As String = "Clave"
            Public Const NombreCorto As String = "NombreCorto"
            Public Const RazonSocial As String = "RazonSocial"

        End Class

    End Class

End Namespace
