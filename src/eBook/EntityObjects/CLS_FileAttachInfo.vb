' Holds one attached file as a mutable record of its name, raw bytes, size, attach date, content
' type and the ProgramSec and IdSec pair. Each property only stores and returns its own backing
' field, so no value is derived from another.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook


Namespace eBook.EntityObjects
Public Class CLS_FileAttachInfo
    Dim _Id As Integer
    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal Value As Integer)
            _Id = Value
        End Set
    End Property

    Dim _FileName As String = String.Empty
    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(ByVal Value As String)
            _FileName = Value
        End Set
    End Property

    ''' <summary>
    ''' With no initializer, FileData is Nothing until set. The getter returns the stored array
    ''' reference itself, so changing elements of the returned array changes this object's data.
    ''' </summary>
    Dim _FileData() As Byte
    Public Property FileData() As Byte()
        Get
            Return _FileData
        End Get
        Set(ByVal Value As Byte())
            _FileData = Value
        End Set
    End Property

    ''' <summary>
    ''' Set separately from FileData and never computed from its length, so the two can disagree
    ''' unless callers keep them in step.
    ''' </summary>
    Dim _FileSize As Integer
    Public Property FileSize() As Integer
        Get
            Return _FileSize
        End Get
        Set(ByVal Value As Integer)
            _FileSize = Value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to the date on which the instance is constructed, with its time part at midnight.
    ''' </summary>
    Dim _AttachDate As Date = Today
    Public Property AttachDate() As Date
        Get
            Return _AttachDate
        End Get
        Set(ByVal Value As Date)
            _AttachDate = Value
        End Set
    End Property

    Dim _ContentType As String = String.Empty
    Public Property ContentType() As String
        Get
            Return _ContentType
        End Get
        Set(ByVal Value As String)
            _ContentType = Value
        End Set
    End Property

    Dim _ProgramSec As String = String.Empty
    Public Property ProgramSec() As String
        Get
            Return _ProgramSec
        End Get
        Set(ByVal Value As String)
            _ProgramSec = Value
        End Set
    End Property

    Dim _IdSec As Integer
    Public Property IdSec() As Integer
        Get
            Return _IdSec
        End Get
        Set(ByVal Value As Integer)
            _IdSec = Value
        End Set
    End Property

End Class
End Namespace
