Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' Tab that links a book to another record book. FieldName holds the column each property is stored
''' under.
''' </summary>
Public Class CLS_IntegradorPestanasInfo

#Region " Campos de la tabla "

    Public Class FieldName

        ''' <summary>
        ''' Id is kept in the num_doc column, not in a column named Id.
        ''' </summary>
        Public Const Id As String = "num_doc"
        Public Const BookId As String = "BookId"
        'Se usa para guardar el nombre de la pestaña 
        Public Const PageName As String = "PageName"
        'Se usa para guardar el title para desplegarlo en el tooltip
        Public Const PageDescription As String = "PageDescription"

        Public Const RelationType As String = "RelationType"
        'Campo que contiene el id del libro
        Public Const RelationFieldName As String = "RelationField"
        'Se usa para guardar el Id de la configuracion de un libro
        Public Const IdConfiguracion As String = "IdConfiguracion"
        'Se usa para saber que formulario abrir
        Public Const ViewId As String = "ViewId"

        'Campo que indica el orden de las pestañas
        Public Const OrderIndex As String = "OrderIndex"

        Public Const CampoPadreRelacional As String = "CampoPadreRelacional"

    End Class

#End Region

    Public Property Id As Integer

    Public Property BookId As Integer

    Public Property PageName As String = String.Empty
    Public Property PageDescription As String = String.Empty
    Public Property RelationType As eRelationType
    Public Property RelationFieldName As String = String.Empty
    Public Property IdConfiguracion As Integer
    Public Property ViewId As Integer
    Public Property OrderIndex As Integer
    ''' <summary>
    ''' Unlike the other strings here, this has no default, so it stays Nothing until it is set.
    ''' </summary>
    Public Property CampoPadreRelacional As String

    ''' <summary>
    ''' OneToOne is 0 and OneToMany is 1 by declaration order, so reordering them changes the number
    ''' each one maps to.
    ''' </summary>
    Public Enum eRelationType
        OneToOne
        OneToMany
    End Enum

End Class
End Namespace
