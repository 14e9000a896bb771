' Resolves a named environment variable to its current value, mostly from the shared gUsuario
' object: login, password, name, initials, or initials and logins including subordinates. Unmapped
' members yield Nothing, and any failure is written to the console and rethrown.
Option Explicit On
Option Infer On
Option Strict On

Imports LORVAVEX.PROCNASA

Namespace Common.EntityObjects
Public Class CLS_EnvironmentVariables
    Enum eVariable
        None
        Usuario
        Contraseña
        FechaActual
        NombreDelUsuario
        InicialesDelUsuario
        InicialesYSusSubordinados
        LoginYSusSubordinados
        MesProcesoSinf
        AnioProcesoSinf
    End Enum

    ''' <summary>
    ''' Returns Object, so callers must cast per member: FechaActual gives a Date, and the others
    ''' give whatever gUsuario supplies.
    ''' </summary>
    Public Shared Function GetEnvironmentVariableValue(ByVal Variable As eVariable) As Object
        Try
            Select Case Variable
                Case eVariable.Contraseña : Return gUsuario.Password
                Case eVariable.FechaActual : Return Date.Now
                Case eVariable.NombreDelUsuario : Return gUsuario.Nombre
                Case eVariable.Usuario : Return gUsuario.Login
                Case eVariable.InicialesDelUsuario : Return gUsuario.Iniciales
                Case eVariable.InicialesYSusSubordinados : Return gUsuario.GetInicialesYSusSubordinados(gUsuario)
                Case eVariable.LoginYSusSubordinados : Return gUsuario.GetLoginYSusSubordinados(gUsuario)
                ' None, MesProcesoSinf and AnioProcesoSinf have no case and land here.
                Case Else : Return Nothing
            End Select
        Catch ex As Exception
            Dim Msg = String.Format("Error inicializando las variables de entorno" & vbCr & "{0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function

End Class
End Namespace
