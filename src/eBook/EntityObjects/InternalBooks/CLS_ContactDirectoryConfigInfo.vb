' Carries the configuration of one contact directory, namely its code, name, description, owning
' book id and a public flag, together with the column names under which those values are stored.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_ContactDirectoryConfigInfo

#Region "Nombre de los campos"

    ''' <summary>
    ''' These constants name the stored column for each property, so callers can build or read
    ''' records without repeating literal names.
    ''' </summary>
    Public Class FieldName
        ''' <summary>
        ''' The key column is NUM_DOC, not Id, so code that maps rows to the Id property must use
        ''' this constant rather than the property name.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const Code As String = "Code"
        Public Const Name As String = "Name"
        Public Const Description As String = "Description"
        Public Const BookId As String = "BookId"
        Public Const IsPublic As String = "IsPublic"
    End Class

#End Region

#Region "Atributos"

    Private mId As Integer
    Private mCode As String
    Private mName As String
    Private mDescription As String
    Private mBookId As Integer
    ''' <summary>
    ''' A Boolean field defaults to False, so a directory is not public until IsPublic is set.
    ''' </summary>
    Private mIsPublic As Boolean

#End Region

#Region "Propiedades"

    Public Property Id() As Integer
        Get
            Return Me.mId
        End Get
        Set(ByVal value As Integer)
            Me.mId = value
        End Set
    End Property

    Public Property Code() As String
        Get
            Return Me.mCode
        End Get
        Set(ByVal value As String)
            Me.mCode = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return Me.mName
        End Get
        Set(ByVal value As String)
            Me.mName = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return Me.mDescription
        End Get
        Set(ByVal value As String)
            Me.mDescription = value
        End Set
    End Property

    Public Property BookId() As Integer
        Get
            Return Me.mBookId
        End Get
        Set(ByVal value As Integer)
            Me.mBookId = value
        End Set
    End Property

    Public Property IsPublic() As Boolean
        Get
            Return Me.mIsPublic
        End Get
        Set(ByVal value As Boolean)
            Me.mIsPublic = value
        End Set
    End Property

#End Region

End Class
End Namespace
