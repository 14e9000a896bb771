' Describes an extra page of customer data that belongs to a book and is tied to a view. It
' records whether the page relates to the customer one-to-one or one-to-many, through a named
' field. FieldName gives the column for each property.
Namespace CRM.EntityObjects

    Public Class CLS_CustomerAdditionalInfo

        Public Enum eRelationType
            OneToOne
            OneToMany
        End Enum


        Public Property Id As Integer
        Public Property BookId As Integer
        Public Property PageName As String = String.Empty
        Public Property PageDescription As String = String.Empty
        ''' <summary>
        ''' Defaults to OneToOne, whose value is 0, when it is not assigned.
        ''' </summary>
        Public Property RelationType As eRelationType
        Public Property RelationFieldName As String = String.Empty
        Public Property ViewId As Integer


        Public Class FieldName
            Public Const Id As String = "num_doc"
            Public Const BookId As String = "BookId"
            Public Const PageName As String = "PageName"
            Public Const PageDescription As String = "PageDescription"
            Public Const RelationType As String = "RelationType"
            ''' <summary>
            ''' RelationFieldName is stored under the column RelationField, not under its own name.
            ''' </summary>
            Public Const RelationFieldName As String = "RelationField"
            Public Const ViewId As String = "ViewId"
        End Class

    End Class


End Namespace
