' Holds the values of one database connection entry: a program name and section name, the database
' type, server, database, user name and password, plus the column names those values are stored
' under. Every string starts as String.Empty, so an unset value reads as empty text rather than
' Nothing.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_DatabaseConnectionInfo

#Region "Tipos de datos"

    ''' <summary>
    ''' SQL is the only member and equals 0, so DatabaseType is SQL on every new instance whether or
    ''' not it is set.
    ''' </summary>
    Public Enum eDatabaseType
        SQL
    End Enum

#End Region

#Region "Nombre de los campos"

    ''' <summary>
    ''' These constants map each property to its column name and are used in place of literal
    ''' strings when reading or writing these records.
    ''' </summary>
    Public Class FieldName
        ''' <summary>
        ''' Only the key column lacks the e prefix that every other column name here carries.
        ''' </summary>
        Public Const Id As String = "num_doc"
        Public Const ProgramName As String = "eProgramName"
        Public Const ProgramSectionName As String = "eProgramSectionName"
        Public Const DatabaseType As String = "eDatabaseType"
        Public Const Server As String = "eServer"
        Public Const Database As String = "eDatabase"
        Public Const UserName As String = "eUserName"
        Public Const Password As String = "ePassword"
    End Class

#End Region

#Region "Atributos"

    Private mId As Integer
    Private mProgramName As String = String.Empty
    Private mProgramSectionName As String = String.Empty
    Private mDatabaseType As eDatabaseType
    Private mServer As String = String.Empty
    Private mDatabase As String = String.Empty
    Private mUserName As String = String.Empty
    Private mPassword As String = String.Empty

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

    Public Property ProgramName() As String
        Get
            Return Me.mProgramName
        End Get
        Set(ByVal value As String)
            Me.mProgramName = value
        End Set
    End Property

    Public Property ProgramSectionName() As String
        Get
            Return Me.mProgramSectionName
        End Get
        Set(ByVal value As String)
            Me.mProgramSectionName = value
        End Set
    End Property

    Public Property DatabaseType() As eDatabaseType
        Get
            Return Me.mDatabaseType
        End Get
        Set(ByVal value As eDatabaseType)
            Me.mDatabaseType = value
        End Set
    End Property

    Public Property Server() As String
        Get
            Return Me.mServer
        End Get
        Set(ByVal value As String)
            Me.mServer = value
        End Set
    End Property

    Public Property Database() As String
        Get
            Return Me.mDatabase
        End Get
        Set(ByVal value As String)
            Me.mDatabase = value
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return Me.mUserName
        End Get
        Set(ByVal value As String)
            Me.mUserName = value
        End Set
    End Property

    ''' <summary>
    ''' The password is held and returned as the exact string assigned; nothing in this class
    ''' transforms it.
    ''' </summary>
    Public Property Password() As String
        Get
            Return Me.mPassword
        End Get
        Set(ByVal value As String)
            Me.mPassword = value
        End Set
    End Property

#End Region

End Class
End Namespace
