' Holds one forum question, with header values (Id, Topic, Description) and detail values (Author,
' Subject, Comments). Two constant classes list the column names, one for the header table and one
' for the detail table.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_ForumQuestionsInfo
    Public Class DataBaseFieldNames
        Public Const Id As String = "Id"
        Public Const Topic As String = "Topic"
        Public Const Description As String = "Description"
        Public Const Subject As String = "Subject"
    End Class

    ''' <summary>
    ''' Lists only Author and Comments.
    ''' </summary>
    Public Class DataBaseDetailFieldsNames
        Public Const Author As String = "Author"
        Public Const Comments As String = "Comments"
    End Class

#Region " Propiedades"

    Public Property Id As Integer
    Public Property Topic As String
    Public Property Description As String

#End Region

#Region " Propiedades de Detalle "

    Public Property Author As String
    Public Property Subject As String
    Public Property Comments As String

#End Region
End Class
End Namespace
