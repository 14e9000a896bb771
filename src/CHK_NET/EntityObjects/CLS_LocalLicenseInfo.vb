' Holds one locally kept license record as plain properties, with a nested class that pairs each
' property with a fixed key string. Nothing here fills, checks or saves the values; callers do all
' of that.
Namespace CHK_NET.EntityObjects
Public Class CLS_LocalLicenseInfo

    Public Property LicenseId As Integer
    Public Property ClientId As Integer
    Public Property ClientType As CLS_ClientInfo.eClientType
    Public Property ProjectId As Integer
    Public Property ProjectName As String
    ''' <summary>
    ''' Date properties with no initializer, such as this one and LastVerification, hold
    ''' Date.MinValue until they are set.
    ''' </summary>
    Public Property ExpirationDate As Date
    Public Property MaxProjects As Integer
    Public Property MaxUsers As Integer
    Public Property LicenseStatus As CLS_LicenseInfo.eStatus
    Public Property LastVerification As Date
    Public Property LicenseType As CLS_LicenseInfo.eType
    Public Property LicenseCode As String
    Public Property IsLibrary As Boolean
    Public Property ProductVersion As String


    ''' <summary>
    ''' The keys run from FIELD01 to FIELD14 in the same order as the properties above, so a new
    ''' property also needs the next key number added here.
    ''' </summary>
    Public Class FieldName
        Public Const LicenseId As String = "FIELD01"
        Public Const ClientId As String = "FIELD02"
        Public Const ClientType As String = "FIELD03"
        Public Const ProjectId As String = "FIELD04"
        Public Const ProjectName As String = "FIELD05"
        Public Const ExpirationDate As String = "FIELD06"
        Public Const MaxProjects As String = "FIELD07"
        Public Const MaxUsers As String = "FIELD08"
        Public Const LicenseStatus As String = "FIELD09"
        Public Const LastVerification As String = "FIELD10"
        Public Const LicenseType As String = "FIELD11"
        Public Const LicenseCode As String = "FIELD12"
        Public Const IsLibrary As String = "FIELD13"
        Public Const ProductVersion As String = "FIELD14"
    End Class

End Class
End Namespace
