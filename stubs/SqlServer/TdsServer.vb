' Stands in for Microsoft SQL Server, which can't be had here: a TDS 7.x server on 127.0.0.1 for
' System.Data.SqlClient (no encryption). One thread per client connection; each session has its own
' SQLite connection, and the server's lock lets one request run at a time.
' In-process: Dim s = SqlServerStandIn.TdsServer.Start(port, "data.db", "schema.sql") ... s.Stop()
' Command line: mono SqlServerStandIn.exe PORT DATABASE_FILE [SCHEMA_SCRIPT ...]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace SqlServerStandIn

    ''' <summary>
    ''' Start creates the TdsServer, runs each script through Execute under the shared Lock, and
    ''' then starts an accept thread that gives every client its own TdsSession thread. A session
    ''' reads whole TDS messages and dispatches them by type, running SQL through Engine under the
    ''' same Lock. Replies are built in a TdsWriter, and the session receives result sets and DONE
    ''' counts as the engine's IOutput. Stop closes the listener and every tracked client, then
    ''' waits up to two seconds for each session thread.
    ''' </summary>
    Public Class TdsServer
        Private listener As TcpListener
        Private ReadOnly clients As New List(Of TcpClient)
        Private ReadOnly threads As New List(Of Thread)
        Private running As Boolean
        Friend ReadOnly Lock As New Object
        Friend ReadOnly Cat As New CatalogData

        Public ReadOnly Property Port As Integer
        Public ReadOnly Property DatabaseFile As String

        ''' <summary>Where each request's SQL is written, when set (for looking into what a program sends).</summary>
        Public Property Log As TextWriter

        Private Sub New(port As Integer, databaseFile As String)
            Me.Port = port
            Me.DatabaseFile = Path.GetFullPath(databaseFile)
            Cat.DatabaseName = Path.GetFileNameWithoutExtension(databaseFile)
        End Sub

        ''' <summary>Starts the stand-in on 127.0.0.1:port over the SQLite file (made if missing), after running
        ''' each script (T-SQL, split into batches on GO lines). Throws if a script fails.</summary>
        Public Shared Function Start(port As Integer, databaseFile As String, ParamArray scripts As String()) As TdsServer
            Dim s As New TdsServer(port, databaseFile)
            Dim dir = Path.GetDirectoryName(s.DatabaseFile)
            If dir <> "" Then Directory.CreateDirectory(dir)
            For Each sc In If(scripts, New String() {})
                s.RunScript(sc)
            Next
            s.Listen()
            Return s
        End Function

        ''' <summary>Runs a T-SQL script file on the database (batches split on GO lines).</summary>
        Public Sub RunScript(scriptPath As String)
            Dim text = File.ReadAllText(scriptPath)
            Dim n = 0
            For Each batch In Lexer.SplitBatches(text)
                n += 1
                Try
                    Execute(batch)
                Catch ex As TSqlException
                    Throw New InvalidOperationException(scriptPath & ", batch " & n & ": " & ex.Message & vbLf & batch, ex)
                End Try
            Next
        End Sub

        ''' <summary>Runs one T-SQL batch on the database, outside any client session.</summary>
        Public Sub Execute(sql As String)
            SyncLock Lock
                Dim e As New Engine(DatabaseFile, Cat)
                Try
                    e.Out = New CaptureOutput
                    e.RunBatch(sql, New Frame)
                Finally
                    e.Close()
                    Engine.Current = Nothing
                End Try
            End SyncLock
        End Sub

        Private Sub Listen()
            listener = New TcpListener(IPAddress.Loopback, Port)
            listener.Start()
            running = True
            Dim t As New Thread(AddressOf AcceptLoop) With {.IsBackground = True, .Name = "TDS accept " & Port}
            t.Start()
        End Sub

        Private Sub AcceptLoop()
            While running
                Try
                    Dim c = listener.AcceptTcpClient()
                    c.NoDelay = True
                    Dim t As New Thread(Sub() Call New TdsSession(Me, c).Run()) With {.IsBackground = True, .Name = "TDS session"}
                    SyncLock clients
                        clients.Add(c)
                        threads.RemoveAll(Function(x) Not x.IsAlive)
                        threads.Add(t)
                    End SyncLock
                    t.Start()
                Catch ex As Exception
                    If Not running Then Return
                End Try
            End While
        End Sub

        Friend Sub Forget(c As TcpClient)
            SyncLock clients
                clients.Remove(c)
            End SyncLock
        End Sub

        ''' <summary>Stops listening, closes every client connection and waits (a little) for their sessions to end.</summary>
        Public Sub [Stop]()
            running = False
            Try
                listener?.Stop()
            Catch
            End Try
            Dim waitFor As List(Of Thread)
            SyncLock clients
                For Each c In clients
                    Try
                        c.Close()
                    Catch
                    End Try
                Next
                clients.Clear()
                waitFor = New List(Of Thread)(threads)
            End SyncLock
            For Each t In waitFor
                t.Join(2000)
            Next
        End Sub
    End Class

    ''' <summary>One client connection: reads request messages, answers them (MS-TDS 2.2.1, 2.2.6, 2.2.7).</summary>
    Friend Class TdsSession
        Implements IOutput

        Private ReadOnly server As TdsServer
        Private ReadOnly client As TcpClient
        Private stream As Stream
        Private packetSize As Integer = 4096
        Private engine As Engine
        Private ReadOnly w As New TdsWriter
        Private txId As Long

        Public Sub New(server As TdsServer, client As TcpClient)
            Me.server = server : Me.client = client
        End Sub

        Public Sub Run()
            Try
                stream = client.GetStream()
                Do
                    Dim type As Integer, status As Integer
                    Dim msg = ReadMessage(type, status)
                    If msg Is Nothing Then Exit Do
                    If (status And &H18) <> 0 AndAlso engine IsNot Nothing Then engine.Reset()   ' RESETCONNECTION
                    Select Case type
                        Case &H12 : PreLogin()
                        Case &H10 : Login(msg)
                        Case &H1 : Batch(msg)
                        Case &H3 : Rpc(msg)
                        Case &H6
                            w.Done(&HFD, &H20, 0, 0)   ' attention acknowledged
                            w.Send(stream, packetSize)
                        Case &HE : TransactionManager(msg)
                        Case Else
                            w.Error(50000, 20, "The stand-in does not handle TDS messages of type " & type & ".")
                            w.Done(&HFD, &H2, 0, 0)
                            w.Send(stream, packetSize)
                    End Select
                Loop
            Catch ex As IOException
            Catch ex As SocketException
            Catch ex As ObjectDisposedException
            Finally
                If engine IsNot Nothing Then
                    SyncLock server.Lock
                        engine.Close()
                    End SyncLock
                End If
                Try
                    client.Close()
                Catch
                End Try
                server.Forget(client)
            End Try
        End Sub

        Private Function ReadExact(buf As Byte(), n As Integer) As Boolean
            Dim off = 0
            While off < n
                Dim k = stream.Read(buf, off, n - off)
                If k <= 0 Then Return False
                off += k
            End While
            Return True
        End Function

        ''' <summary>Reads the packets of one message; Nothing when the client has gone.</summary>
        Private Function ReadMessage(ByRef type As Integer, ByRef status As Integer) As Byte()
            Dim ms As New MemoryStream
            Dim hdr(7) As Byte
            Dim first = True
            Do
                If Not ReadExact(hdr, 8) Then Return Nothing
                Dim len = (CInt(hdr(2)) << 8) Or hdr(3)
                If first Then type = hdr(0) : status = hdr(1) : first = False
                Dim body(len - 9) As Byte
                If len > 8 AndAlso Not ReadExact(body, len - 8) Then Return Nothing
                ms.Write(body, 0, len - 8)
                If (hdr(1) And 1) <> 0 Then Exit Do
            Loop
            Return ms.ToArray()
        End Function

        ' ------------------------------------------------------------------ PRELOGIN, LOGIN7
        Private Sub PreLogin()
            ' options: VERSION, ENCRYPTION (2 = not supported), INSTOPT, MARS; then the terminator
            Dim data As Byte() = {13, 0, &H10, 0, 0, 0, 2, 0, 0}
            Dim opts = {({0, 0, 6}), ({1, 6, 1}), ({2, 7, 1}), ({4, 8, 1})}
            Dim headerLen = opts.Length * 5 + 1
            For Each o In opts
                w.Byte(o(0)) : w.Byte((headerLen + o(1)) >> 8) : w.Byte((headerLen + o(1)) And &HFF) : w.Byte(0) : w.Byte(o(2))
            Next
            w.Byte(&HFF)
            w.Bytes(data)
            w.Send(stream, packetSize)
        End Sub

        ''' <summary>
        ''' Unlike SQL Server, no user name or password is read or checked here, so any login
        ''' succeeds. The requested database is echoed back in the ENVCHANGE without checking that
        ''' it exists, and every session works on the one SQLite file whatever database it names.
        ''' </summary>
        Private Sub Login(msg As Byte())
            Dim version = BitConverter.ToUInt32(msg, 4)
            Dim requested = BitConverter.ToInt32(msg, 8)
            Dim dbOff = BitConverter.ToUInt16(msg, 68), dbLen = BitConverter.ToUInt16(msg, 70)
            Dim db = If(dbLen > 0, Encoding.Unicode.GetString(msg, dbOff, dbLen * 2), "master")
            If version < &H72000000UI Then version = &H72090002UI
            If version > &H74000004UI Then version = &H74000004UI
            Try
                SyncLock server.Lock
                    engine = New Engine(server.DatabaseFile, server.Cat)
                    engine.Cancelled = Function() client.Client.Poll(0, SelectMode.SelectRead)
                    Engine.Current = Nothing
                End SyncLock
            Catch ex As Exception
                w.Error(4060, 16, "Cannot open the stand-in's database: " & ex.Message)
                w.Done(&HFD, &H2, 0, 0)
                w.Send(stream, packetSize)
                Return
            End Try
            Dim newSize = If(requested <= 0, 4096, Math.Max(512, Math.Min(32767, requested)))
            w.EnvChange(1, db, "master")
            w.EnvChangeBytes(7, TdsWriter.Collation, New Byte() {})
            w.EnvChange(4, newSize.ToString(), packetSize.ToString())
            w.LoginAck(version)
            w.Done(&HFD, 0, 0, 0)
            w.Send(stream, packetSize)
            packetSize = newSize
        End Sub

        ' ------------------------------------------------------------------ requests
        Private Sub Batch(msg As Byte())
            Dim r As New TdsReader(msg)
            r.SkipAllHeaders()
            Dim sql = Encoding.Unicode.GetString(msg, r.Pos, msg.Length - r.Pos)
            server.Log?.WriteLine("[batch] " & sql)
            Try
                Run(Sub() engine.RunBatch(sql, New Frame))
                w.Done(&HFD, 0, 0, 0)
            Catch ex As Exception
                SendError(ex, &HFD)
            End Try
            w.Send(stream, packetSize)
        End Sub

        Private Sub Run(action As Action)
            If engine Is Nothing Then Throw New TSqlException("Login first.", 18456)
            SyncLock server.Lock
                Engine.Current = engine
                engine.Out = Me
                engine.Log = server.Log
                Try
                    action()
                Finally
                    Engine.Current = Nothing
                End Try
            End SyncLock
        End Sub

        Private Sub SendError(ex As Exception, doneToken As Integer)
            Dim t = TryCast(ex, TSqlException)
            If t Is Nothing Then t = New TSqlException(ex.Message, 50000)
            server.Log?.WriteLine("[error] " & t.Message)
            w.Error(t.Number, t.Severity, t.Message)
            w.Done(doneToken, &H2, 0, 0)
        End Sub

        ''' <summary>
        ''' SQL Server gives ids 1 to 9 and 14 to its cursor procedures and sp_prepexecrpc. Here
        ''' those ids get an sp_proc name made from the number instead of the name SQL Server would
        ''' use.
        ''' </summary>
        Private Shared Function ProcName(id As Integer) As String
            Select Case id
                Case 10 : Return "sp_executesql"
                Case 11 : Return "sp_prepare"
                Case 12 : Return "sp_execute"
                Case 13 : Return "sp_prepexec"
                Case 15 : Return "sp_unprepare"
                Case Else : Return "sp_proc" & id
            End Select
        End Function

        Private Sub Rpc(msg As Byte())
            Dim r As New TdsReader(msg)
            r.SkipAllHeaders()
            Try
                While Not r.AtEnd
                    Dim nameLen = r.U16()
                    Dim name = If(nameLen = &HFFFF, ProcName(r.U16()), r.UcsChars(nameLen))
                    r.U16()   ' option flags
                    Dim args As New List(Of ProcArg), types As New List(Of String), names As New List(Of String)
                    While Not r.AtEnd AndAlso r.Data(r.Pos) <> &HFF AndAlso r.Data(r.Pos) <> &HFE AndAlso r.Data(r.Pos) <> &H80
                        Dim pn = r.UcsChars(r.U8())
                        Dim status = r.U8()
                        Dim typeName As String = ""
                        Dim v = r.TypedValue(typeName)
                        args.Add(New ProcArg With {.Name = If(pn = "", Nothing, pn.ToLowerInvariant()), .Value = TypeMap.ToSqlite(v), .IsOutput = (status And 1) <> 0})
                        types.Add(typeName) : names.Add(pn)
                    End While
                    If Not r.AtEnd Then r.U8()
                    server.Log?.WriteLine("[rpc] " & name & " " & String.Join(", ", args.Select(Function(a) a.Name & "=" & Fn.ToText(a.Value))))
                    Try
                        Dim rv = 0
                        Run(Sub() rv = engine.CallProc(Catalog.BareName(name), args, New Frame))
                        w.Byte(&H79) : w.Int(rv)
                        For k = 0 To args.Count - 1
                            If Not args(k).IsOutput Then Continue For
                            Dim c = If(TypeMap.FromTypeName(types(k)), New ColumnInfo With {.Type = ColType.NVarChar})
                            If c.Type = ColType.NVarChar AndAlso TypeOf args(k).Value Is String AndAlso CStr(args(k).Value).Length > 4000 Then c.IsMax = True
                            w.Byte(&HAC) : w.U16(k) : w.BVarChar(names(k)) : w.Byte(1) : w.Int(0) : w.U16(0)
                            w.TypeInfo(c) : w.Value(c, args(k).Value)
                        Next
                        w.Done(&HFE, If(r.AtEnd, 0, 1), 0, 0)
                    Catch ex As Exception
                        SendError(ex, &HFE)
                    End Try
                End While
            Catch ex As Exception
                SendError(ex, &HFE)
            End Try
            w.Send(stream, packetSize)
        End Sub

        Private Sub TransactionManager(msg As Byte())
            Dim r As New TdsReader(msg)
            r.SkipAllHeaders()
            Dim kind = r.U16()
            Try
                Dim descriptor = Function() BitConverter.GetBytes(txId)
                Select Case kind
                    ' SQL Server applies the isolation level sent with a begin-transaction
                    ' request; here that byte is never read, and the transaction is begun with a
                    ' plain BEGIN.
                    Case 5
                        Run(Sub() engine.RunRaw("BEGIN"))
                        engine.TranCount = 1
                        txId += 1
                        w.EnvChangeBytes(8, descriptor(), New Byte() {})
                    Case 7, 8
                        Dim old = descriptor()
                        Run(Sub()
                                If engine.TranCount > 0 Then engine.RunRaw(If(kind = 7, "COMMIT", "ROLLBACK"))
                            End Sub)
                        engine.TranCount = 0
                        w.EnvChangeBytes(If(kind = 7, 9, 10), New Byte() {}, old)
                        r.UcsChars(r.U8())
                        If Not r.AtEnd AndAlso r.U8() = 1 Then
                            Run(Sub() engine.RunRaw("BEGIN"))
                            engine.TranCount = 1
                            txId += 1
                            w.EnvChangeBytes(8, descriptor(), New Byte() {})
                        End If
                    ' SQL Server also accepts save-transaction requests (type 9); here every kind
                    ' but begin, commit and rollback gets the distributed-transaction error, save
                    ' points included.
                    Case Else
                        Throw New TSqlException("The stand-in does not support distributed transactions.", 50000)
                End Select
                w.Done(&HFD, 0, 0, 0)
            Catch ex As Exception
                SendError(ex, &HFD)
            End Try
            w.Send(stream, packetSize)
        End Sub

        ' ------------------------------------------------------------------ IOutput
        Public Sub Result(rs As ResultSet) Implements IOutput.Result
            ' written aside first, so that a value that fails to convert leaves no half-written result
            Dim t As New TdsWriter
            t.ColMetadata(rs.Columns)
            If rs.BaseTable IsNot Nothing Then t.BaseInfo(rs.BaseTable, rs.BaseCols, rs.KeyCols, rs.Columns)
            For Each row In rs.Rows
                t.Row(rs.Columns, row)
            Next
            w.Append(t)
        End Sub

        Public Sub Done(count As Long, curCmd As Integer, hasCount As Boolean, inProc As Boolean) Implements IOutput.Done
            w.Done(If(inProc, &HFF, &HFD), 1 Or If(hasCount, &H10, 0), curCmd, count)
        End Sub
    End Class

    Public Module Program
        ''' <summary>mono SqlServerStandIn.exe PORT DATABASE_FILE [SCHEMA_SCRIPT ...]; the scripts run only when
        ''' the database file is new, so the same command can start the stand-in again on its data.</summary>
        Public Function Main(args As String()) As Integer
            If args.Length < 2 Then
                Console.Error.WriteLine("usage: mono SqlServerStandIn.exe PORT DATABASE_FILE [SCHEMA_SCRIPT ...]")
                Return 2
            End If
            Dim port = Integer.Parse(args(0))
            Dim isNew = Not File.Exists(args(1)) OrElse New FileInfo(args(1)).Length = 0
            Dim scripts = If(isNew, args.Skip(2).ToArray(), New String() {})
            If Not isNew AndAlso args.Length > 2 Then Console.WriteLine("Database file exists; the schema scripts are not run again.")
            Dim s As TdsServer
            Try
                s = TdsServer.Start(port, args(1), scripts)
            Catch ex As Exception
                Console.Error.WriteLine(ex.Message)
                Return 1
            End Try
            If Environment.GetEnvironmentVariable("STANDIN_LOG") = "1" Then s.Log = Console.Out
            Console.WriteLine("SQL Server stand-in listening on 127.0.0.1," & port & " (database " & s.DatabaseFile & "). Ctrl+C stops it.")
            Thread.Sleep(Timeout.Infinite)
            Return 0
        End Function
    End Module
End Namespace
