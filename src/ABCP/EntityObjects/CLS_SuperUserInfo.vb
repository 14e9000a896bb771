' Holds one user account: identity and login data, position, level, chief, contact details, and an
' access window made of a day-of-month range, an hour range and a Days string. Every String
' property except Telefono wraps a private field initialised to String.Empty, so on a new instance
' it reads as empty rather than Nothing. MemberOf carries the user's group links as
' CLS_RelGroupUserInfo records, and FieldName gives the field name paired with each scalar
' property.
Namespace ABCP.EntityObjects
    Public Class CLS_SuperUserInfo
        Public Property Id As Integer

        ''' <summary>
        ''' Each private field is read and written only through its property, so its initialiser is
        ''' the value a new instance exposes.
        ''' </summary>
        Private mvarInitials As String = String.Empty

        Public Property Initials As String
            Get
                Return mvarInitials
            End Get
            Set(ByVal value As String)
                mvarInitials = value
            End Set
        End Property

        Private mvarName As String = String.Empty

        Public Property Name As String
            Get
                Return mvarName
            End Get
            Set(ByVal value As String)
                mvarName = value
            End Set
        End Property

        Private mvarLogin As String = String.Empty

        Public Property Login As String
            Get
                Return mvarLogin
            End Get
            Set(ByVal value As String)
                mvarLogin = value
            End Set
        End Property

        Private mvarPassword As String = String.Empty

        Public Property Password As String
            Get
                Return mvarPassword
            End Get
            Set(ByVal value As String)
                mvarPassword = value
            End Set
        End Property

        Public Property PositionId As Integer

        Public Property Level As Integer

        ''' <summary>
        ''' The defaults of 1 and 31 give a new instance the widest day-of-month range; the setters
        ''' store any Short as given, with no range check and no check that InitialDay is not
        ''' greater than FinalDay.
        ''' </summary>
        Private mvarInitialDay As Short = 1

        Public Property InitialDay As Short
            Get
                Return mvarInitialDay
            End Get
            Set(Value As Short)
                mvarInitialDay = Value
            End Set
        End Property

        Private mvarFinalDay As Short = 31

        Public Property FinalDay As Short
            Get
                Return mvarFinalDay
            End Get
            Set(Value As Short)
                mvarFinalDay = Value
            End Set
        End Property

        ''' <summary>
        ''' The two hour defaults share the same fixed calendar day and run from 00:00:00 to
        ''' 23:59:59, so a new instance spans one full day; only the time of day differs between
        ''' them.
        ''' </summary>
        Private mvarInitialHour As Date = New Date(2010, 1, 1, 0, 0, 0)

        Public Property InitialHour As Date
            Get
                Return mvarInitialHour
            End Get
            Set(Value As Date)
                mvarInitialHour = Value
            End Set
        End Property

        Private mvarFinalHour As Date = New Date(2010, 1, 1, 23, 59, 59)

        Public Property FinalHour As Date
            Get
                Return mvarFinalHour
            End Get
            Set(Value As Date)
                mvarFinalHour = Value
            End Set
        End Property

        ''' <summary>
        ''' Days starts empty, and the setter stores any text as given without parsing or validating
        ''' it.
        ''' </summary>
        Private mvarDays As String = String.Empty

        Public Property Days As String
            Get
                Return mvarDays
            End Get
            Set(Value As String)
                mvarDays = Value
            End Set
        End Property

        Private mvarEmail As String = String.Empty

        Public Property Email As String
            Get
                Return mvarEmail
            End Get
            Set(Value As String)
                mvarEmail = Value
            End Set
        End Property

        Private mvarCode As String = String.Empty

        Public Property Code As String
            Get
                Return mvarCode
            End Get
            Set(Value As String)
                mvarCode = Value
            End Set
        End Property

        Public Property ChiefId As Integer

        ''' <summary>
        ''' This is an auto-property with no initialiser, so it starts False; its field name is
        ''' FieldName.UseEmail, which is spelled differently from the property.
        ''' </summary>
        Public Property UseMail() As Boolean

        'Grupos en los cuales es integrante el usuario
        Public Property MemberOf As List(Of CLS_RelGroupUserInfo)

        ''' <summary>
        ''' This field has no initialiser, so unlike the other string fields Telefono starts as
        ''' Nothing and callers must handle that.
        ''' </summary>
        Private mvarTelefono As String
        Public Property Telefono As String
            Get
                Return mvarTelefono
            End Get
            Set(value As String)
                mvarTelefono = value
            End Set
        End Property

        ''' <summary>
        ''' There is one constant per scalar property. MemberOf, a list of CLS_RelGroupUserInfo, has
        ''' no entry, and the UseMail property is keyed here as UseEmail.
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "CVE_ENC"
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
            Public Const Telefono As String = "TELEFONO"
        End Class
    End Class
End Namespace
