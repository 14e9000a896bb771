' Holds one user's data as plain get/set properties over private fields, with no validation or
' logic between them. Each property reads and writes exactly one field, so a value that is set is
' the value read back. The nested FieldName class supplies string constants named after the
' properties for code elsewhere to pair with them; nothing in this class reads those constants.
Namespace ABCP.EntityObjects

    Public Class CLS_UserInfo

#Region "Atributtes"

        Private _Id As Integer
        ''' <summary>
        ''' String fields start as String.Empty, so a fresh instance returns empty strings rather
        ''' than Nothing. A caller that assigns Nothing still gets Nothing back, because the setters
        ''' do not check the value.
        ''' </summary>
        Private _Initials As String = String.Empty
        Private _Name As String = String.Empty
        Private _Login As String = String.Empty
        Private _Password As String = String.Empty
        Private _PositionId As Integer
        Private _Level As Integer
        ''' <summary>
        ''' The defaults 1 and 31 take in every day number a month can have, so an unchanged
        ''' instance sets no limit by day. The setters accept any Int16 and do not keep InitialDay
        ''' at or below FinalDay.
        ''' </summary>
        Private _InitialDay As Int16 = 1
        Private _FinalDay As Int16 = 31
        ''' <summary>
        ''' Both hour defaults share one calendar date, so only their time parts differ: 00:00:00
        ''' here and 23:59:59 below, which together span a whole day.
        ''' </summary>
        Private _InitialHour As New DateTime(2010, 1, 1, 0, 0, 0)
        Private _FinalHour As New DateTime(2010, 1, 1, 23, 59, 59)
        Private _Days As String = String.Empty
        Private _Email As String = String.Empty
        Private _Code As String = String.Empty
        Private _ChiefId As Integer
        Private _UseMail As Boolean
        ''' <summary>
        ''' Left uninitialised, so MemberOf returns Nothing until a list is assigned, and calling
        ''' Add on it before then throws NullReferenceException.
        ''' </summary>
        Private _MemberOf As List(Of CLS_RelGroupUserInfo)


#End Region

#Region "Properties"

        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property

        Public Property Initials() As String
            Get
                Return _Initials
            End Get
            Set(ByVal value As String)
                _Initials = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Public Property Login() As String
            Get
                Return _Login
            End Get
            Set(ByVal value As String)
                _Login = value
            End Set
        End Property

        Public Property Password() As String
            Get
                Return _Password
            End Get
            Set(ByVal value As String)
                _Password = value
            End Set
        End Property

        Public Property PositionId() As Integer
            Get
                Return _PositionId
            End Get
            Set(ByVal value As Integer)
                _PositionId = value
            End Set
        End Property

        Public Property Level() As Integer
            Get
                Return _Level
            End Get
            Set(ByVal value As Integer)
                _Level = value
            End Set
        End Property

        Public Property InitialDay() As Int16
            Get
                Return _InitialDay
            End Get
            Set(ByVal value As Int16)
                _InitialDay = value
            End Set
        End Property

        Public Property FinalDay() As Int16
            Get
                Return _FinalDay
            End Get
            Set(ByVal value As Int16)
                _FinalDay = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as a full DateTime and nothing here strips the date, so any comparison against it
        ''' involves the date part as well as the time.
        ''' </summary>
        Public Property InitialHour() As DateTime
            Get
                Return _InitialHour
            End Get
            Set(ByVal value As DateTime)
                _InitialHour = value
            End Set
        End Property

        Public Property FinalHour() As DateTime
            Get
                Return _FinalHour
            End Get
            Set(ByVal value As DateTime)
                _FinalHour = value
            End Set
        End Property

        Public Property Days() As String
            Get
                Return _Days
            End Get
            Set(ByVal value As String)
                _Days = value
            End Set
        End Property

        Public Property Email() As String
            Get
                Return _Email
            End Get
            Set(ByVal value As String)
                _Email = value
            End Set
        End Property

        Public Property Code() As String
            Get
                Return _Code
            End Get
            Set(ByVal value As String)
                _Code = value
            End Set
        End Property

        Public Property ChiefId() As Integer
            Get
                Return _ChiefId
            End Get
            Set(ByVal value As Integer)
                _ChiefId = value
            End Set
        End Property

        Public Property UseMail() As Boolean
            Get
                Return _UseMail
            End Get
            Set(ByVal value As Boolean)
                _UseMail = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the stored list itself, not a copy, so items a caller adds or removes through it
        ''' change this instance's membership.
        ''' </summary>
        Public Property MemberOf() As List(Of CLS_RelGroupUserInfo)
            Get
                Return _MemberOf
            End Get
            Set(ByVal value As List(Of CLS_RelGroupUserInfo))
                _MemberOf = value
            End Set
        End Property

#End Region

#Region "Class FieldName"

        ''' <summary>
        ''' Constants are keyed by property name, with two exceptions: the constant for UseMail is
        ''' named UseEmail, and MemberOf has none. Code that matches property and constant names
        ''' one-to-one must allow for both.
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "Id"
            Public Const Initials As String = "INICPW"
            Public Const Name As String = "NOMBREPW"
            Public Const Login As String = "LOGIN"
            Public Const Password As String = "PASET"
            Public Const PositionId As String = "PUESTO"
            Public Const Level As String = "NIVEL"
            Public Const InitialDay As String = "DIAINI"
            Public Const FinalDay As String = "DIAFIN"
            Public Const InitialHour As String = "HORAINI"
            Public Const FinalHour As String = "HORAFIN"
            Public Const Days As String = "DIAS"
            Public Const Email As String = "EMAIL"
            Public Const Code As String = "CODIGO"
            Public Const ChiefId As String = "IDJEFE"
            Public Const UseEmail As String = "USAR_EMAIL"
        End Class

#End Region
    End Class

End Namespace
