' Stand-in for the maker's LORVAVEX.PROCNASA.GLOBAL module, which can't be had here: the settings object
' (CONFIG) and the signed-in user (gUsuario) that this library reads.
Imports System.Configuration

Namespace LORVAVEX.PROCNASA
    Public Module [GLOBAL]
        Public CONFIG As New CLS_CONFIG
        Public gUsuario As New CLS_USUARIO
        Public productName As String = "MINETRA"

        Public Class INFOCOENX
            Public Shared MESSAGE_TITLE As String = "MINETRA"
        End Class
    End Module

    ''' <summary>The calling program's settings, read from its appSettings by Read().</summary>
    Public Class CLS_CONFIG
        Public Property CONN_STRING_BOOK As String = ""
        Public Property CONN_STRING_SIST As String = ""
        Public Property CONN_STRING_PASS As String = ""
        Public Property SystemConnectionString As String = ""
        Public Property EstuderConnectionString As String = ""
        Public Property PassConnectionString As String = ""
        Public Property AppName As String = "MINETRA"
        Public Property NameApp As String = "MINETRA"
        ' These come from the licence, never from the settings; the licence stand-in grants nothing.
        Public ReadOnly Property LicenseCode As Integer = 0
        Public ReadOnly Property LicenseSerial As String = ""
        Public ReadOnly Property ProjectCode As Integer = 0

        Public Sub Read()
            Dim s = ConfigurationManager.AppSettings
            SystemConnectionString = If(s("SystemConnectionString"), SystemConnectionString)
            EstuderConnectionString = If(s("EstuderConnectionString"), EstuderConnectionString)
            PassConnectionString = If(s("PassConnectionString"), PassConnectionString)
            AppName = If(s("AppName"), AppName)
            NameApp = If(s("NameApp"), NameApp)
        End Sub
    End Class

    ''' <summary>The signed-in user.</summary>
    Public Class CLS_USUARIO
        Public Property Login As String = ""
        Public Property Iniciales As String = ""
        Public Property Password As String = ""
        Public Property Nombre As String = ""
        ''' <summary>Users who report to this one, held by the calling program.</summary>
        Public Property Subordinados As New List(Of CLS_USUARIO)

        Public Function GetInicialesYSusSubordinados(user As CLS_USUARIO) As String
            Return String.Join(",", {user.Iniciales}.Concat(user.Subordinados.Select(Function(u) u.Iniciales)).Select(Function(x) "'" & x.Replace("'", "''") & "'"))
        End Function

        Public Function GetLoginYSusSubordinados(user As CLS_USUARIO) As String
            Return String.Join(",", {user.Login}.Concat(user.Subordinados.Select(Function(u) u.Login)).Select(Function(x) "'" & x.Replace("'", "''") & "'"))
        End Function
    End Class
End Namespace
