' Holds the settings of one book as a mutable record: identity, name, dates, folio counters,
' status, report and process strings, type flags, name parts, task list numbers, folder and table
' names, and a module link. Each property reads and writes only its own private backing field,
' with no validation or side effects, so values set in any order are kept exactly as given. Field
' initializers run when an instance is built, and they fix the defaults a caller sees before
' assigning anything. The nested FieldName class supplies string constants that match three of the
' property names.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Imports DevExpress


Namespace eBook.EntityObjects
''' <summary>
''' Equals and GetHashCode are not overridden, so two instances with the same Id still compare as
''' different references.
''' </summary>
Public Class CLS_BookInfo

    ''' <summary>
    ''' Starts at 0 until assigned; the setter accepts any Integer, including zero and negative
    ''' values.
    ''' </summary>
    Dim _Id As Integer
    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal Value As Integer)
            _Id = Value
        End Set
    End Property

    ''' <summary>
    ''' The String.Empty initializer makes Name read as an empty string on a fresh instance rather
    ''' than Nothing; the setter still accepts Nothing and returns it afterward.
    ''' </summary>
    Dim _Name As String = String.Empty
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    Dim _Description As String = String.Empty
    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal Value As String)
            _Description = Value
        End Set
    End Property

    Dim _TemplateId As Integer
    Public Property TemplateId() As Integer
        Get
            Return _TemplateId
        End Get
        Set(ByVal Value As Integer)
            _TemplateId = Value
        End Set
    End Property

    ''' <summary>
    ''' Today is evaluated for each instance as it is built, giving the current local date with its
    ''' time part at midnight; an object created at 15:30 reads 00:00:00 as its time.
    ''' </summary>
    Dim _CreateDate As Date = Today
    Public Property CreateDate() As Date
        Get
            Return _CreateDate
        End Get
        Set(ByVal Value As Date)
            _CreateDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Also defaults to the construction date, so a fresh instance has CloseDate equal to
    ''' CreateDate; the setter does not check that a later value stays on or after CreateDate.
    ''' </summary>
    Dim _CloseDate As Date = Today
    Public Property CloseDate() As Date
        Get
            Return _CloseDate
        End Get
        Set(ByVal Value As Date)
            _CloseDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Both folio counters start at 1 rather than 0; nothing here keeps ActualFolio at or above
    ''' InitialFolio, so any relation between them is left to callers.
    ''' </summary>
    Dim _InitialFolio As Integer = 1
    Public Property InitialFolio() As Integer
        Get
            Return _InitialFolio
        End Get
        Set(ByVal Value As Integer)
            _InitialFolio = Value
        End Set
    End Property

    Dim _ActualFolio As Integer = 1
    Public Property ActualFolio() As Integer
        Get
            Return _ActualFolio
        End Get
        Set(ByVal Value As Integer)
            _ActualFolio = Value
        End Set
    End Property

    ''' <summary>
    ''' Explicit values fix Active at 0 and Inactive at 1 regardless of member order; converting any
    ''' other integer to eStatus succeeds without error and gives an unnamed value.
    ''' </summary>
    Public Enum eStatus
        Active = 0
        Inactive = 1
    End Enum

    ''' <summary>
    ''' New instances start as Active, the member whose value is 0.
    ''' </summary>
    Dim _Status As eStatus = eStatus.Active
    Public Property Status() As eStatus
        Get
            Return _Status
        End Get
        Set(ByVal Value As eStatus)
            _Status = Value
        End Set
    End Property

    Dim _LastUser As String = String.Empty
    Public Property LastUser() As String
        Get
            Return _LastUser
        End Get
        Set(ByVal Value As String)
            _LastUser = Value
        End Set
    End Property

    ''' <summary>
    ''' Like the other Date fields, this defaults to the construction date at midnight, and it is
    ''' not updated when other properties change.
    ''' </summary>
    Dim _LastModification As Date = Today
    Public Property LastModification() As Date
        Get
            Return _LastModification
        End Get
        Set(ByVal Value As Date)
            _LastModification = Value
        End Set
    End Property

    ''' <summary>
    ''' Report1 and Report2 are independent strings that both start empty; neither is checked or
    ''' derived from the other.
    ''' </summary>
    Dim _Report1 As String = String.Empty
    Public Property Report1() As String
        Get
            Return _Report1
        End Get
        Set(ByVal Value As String)
            _Report1 = Value
        End Set
    End Property

    Dim _Position As Integer
    Public Property Position() As Integer
        Get
            Return _Position
        End Get
        Set(ByVal Value As Integer)
            _Position = Value
        End Set
    End Property

    Dim _isMonthlyBook As Boolean = False
    Public Property isMonthlyBook() As Boolean
        Get
            Return _isMonthlyBook
        End Get
        Set(ByVal Value As Boolean)
            _isMonthlyBook = Value
        End Set
    End Property

    Dim _Report2 As String = String.Empty
    Public Property Report2() As String
        Get
            Return _Report2
        End Get
        Set(ByVal Value As String)
            _Report2 = Value
        End Set
    End Property

    ''' <summary>
    ''' The process and parameter strings are stored as opaque text with empty defaults; nothing
    ''' here parses them or ties a process to its parameters.
    ''' </summary>
    Dim _OptionalProcess As String = String.Empty
    Public Property OptionalProcess() As String
        Get
            Return _OptionalProcess
        End Get
        Set(ByVal Value As String)
            _OptionalProcess = Value
        End Set
    End Property

    Dim _OptionalParameters As String = String.Empty
    Public Property OptionalParameters() As String
        Get
            Return _OptionalParameters
        End Get
        Set(ByVal Value As String)
            _OptionalParameters = Value
        End Set
    End Property

    Dim _MandatoryProcess As String = String.Empty
    Public Property MandatoryProcess() As String
        Get
            Return _MandatoryProcess
        End Get
        Set(ByVal Value As String)
            _MandatoryProcess = Value
        End Set
    End Property

    Dim _MandatoryParameters As String = String.Empty
    Public Property MandatoryParameters() As String
        Get
            Return _MandatoryParameters
        End Get
        Set(ByVal Value As String)
            _MandatoryParameters = Value
        End Set
    End Property

    ''' <summary>
    ''' The four book-kind flags are independent Booleans that all default to False; nothing
    ''' prevents more than one of them from being True at once.
    ''' </summary>
    Dim _IsVirtualBook As Boolean = False
    Public Property IsVirtualBook() As Boolean
        Get
            Return _IsVirtualBook
        End Get
        Set(ByVal Value As Boolean)
            _IsVirtualBook = Value
        End Set
    End Property

    Dim _IsWorkSpace As Boolean = False
    Public Property IsWorkSpace() As Boolean
        Get
            Return _IsWorkSpace
        End Get
        Set(ByVal Value As Boolean)
            _IsWorkSpace = Value
        End Set
    End Property

    Dim _IsInternalBook As Boolean = False
    Public Property IsInternalBook() As Boolean
        Get
            Return _IsInternalBook
        End Get
        Set(ByVal Value As Boolean)
            _IsInternalBook = Value
        End Set
    End Property

    Dim _IsExcelBook As Boolean = False
    Public Property IsExcelBook() As Boolean
        Get
            Return _IsExcelBook
        End Get
        Set(ByVal Value As Boolean)
            _IsExcelBook = Value
        End Set
    End Property

    ''' <summary>
    ''' The five name parts are separate empty-string fields; Name is not built from them and does
    ''' not change when they are set.
    ''' </summary>
    Dim _PartialName1 As String = String.Empty
    Public Property PartialName1() As String
        Get
            Return _PartialName1
        End Get
        Set(ByVal Value As String)
            _PartialName1 = Value
        End Set
    End Property

    Dim _PartialName2 As String = String.Empty
    Public Property PartialName2() As String
        Get
            Return _PartialName2
        End Get
        Set(ByVal Value As String)
            _PartialName2 = Value
        End Set
    End Property

    Dim _PartialName3 As String = String.Empty
    Public Property PartialName3() As String
        Get
            Return _PartialName3
        End Get
        Set(ByVal Value As String)
            _PartialName3 = Value
        End Set
    End Property

    Dim _PartialName4 As String = String.Empty
    Public Property PartialName4() As String
        Get
            Return _PartialName4
        End Get
        Set(ByVal Value As String)
            _PartialName4 = Value
        End Set
    End Property

    Dim _PartialName5 As String = String.Empty
    Public Property PartialName5() As String
        Get
            Return _PartialName5
        End Get
        Set(ByVal Value As String)
            _PartialName5 = Value
        End Set
    End Property

    ''' <summary>
    ''' TaskList1 and TaskList2 have no initializer, so both start at 0.
    ''' </summary>
    Dim _TaskList1 As Integer
    Public Property TaskList1() As Integer
        Get
            Return _TaskList1
        End Get
        Set(ByVal Value As Integer)
            _TaskList1 = Value
        End Set
    End Property

    Dim _TaskList2 As Integer
    Public Property TaskList2() As Integer
        Get
            Return _TaskList2
        End Get
        Set(ByVal Value As Integer)
            _TaskList2 = Value
        End Set
    End Property

    Dim _Folder As String = String.Empty
    Public Property Folder() As String
        Get
            Return _Folder
        End Get
        Set(ByVal Value As String)
            _Folder = Value
        End Set
    End Property

    Dim _HeaderTableName As String = String.Empty
    Public Property HeaderTableName() As String
        Get
            Return _HeaderTableName
        End Get
        Set(ByVal Value As String)
            _HeaderTableName = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike most string fields here, this has no initializer, so DetailTableName reads Nothing
    ''' until assigned; code that concatenates it or calls methods on it must allow for that.
    ''' </summary>
    Dim _DetailTableName As String
    Public Property DetailTableName() As String
        Get
            Return _DetailTableName
        End Get
        Set(ByVal Value As String)
            _DetailTableName = Value
        End Set
    End Property

    Dim _IsForModule As Boolean
    Public Property IsForModule() As Boolean
        Get
            Return _IsForModule
        End Get
        Set(ByVal Value As Boolean)
            _IsForModule = Value
        End Set
    End Property

    ''' <summary>
    ''' This also has no initializer and reads Nothing on a fresh instance, unlike the string fields
    ''' that start empty.
    ''' </summary>
    Dim _ModuleName As String
    Public Property ModuleName() As String
        Get
            Return _ModuleName
        End Get
        Set(ByVal Value As String)
            _ModuleName = Value
        End Set
    End Property

    Dim _IdObjetoObligatorio As Integer
    Public Property IdObjetoObligatorio() As Integer
        Get
            Return _IdObjetoObligatorio
        End Get
        Set(ByVal Value As Integer)
            _IdObjetoObligatorio = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds literal strings equal to the names of the last three properties, for code that refers
    ''' to those properties by name. These are plain constants, so renaming a property leaves its
    ''' constant unchanged, and no constants exist for the other properties.
    ''' </summary>
    Public Class FieldName
        Public Const IsForModule As String = "IsForModule"
        Public Const ModuleName As String = "ModuleName"
        Public Const IdObjetoObligatorio As String = "IdObjetoObligatorio"
    End Class

End Class
End Namespace
