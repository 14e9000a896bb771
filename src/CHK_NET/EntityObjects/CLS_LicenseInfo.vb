' Holds one license's data as get/set properties over private fields, with two nested enums for
' its status and type and a client-type field borrowed from CLS_ClientInfo. Status, LicenseType
' and the dates are stored side by side with no logic linking them. Nothing here marks a license
' Expired when ExpirationDate passes, or checks that CreationDate comes before it. Every setter
' stores its value unchecked.
Namespace CHK_NET.EntityObjects

    Public Class CLS_LicenseInfo


#Region "CLS_LicenseInfo Class Attributes"

        Private _id As Integer
        ''' <summary>
        ''' Text fields start as String.Empty, so an unset key, code, question or name reads as an
        ''' empty string rather than Nothing.
        ''' </summary>
        Private _serialKey As String = String.Empty
        Private _clientId As Integer
        Private _creationDate As Date
        ''' <summary>
        ''' Declared as _expirationDate but written as _ExpirationDate in the property. Visual Basic
        ''' names are case-insensitive, so both spellings refer to this one field.
        ''' </summary>
        Private _expirationDate As Date
        ''' <summary>
        ''' The Integer limits default to 0, and the class sets no range, so negative values are
        ''' stored as given.
        ''' </summary>
        Private _maximumProjects As Integer
        Private _maximumUsers As Integer
        ''' <summary>
        ''' Enum fields start at their first member, both with value 0: Active for _status and Demo
        ''' for _licenseType.
        ''' </summary>
        Private _status As eStatus
        Private _verificationDate As Date
        Private _licenseType As eType
        Private _licenseKey As String = String.Empty
        Private _Initial As Boolean
        Private _securityCode As String = String.Empty
        Private _Email As String = String.Empty
        Private _SecretQuestion As String = String.Empty
        Private _SecretAnswer As String = String.Empty
        ''' <summary>
        ''' IsLibrary and LibraryName are separate fields, and setting one does not change the
        ''' other.
        ''' </summary>
        Private _IsLibrary As Boolean
        Private _LibraryName As String = String.Empty
        Private _Comment As String = String.Empty
        Private _IsMaster As Boolean
        ''' <summary>
        ''' Reuses CLS_ClientInfo.eClientType rather than an enum of its own, so a license and a
        ''' client share the same Normal and Reseller values; the default is Normal.
        ''' </summary>
        Private _ClientType As CLS_ClientInfo.eClientType

#End Region


#Region "CLS_LicenseInfo Class Properties"

        Public Property Id() As Integer
            Get
                Return _id
            End Get
            Set(ByVal value As Integer)
                _id = value
            End Set
        End Property

        Public Property SerialKey() As String
            Get
                Return _serialKey
            End Get
            Set(ByVal value As String)
                _serialKey = value
            End Set
        End Property

        Public Property ClientId() As Integer
            Get
                Return _clientId
            End Get
            Set(ByVal value As Integer)
                _clientId = value
            End Set
        End Property

        Public Property CreationDate() As Date
            Get
                Return _creationDate
            End Get
            Set(ByVal value As Date)
                _creationDate = value
            End Set
        End Property

        Public Property ExpirationDate() As Date
            Get
                Return _ExpirationDate
            End Get
            Set(ByVal value As Date)
                _ExpirationDate = value
            End Set
        End Property

        Public Property MaximumProjects() As Integer
            Get
                Return _maximumProjects
            End Get
            Set(ByVal value As Integer)
                _maximumProjects = value
            End Set
        End Property

        Public Property MaximumUsers() As Integer
            Get
                Return _maximumUsers
            End Get
            Set(ByVal value As Integer)
                _maximumUsers = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the stored value only; it is not recomputed from ExpirationDate or
        ''' VerificationDate.
        ''' </summary>
        Public Property Status() As eStatus
            Get
                Return _status
            End Get
            Set(ByVal value As eStatus)
                _status = value
            End Set
        End Property

        ''' <summary>
        ''' Like the other Date fields, holds Date.MinValue until assigned, so an unset verification
        ''' date sorts before any real one.
        ''' </summary>
        Public Property VerificationDate() As Date
            Get
                Return _verificationDate
            End Get
            Set(ByVal value As Date)
                _verificationDate = value
            End Set
        End Property

        Public Property LicenseType() As eType
            Get
                Return _licenseType
            End Get
            Set(ByVal value As eType)
                _licenseType = value
            End Set
        End Property

        Public Property LicenseKey() As String
            Get
                Return _licenseKey
            End Get
            Set(ByVal value As String)
                _licenseKey = value
            End Set
        End Property

        Public Property Initial() As Boolean
            Get
                Return _Initial
            End Get
            Set(ByVal value As Boolean)
                _Initial = value
            End Set
        End Property

        Public Property SecurityCode() As String
            Get
                Return _securityCode
            End Get
            Set(ByVal value As String)
                _securityCode = value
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

        Public Property SecretQuestion() As String
            Get
                Return _SecretQuestion
            End Get
            Set(ByVal value As String)
                _SecretQuestion = value
            End Set
        End Property

        Public Property SecretAnswer() As String
            Get
                Return _SecretAnswer
            End Get
            Set(ByVal value As String)
                _SecretAnswer = value
            End Set
        End Property

        Public Property IsLibrary() As Boolean
            Get
                Return _IsLibrary
            End Get
            Set(ByVal value As Boolean)
                _IsLibrary = value
            End Set
        End Property


        Public Property LibraryName() As String
            Get
                Return _LibraryName
            End Get
            Set(ByVal value As String)
                _LibraryName = value
            End Set
        End Property

        Public Property Comment() As String
            Get
                Return _Comment
            End Get
            Set(ByVal value As String)
                _Comment = value
            End Set
        End Property

        Public Property IsMaster() As Boolean
            Get
                Return _IsMaster
            End Get
            Set(ByVal value As Boolean)
                _IsMaster = value
            End Set
        End Property

        Public Property ClientType() As CLS_ClientInfo.eClientType
            Get
                Return _ClientType
            End Get
            Set(ByVal value As CLS_ClientInfo.eClientType)
                _ClientType = value
            End Set
        End Property

#End Region

#Region "Other Class Defined Attributes & Properties"


        ''' <summary>
        ''' Implicit values are Active = 0 and Expired = 1, so adding a member before Expired
        ''' changes its number.
        ''' </summary>
        Public Enum eStatus
            Active
            Expired
        End Enum

        ''' <summary>
        ''' Implicit values are Demo = 0 and Definitive = 1, which makes Demo the default for a new
        ''' instance.
        ''' </summary>
        Public Enum eType
            Demo
            Definitive
        End Enum

#End Region


    End Class

End Namespace
