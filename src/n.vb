''' <summary>
''' What is left of the tool that hid this library's strings: a(id) gives a token made from the id (its
''' number as text). It decodes nothing; the plain texts are not part of this library.
''' </summary>
Public NotInheritable Class n
    Public Shared Function a(ByVal id As Integer) As String
        Return id.ToString()
    End Function
End Class
