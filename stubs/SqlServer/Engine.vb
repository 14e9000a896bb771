' Stands in for Microsoft SQL Server, which can't be had here: carries out T-SQL batches and stored
' procedures on one SQLite connection per client session. Control flow (IF/ELSE, WHILE, BEGIN/END,
' TRY/CATCH, RETURN), variables (DECLARE/SET/SELECT @v =), EXEC and the DDL forms are done here;
' each data statement is rewritten by Rewriter and really executed by SQLite.
Imports Mono.Data.Sqlite

Namespace SqlServerStandIn

    Friend Class ResultSet
        Public Columns As New List(Of ColumnInfo)
        Public Rows As New List(Of Object())
        Public Decl As New List(Of String)     ' SQLite declared types of the source columns
        Public BaseTable As String             ' browse mode only: the table, its columns and key
        Public BaseCols As String(), KeyCols As Boolean()
    End Class

    ''' <summary>Where results go: the TDS session (or a capture for INSERT ... EXEC).</summary>
    Friend Interface IOutput
        Sub Result(rs As ResultSet)
        Sub Done(count As Long, curCmd As Integer, hasCount As Boolean, inProc As Boolean)
    End Interface

    Friend Class CaptureOutput
        Implements IOutput
        Public ReadOnly Sets As New List(Of ResultSet)
        Public Sub Result(rs As ResultSet) Implements IOutput.Result
            Sets.Add(rs)
        End Sub
        Public Sub Done(count As Long, curCmd As Integer, hasCount As Boolean, inProc As Boolean) Implements IOutput.Done
        End Sub
    End Class

    ''' <summary>A variable scope: a batch, a procedure call or a dynamic SQL string.</summary>
    Friend Class Frame
        Public ReadOnly Vars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public ReadOnly Types As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Public Flow As Integer            ' 0 none, 1 BREAK, 2 CONTINUE, 3 RETURN
        Public ReturnValue As Integer
        Public Depth As Integer           ' 0: a client batch; more: inside a procedure or RPC

        Public Sub SetVar(name As String, typeName As String, value As Object)
            Types(name) = typeName
            Vars(name) = TypeMap.ForType(value, typeName)
        End Sub
    End Class

    Friend Class ProcArg
        Public Name As String             ' @name, or Nothing when positional
        Public Value As Object
        Public IsOutput As Boolean
        Public OuterVar As String         ' the caller's variable to copy an OUTPUT value back to
        Public IsDefault As Boolean
    End Class

    Friend Class ProcParam
        Public Name As String, TypeName As String, DefaultToks As List(Of Tok), IsOutput As Boolean
    End Class

    Friend Class Engine
        <ThreadStatic> Public Shared Current As Engine

        Public Const CmdSelect As Integer = &HC1, CmdInsert As Integer = &HC3, CmdDelete As Integer = &HC4, CmdUpdate As Integer = &HC5

        Public ReadOnly Cn As SqliteConnection
        Public ReadOnly Cat As CatalogData
        Public Out As IOutput
        Public NoCount As Boolean, FmtOnly As Boolean, BrowseMode As Boolean
        Public Identity As Object = DBNull.Value
        Public RowCount As Long
        Public TranCount As Integer
        Public LastError As TSqlException
        Public Log As IO.TextWriter             ' when set, each SQLite statement is written here
        Public Cancelled As Func(Of Boolean)   ' true once the client has sent something (ATTENTION) or gone

        Public Sub New(databaseFile As String, catalogData As CatalogData)
            FunctionRegistry.RegisterAll()
            Cat = catalogData
            Current = Me
            Cn = New SqliteConnection("Data Source=" & databaseFile & ";Version=3;")
            Cn.Open()
            Raw("PRAGMA busy_timeout = 10000")
            Raw("CREATE TABLE IF NOT EXISTS __procs (name TEXT PRIMARY KEY COLLATE NOCASE, params TEXT, body TEXT)")
            For Each v In Catalog.ViewsSql
                Raw(v)
            Next
            Cat.Refresh(Cn)
        End Sub

        Public Sub Close()
            Try
                Cn.Close()
            Catch
            End Try
        End Sub

        Public Sub Reset()
            NoCount = False : FmtOnly = False : BrowseMode = False
            If TranCount > 0 Then
                Try : Raw("ROLLBACK") : Catch : End Try
                TranCount = 0
            End If
        End Sub

        Private Sub Raw(sql As String)
            Using c As New SqliteCommand(sql, Cn)
                c.ExecuteNonQuery()
            End Using
        End Sub

        ' =================================================================== entry points
        Public Sub RunBatch(sql As String, f As Frame)
            For Each part In Lexer.SplitBatches(sql)
                ExecList(Parser.ParseBatch(part), f)
                f.Flow = 0
            Next
        End Sub

        ''' <summary>sp_executesql: the statement, its parameter declarations, and the values.</summary>
        Public Sub ExecuteSql(stmt As String, decl As String, args As List(Of ProcArg), f As Frame)
            Dim inner As New Frame With {.Depth = f.Depth + 1}
            Dim ps = ParseParams(If(decl, ""))
            For Each p In ps
                Dim a = args.FirstOrDefault(Function(x) x.Name IsNot Nothing AndAlso x.Name.Equals(p.Name, StringComparison.OrdinalIgnoreCase))
                If a Is Nothing Then
                    Dim k = ps.IndexOf(p)
                    Dim positional = args.Where(Function(x) x.Name Is Nothing).ToList()
                    If k < positional.Count Then a = positional(k)
                End If
                inner.SetVar(p.Name, p.TypeName, If(a Is Nothing, DBNull.Value, a.Value))
            Next
            Dim savedNoCount = NoCount
            Try
                RunBatch(If(stmt, ""), inner)
            Finally
                NoCount = savedNoCount
            End Try
            For Each a In args.Where(Function(x) x.IsOutput AndAlso x.Name IsNot Nothing)
                If inner.Vars.ContainsKey(a.Name) Then a.Value = inner.Vars(a.Name)
            Next
        End Sub

        ' =================================================================== statements
        Private Sub ExecList(list As List(Of Stmt), f As Frame)
            For Each s In list
                Exec(s, f)
                If f.Flow <> 0 Then Return
            Next
        End Sub

        Private Sub Exec(s As Stmt, f As Frame)
            Select Case s.Kind
                Case StmtKind.Block
                    ExecList(s.Body, f)
                Case StmtKind.IfElse
                    If EvalBool(s.Toks, f) Then
                        Exec(s.ThenS, f)
                    ElseIf s.ElseS IsNot Nothing Then
                        Exec(s.ElseS, f)
                    End If
                Case StmtKind.WhileLoop
                    Dim rounds = 0
                    While EvalBool(s.Toks, f)
                        rounds += 1
                        ' A WHILE loop is stopped with error 50000 after a million rounds here;
                        ' SQL Server sets no such limit.
                        If rounds > 1000000 Then Throw New TSqlException("The stand-in stopped a WHILE loop after a million rounds.", 50000)
                        If Cancelled IsNot Nothing AndAlso Cancelled() Then Throw New TSqlException("Cancelled by the client.", 3621)
                        ExecList(s.Body, f)
                        If f.Flow = 1 Then f.Flow = 0 : Exit While
                        If f.Flow = 2 Then f.Flow = 0
                        If f.Flow = 3 Then Exit While
                    End While
                Case StmtKind.TryCatch
                    Try
                        ExecList(s.Body, f)
                    Catch ex As TSqlException
                        LastError = ex
                        ExecList(s.Other, f)
                    End Try
                Case Else
                    ExecSimple(s.Toks, f)
            End Select
        End Sub

        Private Sub ExecSimple(ts As List(Of Tok), f As Frame)
            If ts.Count = 0 Then Return
            Dim k = ts(0)
            If k.Kind <> TokKind.Ident OrElse k.Quoted Then
                If k.IsName Then ExecProcCall(ts, 0, f) : Return
                Throw New TSqlException("Incorrect syntax near '" & k.Text & "'.", 102)
            End If
            Select Case k.Text.ToUpperInvariant()
                Case "SELECT" : ExecSelect(ts, f)
                Case "INSERT" : ExecInsert(ts, f)
                Case "UPDATE" : ExecUpdate(ts, f)
                Case "DELETE" : ExecDelete(ts, f)
                Case "WITH", "VALUES"
                    Dim n As Long
                    Dim rs = Query(Rewriter.Rewrite(ts), f, n)
                    If rs IsNot Nothing Then SendResult(rs, ts, f) Else DoneDml(n, CmdUpdate, f)
                Case "SET" : ExecSet(ts, f)
                Case "DECLARE" : ExecDeclare(ts, f)
                Case "EXEC", "EXECUTE" : ExecProcCall(ts, 1, f)
                Case "CREATE", "ALTER", "DROP", "TRUNCATE"
                    Ddl.Run(Me, ts, f)
                    Catalog.Refresh(Cn)
                Case "BEGIN"
                    If TranCount = 0 Then Raw("BEGIN")
                    TranCount += 1
                Case "COMMIT"
                    If TranCount = 1 Then Raw("COMMIT")
                    ' COMMIT with no open transaction passes silently here, whereas SQL Server
                    ' raises error 3902.
                    TranCount = Math.Max(0, TranCount - 1)
                Case "ROLLBACK"
                    If TranCount > 0 Then
                        ' ROLLBACK always undoes the whole transaction and sets the count to zero,
                        ' even when it names a savepoint, and SAVE is ignored; SQL Server rolls
                        ' back only to the savepoint and keeps the count.
                        Try : Raw("ROLLBACK") : Catch : End Try
                    End If
                    TranCount = 0
                Case "RETURN"
                    ' The value goes through Double and CInt, which rounds: RETURN 3.7 gives 4
                    ' here, while SQL Server's conversion to int truncates it to 3.
                    If ts.Count > 1 Then f.ReturnValue = CInt(Convert.ToDouble(EvalScalar(ts.GetRange(1, ts.Count - 1), f)))
                    f.Flow = 3
                Case "BREAK" : f.Flow = 1
                Case "CONTINUE" : f.Flow = 2
                Case "RAISERROR" : ExecRaiserror(ts, f)
                Case "THROW"
                    ' A bare THROW re-raises the last error caught by any earlier CATCH on this
                    ' engine, even outside a CATCH block, where SQL Server refuses it.
                    If ts.Count = 1 AndAlso LastError IsNot Nothing Then Throw LastError
                    Dim parts = Lexer.SplitCommas(ts, 1, ts.Count)
                    ' Any error number is accepted here, while SQL Server requires THROW's number
                    ' to be 50000 or more.
                    Throw New TSqlException(Fn.ToText(EvalScalar(parts(1), f)), CInt(Convert.ToDouble(EvalScalar(parts(0), f))))
                ' PRINT sends no message to the client here, and USE does not switch databases,
                ' unlike SQL Server.
                Case "PRINT", "USE", "GRANT", "DENY", "REVOKE", "CHECKPOINT", "DBCC", "SAVE"
                    ' nothing to do here
                Case Else
                    ExecProcCall(ts, 0, f)
            End Select
        End Sub

        ' =================================================================== SQLite access
        Private Function VarValue(name As String, f As Frame) As Object
            Select Case name
                Case "@__identity" : Return Identity
                Case "@__rowcount" : Return RowCount
                Case "@__trancount" : Return CLng(TranCount)
                ' @@ERROR is always 0 here, even inside a CATCH block after a failure, while SQL
                ' Server gives the failed statement's error number.
                Case "@__error" : Return 0L
            End Select
            Dim v As Object = Nothing
            If f.Vars.TryGetValue(name, v) Then Return v
            Throw New TSqlException("Must declare the scalar variable """ & name & """.", 137)
        End Function

        Private Shared Function MapError(ex As SqliteException) As TSqlException
            Dim m = ex.Message.Replace("SQLite error", "").Replace(vbCr, " ").Replace(vbLf, " ").Trim()
            Dim x = Text.RegularExpressions.Regex.Match(m, "no such table: (?:main\.)?(\S+)")
            If x.Success Then Return New TSqlException("Invalid object name '" & x.Groups(1).Value & "'.", 208)
            x = Text.RegularExpressions.Regex.Match(m, "no such column: (\S+)")
            If x.Success Then Return New TSqlException("Invalid column name '" & x.Groups(1).Value & "'.", 207)
            x = Text.RegularExpressions.Regex.Match(m, "table (\S+) already exists")
            If x.Success Then Return New TSqlException("There is already an object named '" & x.Groups(1).Value.Trim(""""c) & "' in the database.", 2714)
            ' Every UNIQUE failure is worded as a PRIMARY KEY violation with number 2627, while
            ' SQL Server names UNIQUE constraints as such and uses 2601 for unique indexes.
            If m.Contains("UNIQUE constraint failed") Then Return New TSqlException("Violation of PRIMARY KEY constraint. Cannot insert duplicate key (" & m & ").", 2627)
            x = Text.RegularExpressions.Regex.Match(m, "NOT NULL constraint failed: (\w+)\.(\w+)")
            If x.Success Then Return New TSqlException("Cannot insert the value NULL into column '" & x.Groups(2).Value & "', table '" & x.Groups(1).Value & "'; column does not allow nulls.", 515)
            If m.Contains("syntax error") Then Return New TSqlException("Incorrect syntax (" & m & ").", 102)
            Return New TSqlException(m, 50000)
        End Function

        ''' <summary>Runs SQLite text; returns its rows, or Nothing (and the count of changed rows) when it has none.</summary>
        Friend Function Query(ts As List(Of Tok), f As Frame, ByRef affected As Long) As ResultSet
            Dim sql = Lexer.Render(ts)
            Log?.WriteLine("  [sqlite] " & sql)
            Try
                Using c As New SqliteCommand(sql, Cn)
                    For Each name In ts.Where(Function(t) t.Kind = TokKind.Var).Select(Function(t) t.Text).Distinct()
                        c.Parameters.Add(New SqliteParameter(name, VarValue(name, f)))
                    Next
                    Using r = c.ExecuteReader()
                        If r.FieldCount = 0 Then
                            affected = Math.Max(0, r.RecordsAffected)
                            Return Nothing
                        End If
                        Dim rs As New ResultSet
                        For i = 0 To r.FieldCount - 1
                            rs.Columns.Add(New ColumnInfo With {.Name = r.GetName(i)})
                            rs.Decl.Add(If(r.GetDataTypeName(i), ""))
                        Next
                        While r.Read()
                            Dim row(r.FieldCount - 1) As Object
                            For i = 0 To r.FieldCount - 1
                                Try
                                    row(i) = r.GetValue(i)
                                Catch ex As Exception
                                    Try
                                        row(i) = r.GetString(i)
                                    Catch
                                        row(i) = DBNull.Value
                                    End Try
                                End Try
                            Next
                            rs.Rows.Add(row)
                        End While
                        affected = rs.Rows.Count
                        Return rs
                    End Using
                End Using
            Catch ex As SqliteException
                Throw MapError(ex)
            End Try
        End Function

        ''' <summary>The first value of the first row of SELECT expr.</summary>
        Friend Function EvalScalar(expr As List(Of Tok), f As Frame) As Object
            If expr.Count = 1 AndAlso expr(0).Kind = TokKind.Var AndAlso Not expr(0).Text.StartsWith("@@") Then Return VarValue(expr(0).Text, f)
            If expr.Count = 1 AndAlso expr(0).Kind = TokKind.Str Then Return expr(0).Text
            Dim ts As New List(Of Tok) From {Tok.Word("SELECT")}
            ts.AddRange(expr)
            Dim n As Long
            Dim rs = Query(Rewriter.Rewrite(ts), f, n)
            If rs Is Nothing OrElse rs.Rows.Count = 0 Then Return DBNull.Value
            Return rs.Rows(0)(0)
        End Function

        Private Function EvalBool(cond As List(Of Tok), f As Frame) As Boolean
            Dim ts = Lexer.Tokenize("CASE WHEN ( ) THEN 1 ELSE 0 END")
            ts.InsertRange(3, cond)
            Dim v = EvalScalar(ts, f)
            Return Not Fn.IsNull(v) AndAlso Convert.ToInt64(v) = 1
        End Function

        Friend Sub DoneDml(n As Long, curCmd As Integer, f As Frame)
            RowCount = n
            If curCmd = CmdInsert AndAlso n > 0 Then
                Using c As New SqliteCommand("SELECT last_insert_rowid()", Cn)
                    ' This runs after any INSERT that added rows, so inserting into a table
                    ' without IDENTITY sets Identity to SQLite's rowid here, whereas SQL Server's
                    ' @@IDENTITY becomes NULL then.
                    Identity = c.ExecuteScalar()
                End Using
            End If
            Out.Done(n, curCmd, Not NoCount, f.Depth > 0)
        End Sub

        ' =================================================================== SELECT
        ''' <summary>For each select-list item of the statement's SELECT: a type from a CAST/CONVERT or a
        ''' known function, and whether it has a name (SQL Server leaves expression columns unnamed).</summary>
        Private Function ItemInfo(ts As List(Of Tok), f As Frame) As List(Of Tuple(Of String, Boolean))
            Dim list As New List(Of Tuple(Of String, Boolean))
            For Each it In Rewriter.SelectItems(ts, 0)
                Dim a = it(0), b = it(1)
                If ts(b - 1).IsOp("*") Then Return Nothing
                Dim e = b    ' end of the expression, before any alias
                Dim named = False
                If b - a >= 3 AndAlso ts(b - 2).Kw("AS") Then
                    e = b - 2 : named = True
                ElseIf b - a >= 3 AndAlso ts(a + 1).IsOp("=") AndAlso (ts(a).IsName OrElse ts(a).Kind = TokKind.Str) Then
                    a += 2 : named = True
                ElseIf b - a >= 2 AndAlso (ts(b - 1).IsName OrElse ts(b - 1).Kind = TokKind.Str) AndAlso Not ts(b - 2).IsOp(".") AndAlso
                       Not (ts(b - 1).IsName AndAlso Not ts(b - 1).Quoted AndAlso Parser.StartWords.Contains(ts(b - 1).Text)) AndAlso
                       (ts(b - 2).IsOp(")") OrElse ts(b - 2).IsName OrElse ts(b - 2).Kind <> TokKind.Op) AndAlso Not ts(b - 1).Kw("END") Then
                    e = b - 1 : named = True
                End If
                If e - a = 1 AndAlso ts(a).IsName Then named = True
                If e - a = 3 AndAlso ts(a).IsName AndAlso ts(a + 1).IsOp(".") AndAlso ts(a + 2).IsName Then named = True
                Dim hint As String = Nothing
                Dim t0 = ts(a)
                Dim wholeCall = e - a >= 3 AndAlso ts(a + 1).IsOp("(") AndAlso Lexer.MatchParen(ts, a + 1) = e - 1
                If wholeCall AndAlso t0.KwAny("CAST", "TRY_CAST") Then
                    Dim depth = 0
                    For k = a + 2 To e - 2
                        If ts(k).IsOp("(") Then depth += 1
                        If ts(k).IsOp(")") Then depth -= 1
                        If depth = 0 AndAlso ts(k).Kw("AS") Then hint = Lexer.Plain(ts.GetRange(k + 1, e - 2 - k))
                    Next
                ElseIf wholeCall AndAlso t0.KwAny("CONVERT", "TRY_CONVERT") Then
                    hint = Lexer.Plain(Lexer.SplitCommas(ts, a + 2, e - 1)(0))
                ElseIf wholeCall AndAlso t0.KwAny("COUNT", "LEN", "DATEDIFF", "DATEPART", "YEAR", "MONTH", "DAY", "CHARINDEX") Then
                    hint = "int"
                ElseIf wholeCall AndAlso t0.KwAny("GETDATE", "DATEADD", "SYSDATETIME", "GETUTCDATE") Then
                    hint = "datetime"
                ElseIf wholeCall AndAlso t0.Kw("NEWID") Then
                    hint = "uniqueidentifier"
                ElseIf e - a = 3 AndAlso t0.Kw("SCOPE_IDENTITY") Then
                    hint = "decimal(38,0)"
                ElseIf e - a = 1 AndAlso t0.Kind = TokKind.Var Then
                    If t0.Text = "@@identity" Then hint = "decimal(38,0)"
                    If t0.Text = "@@rowcount" Then hint = "int"
                    If f.Types.ContainsKey(t0.Text) Then hint = f.Types(t0.Text)
                End If
                list.Add(Tuple.Create(hint, named))
            Next
            Return list
        End Function

        ''' <summary>Gives each column its SQL Server type and name, then sends the rows.</summary>
        Private Sub SendResult(rs As ResultSet, tsqlToks As List(Of Tok), f As Frame)
            Dim info = If(tsqlToks IsNot Nothing AndAlso tsqlToks(0).Kw("SELECT"), ItemInfo(tsqlToks, f), Nothing)
            If info IsNot Nothing AndAlso info.Count <> rs.Columns.Count Then info = Nothing
            For i = 0 To rs.Columns.Count - 1
                Dim c = If(info IsNot Nothing AndAlso info(i).Item1 IsNot Nothing, TypeMap.FromTypeName(info(i).Item1), Nothing)
                If c Is Nothing Then c = TypeMap.FromTypeName(If(i < rs.Decl.Count, rs.Decl(i), ""))
                If c Is Nothing Then c = TypeMap.FromValues(rs.Rows, i)
                c.Name = If(info IsNot Nothing AndAlso Not info(i).Item2, "", rs.Columns(i).Name)
                If c.Type = ColType.NVarChar OrElse c.Type = ColType.VarBinary Then
                    For Each r In rs.Rows
                        Dim v = r(i)
                        If (TypeOf v Is String AndAlso CStr(v).Length > 4000) OrElse (TypeOf v Is Byte() AndAlso CType(v, Byte()).Length > 8000) Then c.IsMax = True : Exit For
                    Next
                End If
                rs.Columns(i) = c
            Next
            If BrowseMode AndAlso tsqlToks IsNot Nothing Then AddBaseInfo(rs, tsqlToks, info)
            ' Under FMTONLY the query still runs in full and only its rows are discarded, whereas
            ' SQL Server does not execute it; SELECT ... INTO also still creates its table.
            If FmtOnly Then rs.Rows.Clear()
            RowCount = rs.Rows.Count
            Out.Result(rs)
            Out.Done(rs.Rows.Count, CmdSelect, Not NoCount, f.Depth > 0)
        End Sub

        ' Browse mode (SET NO_BROWSETABLE ON, as SqlCommandBuilder asks): the base table, base
        ' columns and key of a one-table SELECT, sent as TABNAME/COLINFO.
        Private Sub AddBaseInfo(rs As ResultSet, ts As List(Of Tok), info As List(Of Tuple(Of String, Boolean)))
            Dim fromAt = FindWord(ts, 1, "FROM")
            If fromAt < 0 OrElse fromAt + 1 >= ts.Count OrElse Not ts(fromAt + 1).IsName Then Return
            If FindWord(ts, fromAt, "JOIN") > 0 OrElse (fromAt + 2 < ts.Count AndAlso ts(fromAt + 2).IsOp(",")) Then Return
            Dim table = ts(fromAt + 1).Text
            If Cat.TypeOfObject(table) <> "U" Then Return
            Dim cols = ColumnsOf(table).ToDictionary(Function(x) x.Item1, StringComparer.OrdinalIgnoreCase)
            rs.BaseTable = table
            rs.BaseCols = New String(rs.Columns.Count - 1) {}
            rs.KeyCols = New Boolean(rs.Columns.Count - 1) {}
            For i = 0 To rs.Columns.Count - 1
                Dim bc As Tuple(Of String, Boolean, Boolean) = Nothing
                If cols.TryGetValue(rs.Columns(i).Name, bc) AndAlso (info Is Nothing OrElse info(i).Item2) Then
                    rs.BaseCols(i) = bc.Item1 : rs.KeyCols(i) = bc.Item2
                    rs.Columns(i).IsIdentity = bc.Item3
                End If
            Next
        End Sub

        ''' <summary>A table's columns: name, part of the key, IDENTITY (an INTEGER key).</summary>
        Private Function ColumnsOf(table As String) As List(Of Tuple(Of String, Boolean, Boolean))
            Dim cols As New List(Of Tuple(Of String, Boolean, Boolean))
            Using c As New SqliteCommand("SELECT name, pk, type FROM pragma_table_info(@t)", Cn)
                c.Parameters.Add(New SqliteParameter("@t", table))
                Using r = c.ExecuteReader()
                    While r.Read()
                        cols.Add(Tuple.Create(r.GetString(0), r.GetInt64(1) > 0, r.GetInt64(1) > 0 AndAlso r.GetString(2).Equals("INTEGER", StringComparison.OrdinalIgnoreCase)))
                    End While
                End Using
            End Using
            Return cols
        End Function

        Private Sub ExecSelect(src As List(Of Tok), f As Frame)
            Dim ts = Rewriter.Names(src)
            Dim items = Rewriter.SelectItems(ts, 0)
            ' SELECT @a = x, @b = y FROM ...: assignments, no result set
            If items.Count > 0 AndAlso ts(items(0)(0)).Kind = TokKind.Var AndAlso ts.Count > items(0)(0) + 1 AndAlso ts(items(0)(0) + 1).IsOp("=") Then
                Dim q As New List(Of Tok) From {Tok.Word("SELECT")}
                Dim vars As New List(Of String)
                For Each it In items
                    If q.Count > 1 Then q.Add(Tok.Sym(","))
                    vars.Add(ts(it(0)).Text)
                    q.AddRange(ts.GetRange(it(0) + 2, it(1) - it(0) - 2))
                Next
                Dim lastEnd = items(items.Count - 1)(1)
                q.AddRange(ts.GetRange(lastEnd, ts.Count - lastEnd))
                Dim n As Long
                Dim rs = Query(Rewriter.Rewrite(q), f, n)
                If rs IsNot Nothing AndAlso rs.Rows.Count > 0 Then
                    Dim row = rs.Rows(rs.Rows.Count - 1)
                    For k = 0 To vars.Count - 1
                        ' The check for an undeclared variable runs only when the query returns a
                        ' row, while SQL Server raises error 137 whatever the rows.
                        If Not f.Vars.ContainsKey(vars(k)) Then Throw New TSqlException("Must declare the scalar variable """ & vars(k) & """.", 137)
                        f.Vars(vars(k)) = TypeMap.ForType(row(k), If(f.Types.ContainsKey(vars(k)), f.Types(vars(k)), ""))
                    Next
                End If
                RowCount = If(rs Is Nothing, 0, rs.Rows.Count)
                Return
            End If
            ' SELECT ... INTO newtable FROM ...
            Dim listEnd = If(items.Count > 0, items(items.Count - 1)(1), 1)
            If listEnd < ts.Count AndAlso ts(listEnd).Kw("INTO") Then
                Dim target = ts(listEnd + 1)
                ' CREATE TABLE ... AS copies no IDENTITY, key or NOT NULL, whereas SQL Server's
                ' SELECT INTO keeps a source column's IDENTITY property and nullability.
                Dim q As New List(Of Tok) From {Tok.Word("CREATE"), Tok.Word("TABLE"), target, Tok.Word("AS")}
                q.AddRange(ts.GetRange(0, listEnd))
                q.AddRange(ts.GetRange(listEnd + 2, ts.Count - listEnd - 2))
                Dim copied As Long
                Query(Rewriter.Rewrite(q), f, copied)
                Catalog.Refresh(Cn)
                Using c As New SqliteCommand("SELECT count(*) FROM " & target.Render(), Cn)
                    copied = CLng(c.ExecuteScalar())
                End Using
                DoneDml(copied, CmdInsert, f)
                Return
            End If
            Dim cnt As Long
            Dim result = Query(Rewriter.Rewrite(ts), f, cnt)
            If result Is Nothing Then
                DoneDml(cnt, CmdSelect, f)
            Else
                SendResult(result, ts, f)
            End If
        End Sub

        ' =================================================================== INSERT / UPDATE / DELETE
        Private Function FindWord(ts As List(Of Tok), from As Integer, ParamArray words As String()) As Integer
            Dim depth = 0
            For i = from To ts.Count - 1
                If ts(i).IsOp("(") Then depth += 1
                If ts(i).IsOp(")") Then depth -= 1
                If depth = 0 AndAlso ts(i).KwAny(words) Then Return i
            Next
            Return -1
        End Function

        ''' <summary>Index just past a (dotted) name starting at i.</summary>
        Private Shared Function NameEnd(ts As List(Of Tok), i As Integer) As Integer
            i += 1
            While i + 1 < ts.Count AndAlso ts(i).IsOp(".") AndAlso ts(i + 1).IsName
                i += 2
            End While
            Return i
        End Function

        Private Sub ExecInsert(src As List(Of Tok), f As Frame)
            Dim ts = Rewriter.Names(src)
            If Not ts(1).Kw("INTO") Then ts.Insert(1, Tok.Word("INTO"))
            Dim ex = FindWord(ts, 2, "EXEC", "EXECUTE")
            If ex > 0 AndAlso FindWord(ts, 2, "VALUES", "SELECT") < 0 Then
                ' INSERT INTO t (cols) EXEC proc ...: the procedure's rows go into t
                Dim cap As New CaptureOutput
                Dim saved = Out
                Out = cap
                Try
                    ExecProcCall(ts, ex + 1, f)
                Finally
                    Out = saved
                End Try
                Dim total As Long = 0
                For Each rs In cap.Sets
                    For Each row In rs.Rows
                        Dim q = ts.GetRange(0, ex)
                        q.Add(Tok.Word("VALUES")) : q.Add(Tok.Sym("("))
                        Dim inner As New Frame
                        For k = 0 To row.Length - 1
                            If k > 0 Then q.Add(Tok.Sym(","))
                            q.Add(New Tok(TokKind.Var, "@__v" & k))
                            inner.Vars("@__v" & k) = TypeMap.ToSqlite(row(k))
                        Next
                        q.Add(Tok.Sym(")"))
                        Dim n As Long
                        Query(Rewriter.Rewrite(q), inner, n)
                        total += n
                    Next
                Next
                DoneDml(total, CmdInsert, f)
                Return
            End If
            ' INSERT INTO t VALUES (...) with no column list leaves out an IDENTITY column, as SQL Server does
            Dim nameAt = NameEnd(ts, 2)
            If nameAt < ts.Count AndAlso ts(nameAt).Kw("VALUES") Then
                Dim cols = ColumnsOf(ts(nameAt - 1).Text)
                If cols.Any(Function(x) x.Item3) Then
                    Dim list As New List(Of Tok) From {Tok.Sym("(")}
                    For Each col In cols.Where(Function(x) Not x.Item3)
                        If list.Count > 1 Then list.Add(Tok.Sym(","))
                        list.Add(Tok.Word(col.Item1))
                    Next
                    list.Add(Tok.Sym(")"))
                    ts.InsertRange(nameAt, list)
                End If
            End If
            Dim cnt As Long
            If FmtOnly Then Return
            ' An explicit value for an IDENTITY column is stored here without SET IDENTITY_INSERT
            ' ON, which SQL Server requires, failing with error 544 otherwise.
            Query(Rewriter.Rewrite(ts), f, cnt)
            DoneDml(cnt, CmdInsert, f)
        End Sub

        Private Sub ExecUpdate(src As List(Of Tok), f As Frame)
            Dim ts = Rewriter.Names(src)
            Dim setAt = FindWord(ts, 1, "SET")
            If setAt < 0 Then Throw New TSqlException("Incorrect syntax near 'UPDATE'.", 102)
            Dim fromAt = FindWord(ts, setAt, "FROM")
            Dim whereAt = FindWord(ts, setAt, "WHERE")
            Dim setEnd = If(fromAt > 0, fromAt, If(whereAt > 0, whereAt, ts.Count))
            ' SET a.col = ... -> SET col = ...
            Dim assigns = Lexer.SplitCommas(ts, setAt + 1, setEnd)
            For Each a In assigns
                If a.Count > 3 AndAlso a(0).IsName AndAlso a(1).IsOp(".") AndAlso a(2).IsName Then a.RemoveRange(0, 2)
            Next
            Dim target = ts.GetRange(1, setAt - 1)
            Dim q As New List(Of Tok)
            If fromAt < 0 Then
                q.Add(Tok.Word("UPDATE")) : q.AddRange(target) : q.Add(Tok.Word("SET"))
                For k = 0 To assigns.Count - 1
                    If k > 0 Then q.Add(Tok.Sym(","))
                    q.AddRange(assigns(k))
                Next
                q.AddRange(ts.GetRange(setEnd, ts.Count - setEnd))
            Else
                ' UPDATE x SET c = e FROM t x JOIN ... WHERE w  ->
                ' UPDATE t AS __u SET c = (SELECT e FROM ... WHERE x.rowid = __u.rowid AND (w)) WHERE __u.rowid IN (SELECT x.rowid FROM ... WHERE w)
                Dim fromEnd = If(whereAt > 0, whereAt, ts.Count)
                Dim fromToks = ts.GetRange(fromAt + 1, fromEnd - fromAt - 1)
                Dim whereToks = If(whereAt > 0, ts.GetRange(whereAt + 1, ts.Count - whereAt - 1), New List(Of Tok))
                Dim targetAlias = target(target.Count - 1)
                Dim table = TableForAlias(fromToks, targetAlias)
                Dim cond As New List(Of Tok) From {targetAlias, Tok.Sym("."), Tok.Word("rowid"), Tok.Sym("="), Tok.Word("__u"), Tok.Sym("."), Tok.Word("rowid")}
                If whereToks.Count > 0 Then
                    cond.Add(Tok.Word("AND")) : cond.Add(Tok.Sym("(")) : cond.AddRange(whereToks) : cond.Add(Tok.Sym(")"))
                End If
                q.AddRange({Tok.Word("UPDATE"), table, Tok.Word("AS"), Tok.Word("__u"), Tok.Word("SET")})
                For k = 0 To assigns.Count - 1
                    Dim a = assigns(k)
                    If k > 0 Then q.Add(Tok.Sym(","))
                    q.Add(a(0)) : q.Add(Tok.Sym("=")) : q.Add(Tok.Sym("(")) : q.Add(Tok.Word("SELECT"))
                    q.AddRange(a.GetRange(2, a.Count - 2)) : q.Add(Tok.Word("FROM")) : q.AddRange(fromToks)
                    q.Add(Tok.Word("WHERE")) : q.AddRange(cond) : q.Add(Tok.Word("LIMIT")) : q.Add(New Tok(TokKind.Num, "1")) : q.Add(Tok.Sym(")"))
                Next
                q.AddRange({Tok.Word("WHERE"), Tok.Word("__u"), Tok.Sym("."), Tok.Word("rowid"), Tok.Word("IN"), Tok.Sym("("), Tok.Word("SELECT"), targetAlias, Tok.Sym("."), Tok.Word("rowid"), Tok.Word("FROM")})
                q.AddRange(fromToks)
                If whereToks.Count > 0 Then q.Add(Tok.Word("WHERE")) : q.AddRange(whereToks)
                q.Add(Tok.Sym(")"))
            End If
            If FmtOnly Then Return
            Dim cnt As Long
            Query(Rewriter.Rewrite(q), f, cnt)
            DoneDml(cnt, CmdUpdate, f)
        End Sub

        ''' <summary>The table that x names in a FROM list: "t x", "t AS x" or t itself.</summary>
        Private Shared Function TableForAlias(fromToks As List(Of Tok), x As Tok) As Tok
            For i = 1 To fromToks.Count - 1
                If fromToks(i).IsName AndAlso fromToks(i).Text.Equals(x.Text, StringComparison.OrdinalIgnoreCase) Then
                    Dim p = If(fromToks(i - 1).Kw("AS") AndAlso i >= 2, i - 2, i - 1)
                    If fromToks(p).IsName AndAlso Not Parser.StartWords.Contains(fromToks(p).Text) AndAlso
                       Not fromToks(p).KwAny("JOIN", "ON", "AND", "OR", "FROM", "WHERE") AndAlso (p = 0 OrElse Not fromToks(p - 1).IsOp(".")) Then Return fromToks(p)
                End If
            Next
            Return x
        End Function

        Private Sub ExecDelete(src As List(Of Tok), f As Frame)
            Dim ts = Rewriter.Names(src)
            If Not ts(1).Kw("FROM") Then ts.Insert(1, Tok.Word("FROM"))
            Dim e = NameEnd(ts, 2)
            Dim q As List(Of Tok) = ts
            Dim from2 = FindWord(ts, e, "FROM")
            If from2 > 0 Then
                ' DELETE x FROM t x JOIN ... WHERE w -> DELETE FROM t WHERE rowid IN (SELECT x.rowid FROM t x JOIN ... WHERE w)
                Dim targetAlias = ts(e - 1)
                Dim fromToks = ts.GetRange(from2 + 1, ts.Count - from2 - 1)
                Dim whereAt = FindWord(fromToks, 0, "WHERE")
                Dim table = TableForAlias(If(whereAt >= 0, fromToks.GetRange(0, whereAt), fromToks), targetAlias)
                q = New List(Of Tok) From {Tok.Word("DELETE"), Tok.Word("FROM"), table, Tok.Word("WHERE"), Tok.Word("rowid"), Tok.Word("IN"),
                                           Tok.Sym("("), Tok.Word("SELECT"), targetAlias, Tok.Sym("."), Tok.Word("rowid"), Tok.Word("FROM")}
                q.AddRange(fromToks) : q.Add(Tok.Sym(")"))
            End If
            If FmtOnly Then Return
            Dim cnt As Long
            Query(Rewriter.Rewrite(q), f, cnt)
            DoneDml(cnt, CmdDelete, f)
        End Sub

        ' =================================================================== variables
        Private Sub ExecDeclare(ts As List(Of Tok), f As Frame)
            For Each p In Lexer.SplitCommas(ts, 1, ts.Count)
                If p.Count < 2 OrElse p(0).Kind <> TokKind.Var Then Throw New TSqlException("Incorrect syntax near 'DECLARE'.", 102)
                Dim i = If(p(1).Kw("AS"), 2, 1)
                Dim eq = p.FindIndex(Function(t) t.IsOp("="))
                Dim typeToks = p.GetRange(i, If(eq > 0, eq, p.Count) - i)
                ' Table and cursor variables always fail here with error 50000; SQL Server
                ' supports them.
                If typeToks.Count > 0 AndAlso typeToks(0).KwAny("TABLE", "CURSOR") Then Throw New TSqlException("The stand-in does not support table or cursor variables.", 50000)
                Dim v As Object = DBNull.Value
                If eq > 0 Then v = EvalScalar(p.GetRange(eq + 1, p.Count - eq - 1), f)
                f.SetVar(p(0).Text, Lexer.Plain(typeToks), v)
            Next
        End Sub

        Private Sub ExecSet(ts As List(Of Tok), f As Frame)
            If ts.Count >= 3 AndAlso ts(1).Kind = TokKind.Var Then
                Dim name = ts(1).Text
                If Not f.Vars.ContainsKey(name) Then Throw New TSqlException("Must declare the scalar variable """ & name & """.", 137)
                Dim op = ts(2).Text
                Dim expr = ts.GetRange(3, ts.Count - 3)
                If op.Length = 2 AndAlso op.EndsWith("=") Then
                    Dim expanded As New List(Of Tok) From {ts(1), Tok.Sym(op.Substring(0, 1)), Tok.Sym("(")}
                    expanded.AddRange(expr) : expanded.Add(Tok.Sym(")"))
                    expr = expanded
                ElseIf op <> "=" Then
                    Throw New TSqlException("Incorrect syntax near '" & op & "'.", 102)
                End If
                f.Vars(name) = TypeMap.ForType(EvalScalar(expr, f), If(f.Types.ContainsKey(name), f.Types(name), ""))
                Return
            End If
            Dim opt = If(ts.Count > 1, ts(1).Text.ToUpperInvariant(), "")
            Dim onOff = ts(ts.Count - 1).Kw("ON")
            If opt = "NOCOUNT" Then NoCount = onOff
            If opt = "FMTONLY" Then FmtOnly = onOff
            ' Any other SET option, such as XACT_ABORT or IDENTITY_INSERT, is accepted and has no
            ' effect here, unlike SQL Server.
            If opt = "NO_BROWSETABLE" Then BrowseMode = onOff
        End Sub

        Private Sub ExecRaiserror(ts As List(Of Tok), f As Frame)
            Dim close = If(ts.Count > 1 AndAlso ts(1).IsOp("("), Lexer.MatchParen(ts, 1), ts.Count)
            Dim parts = Lexer.SplitCommas(ts, If(ts(1).IsOp("("), 2, 1), close)
            ' A message number given as first argument is used as the text itself, not looked up
            ' in the message catalogue as SQL Server does.
            Dim msg = Fn.ToText(EvalScalar(parts(0), f))
            Dim sev = If(parts.Count > 1, CInt(Convert.ToDouble(EvalScalar(parts(1), f))), 16)
            For k = 3 To parts.Count - 1
                Dim m = Text.RegularExpressions.Regex.Match(msg, "%[-+ 0#]*\d*[sdiuxX]")
                If Not m.Success Then Exit For
                ' Each %d, %s or similar is replaced by the plain text of the next argument; width
                ' and flags are ignored, so '%5d' with 7 gives '7' here where SQL Server pads it
                ' to five characters.
                msg = msg.Substring(0, m.Index) & Fn.ToText(EvalScalar(parts(k), f)) & msg.Substring(m.Index + m.Length)
            Next
            ' Severity 10 or less sends nothing here, where SQL Server sends an informational
            ' message; higher severities are capped at 16, the state is ignored and the error
            ' number is always 50000.
            If sev > 10 Then Throw New TSqlException(msg, 50000, Math.Min(16, sev))
        End Sub

        ' =================================================================== procedures
        ''' <summary>Parses "@a int = 1, @b varchar(10) OUTPUT" (with or without parentheses).</summary>
        Friend Shared Function ParseParams(text As String) As List(Of ProcParam)
            Dim ts = Lexer.Tokenize(text)
            If ts.Count > 0 AndAlso ts(0).IsOp("(") AndAlso Lexer.MatchParen(ts, 0) = ts.Count - 1 Then ts = ts.GetRange(1, ts.Count - 2)
            Dim list As New List(Of ProcParam)
            For Each p In Lexer.SplitCommas(ts, 0, ts.Count)
                If p.Count = 0 OrElse p(0).Kind <> TokKind.Var Then Continue For
                Dim pp As New ProcParam With {.Name = p(0).Text}
                Dim i = If(p.Count > 1 AndAlso p(1).Kw("AS"), 2, 1)
                Dim e = p.Count
                While e > i AndAlso p(e - 1).KwAny("OUTPUT", "OUT", "READONLY", "VARYING")
                    If p(e - 1).KwAny("OUTPUT", "OUT") Then pp.IsOutput = True
                    e -= 1
                End While
                Dim eq = p.FindIndex(Function(t) t.IsOp("="))
                If eq > 0 AndAlso eq < e Then
                    pp.DefaultToks = p.GetRange(eq + 1, e - eq - 1)
                    e = eq
                End If
                pp.TypeName = Lexer.Plain(p.GetRange(i, e - i))
                list.Add(pp)
            Next
            Return list
        End Function

        ''' <summary>EXEC [@r =] name args / EXEC (string) / a procedure name alone at the start of a batch.</summary>
        Private Sub ExecProcCall(src As List(Of Tok), start As Integer, f As Frame)
            Dim ts = src
            Dim i = start
            If i < ts.Count AndAlso ts(i).IsOp("(") Then
                Dim close = Lexer.MatchParen(ts, i)
                Dim sql = Fn.ToText(EvalScalar(ts.GetRange(i + 1, close - i - 1), f))
                RunBatch(sql, New Frame With {.Depth = f.Depth})
                Return
            End If
            Dim retVar As String = Nothing
            If i + 1 < ts.Count AndAlso ts(i).Kind = TokKind.Var AndAlso ts(i + 1).IsOp("=") Then retVar = ts(i).Text : i += 2
            If i >= ts.Count Then Throw New TSqlException("Incorrect syntax near 'EXEC'.", 102)
            Dim e = NameEnd(ts, i)
            Dim name = Catalog.BareName(String.Join(".", ts.GetRange(i, e - i).Where(Function(t) t.IsName).Select(Function(t) t.Text)))
            If ts(i).Kind = TokKind.Var Then name = Fn.ToText(VarValue(ts(i).Text, f))
            Dim args As New List(Of ProcArg)
            For Each p In Lexer.SplitCommas(ts, e, ts.Count)
                If p.Count = 0 Then Continue For
                Dim a As New ProcArg
                If p.Count >= 3 AndAlso p(0).Kind = TokKind.Var AndAlso p(1).IsOp("=") Then a.Name = p(0).Text : p = p.GetRange(2, p.Count - 2)
                If p.Count > 1 AndAlso p(p.Count - 1).KwAny("OUTPUT", "OUT") Then
                    a.IsOutput = True
                    p = p.GetRange(0, p.Count - 1)
                    If p.Count = 1 AndAlso p(0).Kind = TokKind.Var Then a.OuterVar = p(0).Text
                End If
                If p.Count = 1 AndAlso p(0).Kw("DEFAULT") Then
                    a.IsDefault = True
                ElseIf p.Count = 1 AndAlso p(0).IsName AndAlso Not p(0).Kw("NULL") Then
                    a.Value = p(0).Text     ' EXEC p abc: an unquoted word is a string
                Else
                    a.Value = EvalScalar(p, f)
                End If
                args.Add(a)
            Next
            Dim rv = CallProc(name, args, f)
            For Each a In args.Where(Function(x) x.OuterVar IsNot Nothing)
                f.Vars(a.OuterVar) = TypeMap.ForType(a.Value, If(f.Types.ContainsKey(a.OuterVar), f.Types(a.OuterVar), ""))
            Next
            If retVar IsNot Nothing Then f.Vars(retVar) = CLng(rv)
        End Sub

        ''' <summary>Runs a stored procedure (or sp_executesql / sp_rename); OUTPUT values are left in args.</summary>
        Friend Function CallProc(name As String, args As List(Of ProcArg), f As Frame) As Integer
            Select Case name.ToLowerInvariant()
                Case "sp_executesql"
                    Dim stmt = args.FirstOrDefault(Function(a) a.Name Is Nothing OrElse a.Name = "@stmt")
                    Dim rest = args.Where(Function(a) a IsNot stmt).ToList()
                    Dim decl = rest.FirstOrDefault(Function(a) a.Name Is Nothing OrElse a.Name = "@params")
                    If decl IsNot Nothing Then rest.Remove(decl)
                    ExecuteSql(If(stmt Is Nothing, "", Fn.ToText(stmt.Value)), If(decl Is Nothing, "", Fn.ToText(decl.Value)), rest, f)
                    Return 0
                Case "sp_rename"
                    Ddl.Rename(Me, Fn.ToText(args(0).Value), Fn.ToText(args(1).Value), If(args.Count > 2, Fn.ToText(args(2).Value), ""))
                    Catalog.Refresh(Cn)
                    Return 0
            End Select
            Dim paramText As String = Nothing, body As String = Nothing
            Using c As New SqliteCommand("SELECT params, body FROM __procs WHERE name = @n", Cn)
                c.Parameters.Add(New SqliteParameter("@n", name))
                Using r = c.ExecuteReader()
                    If r.Read() Then paramText = r.GetString(0) : body = r.GetString(1)
                End Using
            End Using
            If body Is Nothing Then Throw New TSqlException("Could not find stored procedure '" & name & "'.", 2812)
            Dim ps = ParseParams(paramText)
            Dim inner As New Frame With {.Depth = f.Depth + 1}
            Dim positional = args.Where(Function(a) a.Name Is Nothing).ToList()
            ' Positional arguments beyond the parameter list are ignored here, whereas SQL Server
            ' rejects them with error 8144.
            For Each a In args.Where(Function(x) x.Name IsNot Nothing)
                If Not ps.Any(Function(p) p.Name.Equals(a.Name, StringComparison.OrdinalIgnoreCase)) Then
                    Throw New TSqlException(a.Name & " is not a parameter for procedure " & name & ".", 8145)
                End If
            Next
            For k = 0 To ps.Count - 1
                Dim p = ps(k)
                Dim a = args.FirstOrDefault(Function(x) x.Name IsNot Nothing AndAlso x.Name.Equals(p.Name, StringComparison.OrdinalIgnoreCase))
                If a Is Nothing AndAlso k < positional.Count Then a = positional(k)
                Dim v As Object
                If a IsNot Nothing AndAlso Not a.IsDefault Then
                    v = a.Value
                ElseIf p.DefaultToks IsNot Nothing Then
                    v = EvalScalar(p.DefaultToks, inner)
                ElseIf p.IsOutput Then
                    v = DBNull.Value
                Else
                    Throw New TSqlException("Procedure or function '" & name & "' expects parameter '" & p.Name & "', which was not supplied.", 201)
                End If
                inner.SetVar(p.Name, p.TypeName, v)
            Next
            Dim savedNoCount = NoCount
            Try
                ExecList(Parser.ParseBatch(body), inner)
            Finally
                NoCount = savedNoCount      ' SET options made in a procedure end with it
            End Try
            For k = 0 To ps.Count - 1
                Dim p = ps(k)
                If Not p.IsOutput Then Continue For
                Dim a = args.FirstOrDefault(Function(x) x.Name IsNot Nothing AndAlso x.Name.Equals(p.Name, StringComparison.OrdinalIgnoreCase))
                If a Is Nothing AndAlso k < positional.Count Then a = positional(k)
                If a IsNot Nothing AndAlso a.IsOutput Then a.Value = inner.Vars(p.Name)
            Next
            Return inner.ReturnValue
        End Function

        Friend Sub RunRaw(sql As String, Optional params As Dictionary(Of String, Object) = Nothing)
            Try
                Using c As New SqliteCommand(sql, Cn)
                    If params IsNot Nothing Then
                        For Each kv In params
                            c.Parameters.Add(New SqliteParameter(kv.Key, kv.Value))
                        Next
                    End If
                    c.ExecuteNonQuery()
                End Using
            Catch ex As SqliteException
                Throw MapError(ex)
            End Try
        End Sub

        Friend Function RunRawScalar(sql As String, Optional params As Dictionary(Of String, Object) = Nothing) As Object
            Using c As New SqliteCommand(sql, Cn)
                If params IsNot Nothing Then
                    For Each kv In params
                        c.Parameters.Add(New SqliteParameter(kv.Key, kv.Value))
                    Next
                End If
                Return c.ExecuteScalar()
            End Using
        End Function
    End Class
End Namespace
