' Describes one file attached to a named field of a row in a book section, as a mutable record of
' name, size, bytes, upload date, content type, book and row identifiers, section type, user
' initials and field name. The backing fields are Protected, so derived classes can read or write
' them directly and bypass the property setters. The properties only store and return values, with
' no checks and no values derived from one another.
Namespace eBook.EntityObjects
Public Class CLS_FileFieldAttachInfo

    Protected m_Id As Integer
    Protected m_FileName As String = String.Empty
    ''' <summary>
    ''' This is a Double here, so a fractional size is kept exactly as given; nothing computes it
    ''' from the length of FileData.
    ''' </summary>
    Protected m_FileSize As Double
    ''' <summary>
    ''' Nothing until assigned; the property hands out the same array reference it stores, with no
    ''' copy.
    ''' </summary>
    Protected m_FileData() As Byte
    ''' <summary>
    ''' With no initializer, an unset UploadDate holds Date.MinValue. CLS_FileAttachInfo's
    ''' AttachDate instead defaults to today.
    ''' </summary>
    Protected m_UploadDate As Date
    Protected m_ContentType As String = String.Empty
    ''' <summary>
    ''' BookId and RowId start at 0, and nothing here checks that they refer to an existing book or
    ''' row.
    ''' </summary>
    Protected m_BookId As Integer
    Protected m_SectionType As String = String.Empty
    Protected m_RowId As Integer
    Protected m_UserInitials As String = String.Empty
    ''' <summary>
    ''' Starts as an empty string, so a record with no field assigned reads an empty string rather
    ''' than Nothing.
    ''' </summary>
    Protected m_FieldName As String = String.Empty


    Public Property Id() As Integer
        Get
            Return m_Id
        End Get
        Set(ByVal value As Integer)
            m_Id = value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return m_FileName
        End Get
        Set(ByVal value As String)
            m_FileName = value
        End Set
    End Property

    Public Property FileSize() As Double
        Get
            Return m_FileSize
        End Get
        Set(ByVal value As Double)
            m_FileSize = value
        End Set
    End Property

    Public Property FileData() As Byte()
        Get
            Return m_FileData
        End Get
        Set(ByVal value As Byte())
            m_FileData = value
        End Set
    End Property

    Public Property UploadDate() As Date
        Get
            Return m_UploadDate
        End Get
        Set(ByVal value As Date)
            m_UploadDate = value
        End Set
    End Property

    Public Property ContentType() As String
        Get
            Return m_ContentType
        End Get
        Set(ByVal value As String)
            m_ContentType = value
        End Set
    End Property

    Public Property BookId() As Integer
        Get
            Return m_BookId
        End Get
        Set(ByVal value As Integer)
            m_BookId = value
        End Set
    End Property

    Public Property SectionType() As String
        Get
            Return m_SectionType
        End Get
        Set(ByVal value As String)
            m_SectionType = value
        End Set
    End Property

    Public Property RowId() As Integer
        Get
            Return m_RowId
        End Get
        Set(ByVal value As Integer)
            m_RowId = value
        End Set
    End Property

    Public Property UserInitials() As String
        Get
            Return m_UserInitials
        End Get
        Set(ByVal value As String)
            m_UserInitials = value
        End Set
    End Property

    Public Property FieldName() As String
        Get
            Return m_FieldName
        End Get
        Set(ByVal value As String)
            m_FieldName = value
        End Set
    End Property
End Class
End Namespace
