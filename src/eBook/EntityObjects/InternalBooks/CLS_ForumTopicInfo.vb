Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' Signer group record: workflow step, filter, digitizer folder and integrator button flags.
''' </summary>
Public Class CLS_ForumTopicInfo

      Property Topic As String
      Class FieldName
            Public Const Topic As String = "Topic"
      End Class

End Class

End Namespace
