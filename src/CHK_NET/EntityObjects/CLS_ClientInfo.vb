' Holds one client's data as get/set properties over private fields. It also has a nested
' FieldName class of string constants, one per property, and the eClientType enum that classifies
' a client. The setters store values unchecked, so the entity carries whatever a caller loads into
' it.
Namespace CHK_NET.EntityObjects

    Public Class CLS_ClientInfo

#Region "CLS_ClientInfo Class Attributes"

        Private _id As Integer
        ''' <summary>
        ''' String fields start as String.Empty, so unset text properties read as empty strings
        ''' rather than Nothing.
        ''' </summary>
        Private _code As String = String.Empty
        Private _name As String = String.Empty
        Private _address As String = String.Empty
        Private _email As String = String.Empty
        Private _password As String = String.Empty
        Private _comments As String = String.Empty
        ''' <summary>
        ''' Holds the type's default, Date.MinValue, until assigned.
        ''' </summary>
        Private _creationDate As Date
        ''' <summary>
        ''' A plain Integer with a default of 0; nothing here checks that it matches the Id of
        ''' another CLS_ClientInfo.
        ''' </summary>
        Private _parentId As Integer
        ''' <summary>
        ''' Defaults to Normal, the enum's first member with value 0, until set.
        ''' </summary>
        Private _clientType As eClientType
        Private _phoneNumber As String = String.Empty

#End Region

#Region "CLS_ClientInfo Class Properties"

        Public Property Id() As Integer
            Get
                Return _id
            End Get
            Set(ByVal value As Integer)
                _id = value
            End Set
        End Property

        Public Property Code() As String
            Get
                Return _code
            End Get
            Set(ByVal value As String)
                _code = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

        Public Property Address() As String
            Get
                Return _address
            End Get
            Set(ByVal value As String)
                _address = value
            End Set
        End Property

        Public Property Email() As String
            Get
                Return _email
            End Get
            Set(ByVal value As String)
                _email = value
            End Set
        End Property

        Public Property Password() As String
            Get
                Return _password
            End Get
            Set(ByVal value As String)
                _password = value
            End Set
        End Property

        Public Property Comments() As String
            Get
                Return _comments
            End Get
            Set(ByVal value As String)
                _comments = value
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

        Public Property ParentId() As Integer
            Get
                Return _parentId
            End Get
            Set(ByVal value As Integer)
                _parentId = value
            End Set
        End Property

        ''' <summary>
        ''' Typed as the nested enum, so callers outside this class refer to it as
        ''' CLS_ClientInfo.eClientType.
        ''' </summary>
        Public Property ClientType() As eClientType
            Get
                Return _clientType
            End Get
            Set(ByVal value As eClientType)
                _clientType = value
            End Set
        End Property

        Public Property PhoneNumber() As String
            Get
                Return _phoneNumber
            End Get
            Set(ByVal value As String)
                _phoneNumber = value
            End Set
        End Property

#End Region

#Region "Other Class Defined Attributes & Properties"

        ''' <summary>
        ''' Eleven constants, one for each property and each keyed by the property's own name, so
        ''' code can pair a property with its constant by name.
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "ID"
            Public Const Code As String = "CVE_CLIENTE"
            Public Const Name As String = "NOMBRE"
            Public Const Address As String = "DIRECCION"
            Public Const Email As String = "CORREO"
            Public Const Password As String = "PASSWORD"
            Public Const Comments As String = "COMO"
            Public Const CreationDate As String = "FHA_ALTA"
            Public Const ParentId As String = "CVE_PADRE"
            Public Const ClientType As String = "TIPO_CLIENTE"
            Public Const PhoneNumber As String = "TELEFONO"
        End Class

        ''' <summary>
        ''' Members take the implicit values Normal = 0 and Reseller = 1. CLS_LicenseInfo reuses
        ''' this enum, so adding or reordering members shifts those numbers for both classes.
        ''' </summary>
        Public Enum eClientType
            Normal
            Reseller
        End Enum

#End Region

    End Class

End Namespace
