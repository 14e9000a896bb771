Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' One forum topic. FieldName holds the column its Topic is stored under.
''' </summary>
Public Class CLS_ForumTopicInfo

      Property Topic As String
      Class FieldName
            Public Const Topic As String = "Topic"
      End Class

End Class

End Namespace
