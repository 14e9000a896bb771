Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports LORVAVEX.PROCNASA

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Starts the SQL Server stand-in on a free loopback port with a fresh database and the schema,
''' points CONFIG at it through the tests' settings and signs in a test user.</summary>
Public Class DatabaseFixture
    Implements IDisposable

    Public ReadOnly Server As SqlServerStandIn.TdsServer
    Public ReadOnly DatabaseFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "cf-tests-" & Guid.NewGuid.ToString("N") & ".db")

    Public Sub New()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Server = SqlServerStandIn.TdsServer.Start(port, DatabaseFile, IO.Path.Combine(RepoRoot, "src", "Database", "CoreFoundation.sql"))
        LORVAVEX.MINETRA.CoreFoundation.eBook.ModFunciones.inicializaConfig()
        With [GLOBAL].CONFIG
            .SystemConnectionString = .SystemConnectionString.Replace("{port}", port)
            .CONN_STRING_BOOK = .CONN_STRING_BOOK.Replace("{port}", port)
            .CONN_STRING_SIST = .CONN_STRING_SIST.Replace("{port}", port)
            .CONN_STRING_PASS = .CONN_STRING_PASS.Replace("{port}", port)
        End With
        [GLOBAL].gUsuario = New CLS_USUARIO With {.Login = "tester", .Iniciales = "TST", .Nombre = "Test User", .Password = "pw"}
    End Sub

    Public Shared ReadOnly Property RepoRoot As String
        Get
            Dim dir = New IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
            While Not IO.File.Exists(IO.Path.Combine(dir.FullName, "src", "Database", "CoreFoundation.sql"))
                dir = dir.Parent
            End While
            Return dir.FullName
        End Get
    End Property

    ''' <summary>Runs SQL on the test database and gives back its first result set.</summary>
    Public Function Query(sql As String) As DataTable
        Return DataAccess.SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.CONN_STRING_BOOK)
    End Function

    ''' <summary>Runs work with the book connections pooled down to one that waits a second for its turn,
    ''' so that a connection work leaves open makes its next connection fail. Gives back the messages shown.</summary>
    Public Function OnOnePooledConnection(work As Action) As List(Of String)
        Dim saved = [GLOBAL].CONFIG.CONN_STRING_BOOK
        [GLOBAL].CONFIG.CONN_STRING_BOOK = saved.Replace("Pooling=false", "Pooling=true;Max Pool Size=1;Connect Timeout=1")
        Try
            Return Dialogs.Answering(work)
        Finally
            [GLOBAL].CONFIG.CONN_STRING_BOOK = saved
            SqlClient.SqlConnection.ClearAllPools()
        End Try
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Stop()
        IO.File.Delete(DatabaseFile)
    End Sub
End Class

<CollectionDefinition("db")>
Public Class DatabaseCollection
    Implements ICollectionFixture(Of DatabaseFixture)
End Class

''' <summary>Drives the dialogs that open while a piece of work runs on this thread.</summary>
Public Module Dialogs
    ''' <summary>Runs work; each dialog that opens meanwhile is handed to answer, which drives it through
    ''' its own controls. A message box is closed and its text recorded. Gives back those texts.</summary>
    Public Function Answering(work As Action, Optional answer As Action(Of Form) = Nothing) As List(Of String)
        Dim messages As New List(Of String)
        Dim seen As New HashSet(Of Form)
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                        If Not f.Visible OrElse seen.Contains(f) Then Continue For
                        seen.Add(f)
                        If f.GetType.Name = "MessageBoxForm" Then
                            messages.Add(f.Text & ": " & String.Join(" ", f.GetType.GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).
                                Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) CStr(x.GetValue(f)))))
                            f.Close()
                        ElseIf answer IsNot Nothing Then
                            answer(f)
                        Else
                            f.Close()
                        End If
                    Next
                End Sub
            timer.Start()
            work()
        End Using
        Return messages
    End Function

    ''' <summary>The control of that name inside the form, at any depth.</summary>
    Public Function Find(Of T As Control)(parent As Control, name As String) As T
        Return CType(parent.Controls.Find(name, True).First(), T)
    End Function
End Module
