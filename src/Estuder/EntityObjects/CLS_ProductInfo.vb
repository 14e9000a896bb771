Namespace Estuder.EntityObjects

    ''' <summary>
    ''' Esquema del modelo de objeto de la informacion del producto
    ''' </summary>
    Public Class CLS_ProductInfo


        'Cuando se realizan cambios en la aplicacion solamente se debe de actualizar esta constante
        Public Const ProductVersion As String = "5.1.0.37"


#Region "Campos del modelo"
        Public Const Field_Id As String = "Id"
        Public Const Field_EstuderVersion As String = "EstuderVersion"
#End Region

        Public Property Id As Long
        Public Property EstuderVersion As String = String.Empty

        Public Sub New()
            ' Every new instance is stamped with the ProductVersion constant. A record read from
            ' storage must set EstuderVersion afterwards to keep the stored value.
            EstuderVersion = ProductVersion
        End Sub

    End Class
End Namespace
