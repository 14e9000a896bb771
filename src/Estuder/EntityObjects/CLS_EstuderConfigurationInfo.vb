' Carries one configuration record: client identity and image, SMTP mail settings, backup
' notification and schedule, logo, proxy settings and a training flag. FieldName gives the column
' name for each value. Initializers give most text properties an empty string rather than Nothing.
' SmtpServer, ProxyServer, ProxyDomain and UserName have no initializer, so they start as Nothing.
Namespace Estuder.EntityObjects
Public Class CLS_EstuderConfigurationInfo
    ''' <summary>
    ''' ImageName starts with the same text as DefaultImageName. LogoFileName starts with text that
    ''' differs from DefaultLogoName only in letter case, so only a case-insensitive comparison
    ''' treats the two as equal.
    ''' </summary>
    Public Const DefaultImageName As String = "minetra.jpg"
    Public Const DefaultLogoName As String = "logoMinetra.png"
    Class FieldName
        Public Const Id As String = "Id"
        Public Const ClientName As String = "Nombre"
        Public Const ClientAddress As String = "Direccion"
        Public Const CompanyName As String = "Empresa"
        Public Const ImageName As String = "NombreImg"
        Public Const ImageBytes As String = "Imagen"
        Public Const SmtpServer As String = "SmtpServer"
        Public Const SmtpPort As String = "SmtpPort"
        Public Const SmtpLogin As String = "SmtpLogin"
        Public Const SmtpPassword As String = "SmtpPass"
        Public Const SmtpSSL As String = "SmtpSSL"
        Public Const AdminEmail As String = "AdminEmail"
        Public Const BackupNotification As String = "RespAvisos"
        Public Const BackupDays As String = "RespDias"
        Public Const BackupDirectory As String = "RespDirect"
        Public Const BackupFrecuency As String = "BackupFrecuency"
        Public Const LogoFileName As String = "LogoFileName"
        Public Const LogoFileData As String = "LogoFileData"
        Public Const IsProxy As String = "IsProxy"
        Public Const ProxyServer As String = "ProxyServer"
        Public Const ProxyPort As String = "ProxyPort"
        Public Const ProxyDomain As String = "ProxyDomain"
        Public Const ProxyLogin As String = "ProxyLogin"
        Public Const ProxyPassword As String = "ProxyPass"
        Public Const IsTraining As String = "IsTraining"
        Public Const LastProductionProjectId = "LastProductionProjectId"
        Public Const OptionTypeId = "OptionTypeId"
        Public Const UserName = "UserName"
    End Class
    ''' <summary>
    ''' Nunca, Siempre and PorDia take the implicit values 0, 1 and 2, so BackupFrecuency on a new
    ''' instance is Nunca.
    ''' </summary>
    Public Enum backupsFrecuency
        Nunca
        Siempre
        PorDia
    End Enum
    ''' <summary>
    ''' OptionTypeId is an Integer with no initializer, so it starts at 0, like Id, SmtpPort and
    ''' ProxyPort.
    ''' </summary>
    Public Property OptionTypeId As Integer
    Public Property Id As Integer
    Public Property ClientName As String = String.Empty
    Public Property ClientAddress As String = String.Empty
    ''' <summary>
    ''' RazonSocial pairs with the FieldName.CompanyName column (Empresa), so its name matches no
    ''' constant.
    ''' </summary>
    Public Property RazonSocial As String = String.Empty
    Public Property ImageName As String = "minetra.jpg"
    ''' <summary>
    ''' Image and LogoFileData have no initializer and stay Nothing until assigned, so reading their
    ''' length needs a Nothing check first.
    ''' </summary>
    Public Property Image As Byte()
    Public Property SmtpServer As String
    Public Property SmtpPort As Integer
    Public Property SmtpLogin As String = String.Empty
    Public Property SmtpPass As String = String.Empty
    Public Property SmtpSSL As Boolean
    ''' <summary>
    ''' AdministratorEmail pairs with FieldName.AdminEmail, and BackupNotificationDays pairs with
    ''' FieldName.BackupDays (RespDias).
    ''' </summary>
    Public Property AdministratorEmail As String = String.Empty
    Public Property BackupNotification As Boolean
    Public Property BackupNotificationDays As Integer
    Public Property BackupDirectory As String = String.Empty
    Public Property BackupFrecuency As backupsFrecuency
    Public Property LogoFileName As String = "logominetra.png"
    Public Property LogoFileData As Byte()
    Public Property IsProxy As Boolean
    Public Property ProxyServer As String
    Public Property ProxyPort As Integer
    Public Property ProxyDomain As String
    Public Property ProxyLogin As String = String.Empty
    Public Property ProxyPass As String = String.Empty
    Public Property IsTraining As Boolean
    Public Property LastProductionProjectId As Integer
    Public Property UserName As String

End Class
End Namespace
