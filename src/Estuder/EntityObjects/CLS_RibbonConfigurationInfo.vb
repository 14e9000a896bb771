Namespace Estuder.EntityObjects

    ''' <summary>
    ''' Esquema del modelo de objetos de las opciones de menu de Estuder
    ''' </summary>
    Public Class CLS_RibbonConfigurationInfo

#Region "Definicion enumeracion de campos de la tabla"
        ''' <summary>
        ''' Constantes con los nombre de los campos de la tabla
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "Id"
            Public Const ParentId As String = "ParentId"
            ''' <summary>
            ''' The "Description" column maps to the property named Descripcion, so the names
            ''' differ.
            ''' </summary>
            Public Const Description As String = "Description"
            Public Const MenuOptionId As String = "MenuOptionId"
            ''' <summary>
            ''' ORDER is a reserved word in SQL, so queries that use this column name need it
            ''' quoted.
            ''' </summary>
            Public Const Order As String = "Order"
            Public Const ItemType As String = "ItemType"
            Public Const ProgramCode As String = "ProgramCode"
        End Class
#End Region

        Public Property Id As Integer
        Public Property ParentId As Integer
        Public Property Descripcion As String
        Public Property MenuOptionId As Integer
        Public Property Order As Integer
        Public Property ItemType As Integer
        Public Property ProgramCode As String
    End Class
End Namespace
