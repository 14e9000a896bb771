' Stands in for Microsoft SQL Server, which can't be had here: the data-definition forms.
' CREATE TABLE keeps the declared T-SQL types (so results can be typed back) and turns
' IDENTITY(s,i) into INTEGER PRIMARY KEY AUTOINCREMENT; text columns get COLLATE NOCASE, like SQL
' Server's case-insensitive default collation. Procedures are stored as T-SQL text in __procs.
Imports Mono.Data.Sqlite

Namespace SqlServerStandIn

    Friend Module Ddl

        Private ReadOnly ConstraintWords As String() = {"NOT", "NULL", "CONSTRAINT", "PRIMARY", "UNIQUE", "REFERENCES", "CHECK", "COLLATE", "IDENTITY", "FOREIGN", "DEFAULT", "ROWGUIDCOL", "SPARSE"}

        Public Sub Run(e As Engine, src As List(Of Tok), f As Frame)
            Dim verb = src(0).Text.ToUpperInvariant()
            Dim w = If(src.Count > 1, If(src(1).Kw("OR") AndAlso src.Count > 3, src(3), src(1)), Tok.Word(""))
            If verb <> "DROP" AndAlso w.KwAny("PROC", "PROCEDURE") Then CreateProc(e, src) : Return
            If verb <> "DROP" AndAlso w.KwAny("FUNCTION", "TRIGGER") Then
                ' CREATE FUNCTION and CREATE TRIGGER always fail here with error 50000; SQL Server
                ' creates both.
                Throw New TSqlException("The stand-in does not support CREATE " & w.Text.ToUpperInvariant() & ".", 50000)
            End If
            Dim ts = Rewriter.Names(src)
            Select Case verb
                Case "CREATE"
                    If w.Kw("TABLE") Then
                        CreateTable(e, ts)
                    ElseIf w.Kw("VIEW") Then
                        CreateView(e, ts)
                    ElseIf w.KwAny("UNIQUE", "CLUSTERED", "NONCLUSTERED", "INDEX") Then
                        CreateIndex(e, ts)
                    ElseIf w.Kw("SCHEMA") AndAlso ts.Count > 2 Then
                        Rewriter.Schemas.Add(ts(2).Text)
                    End If
                Case "ALTER"
                    If w.Kw("TABLE") Then AlterTable(e, ts)
                    If w.Kw("VIEW") Then
                        e.RunRaw("DROP VIEW IF EXISTS " & ts(2).Render())
                        CreateView(e, ts)
                    End If
                Case "DROP"
                    Dim i = 2
                    Dim ifExists = src.Count > 3 AndAlso src(2).Kw("IF") AndAlso src(3).Kw("EXISTS")
                    If ifExists Then i = 4
                    For Each part In Lexer.SplitCommas(ts, i, ts.Count)
                        If part.Count = 0 Then Continue For
                        If w.KwAny("TABLE", "VIEW") Then
                            e.RunRaw("DROP " & w.Text.ToUpperInvariant() & If(ifExists, " IF EXISTS ", " ") & part(part.Count - 1).Render())
                        ElseIf w.KwAny("PROC", "PROCEDURE") Then
                            Dim name = Catalog.BareName(Lexer.Plain(part))
                            Dim n = e.RunRawScalar("SELECT count(*) FROM __procs WHERE name = @n", New Dictionary(Of String, Object) From {{"@n", name}})
                            If CLng(n) = 0 AndAlso Not ifExists Then Throw New TSqlException("Cannot drop the procedure '" & name & "', because it does not exist or you do not have permission.", 3701)
                            e.RunRaw("DELETE FROM __procs WHERE name = @n", New Dictionary(Of String, Object) From {{"@n", name}})
                        ElseIf w.Kw("INDEX") Then
                            Dim onAt = part.FindIndex(Function(t) t.Kw("ON"))
                            Dim ix = If(onAt > 0, part(onAt - 1).Text, part(part.Count - 1).Text)
                            Dim tb = If(onAt > 0, part(part.Count - 1).Text, If(part.Count >= 3, part(part.Count - 3).Text, ""))
                            ' IF EXISTS is always added, so dropping a missing index passes
                            ' silently here, where SQL Server raises error 3701 unless IF EXISTS
                            ' was written.
                            e.RunRaw("DROP INDEX IF EXISTS " & Tok.Name(tb & "__" & ix).Render())
                        End If
                    Next
                Case "TRUNCATE"
                    Dim t = ts(ts.Count - 1)
                    e.RunRaw("DELETE FROM " & t.Render())
                    Try
                        e.RunRaw("DELETE FROM sqlite_sequence WHERE name = @n", New Dictionary(Of String, Object) From {{"@n", t.Text}})
                    Catch ex As TSqlException
                    End Try
            End Select
        End Sub

        ' ------------------------------------------------------------------ procedures
        Private Sub CreateProc(e As Engine, src As List(Of Tok))
            Dim orAlter = src(1).Kw("OR")
            Dim isAlter = src(0).Kw("ALTER") OrElse orAlter
            Dim i = If(orAlter, 4, 2)
            Dim j = i + 1
            While j + 1 < src.Count AndAlso src(j).IsOp(".") AndAlso src(j + 1).IsName : j += 2 : End While
            Dim name = src(j - 1).Text
            If j + 1 < src.Count AndAlso src(j).IsOp(";") AndAlso src(j + 1).Kind = TokKind.Num Then j += 2
            Dim depth = 0, asAt = -1
            For k = j To src.Count - 1
                If src(k).IsOp("(") Then depth += 1
                If src(k).IsOp(")") Then depth -= 1
                If depth = 0 AndAlso src(k).Kw("AS") AndAlso src(k - 1).Kind <> TokKind.Var Then asAt = k : Exit For
            Next
            If asAt < 0 Then Throw New TSqlException("Incorrect syntax near '" & name & "': AS expected.", 102)
            Dim paramToks = src.GetRange(j, asAt - j)
            Dim withAt = paramToks.FindIndex(Function(t) t.Kw("WITH"))
            ' WITH options before AS, such as RECOMPILE or EXECUTE AS, are dropped and have no
            ' effect here, unlike SQL Server.
            If withAt >= 0 Then paramToks = paramToks.GetRange(0, withAt)
            Dim body = src.GetRange(asAt + 1, src.Count - asAt - 1)
            ' The body is stored unparsed, so its syntax errors show only when the procedure runs,
            ' whereas SQL Server rejects them at CREATE.
            Dim p As New Dictionary(Of String, Object) From {{"@n", name}, {"@p", Lexer.RenderTsql(paramToks)}, {"@b", Lexer.RenderTsql(body)}}
            Dim exists = CLng(e.RunRawScalar("SELECT count(*) FROM __procs WHERE name = @n", p)) > 0
            ' Only procedures are checked, so a procedure may share a table's name here, which SQL
            ' Server refuses with error 2714.
            If exists AndAlso Not isAlter Then Throw New TSqlException("There is already an object named '" & name & "' in the database.", 2714)
            e.RunRaw("INSERT OR REPLACE INTO __procs (name, params, body) VALUES (@n, @p, @b)", p)
        End Sub

        ' ------------------------------------------------------------------ tables, views, indexes
        Private Sub CreateView(e As Engine, ts As List(Of Tok))
            Dim asAt = ts.FindIndex(Function(t) t.Kw("AS"))
            Dim q = Lexer.Tokenize("CREATE VIEW")
            q.Add(ts(2))
            q.Add(Tok.Word("AS"))
            q.AddRange(Rewriter.Rewrite(ts.GetRange(asAt + 1, ts.Count - asAt - 1)))
            e.RunRaw(Lexer.Render(q))
        End Sub

        Private Sub CreateIndex(e As Engine, ts As List(Of Tok))
            Dim i = 1, unique = False
            While ts(i).KwAny("UNIQUE", "CLUSTERED", "NONCLUSTERED")
                If ts(i).Kw("UNIQUE") Then unique = True
                i += 1
            End While
            Dim ix = ts(i + 1).Text, table = ts(i + 3)
            Dim open = i + 4
            Dim close = Lexer.MatchParen(ts, open)
            ' Nothing after the column list but WHERE is copied, so INCLUDE columns are ignored
            ' here, unlike SQL Server.
            Dim sql = "CREATE " & If(unique, "UNIQUE ", "") & "INDEX IF NOT EXISTS " & Tok.Name(table.Text & "__" & ix).Render() &
                      " ON " & table.Render() & " " & Lexer.Render(ts.GetRange(open, close - open + 1))
            Dim whereAt = ts.FindIndex(close, Function(t) t.Kw("WHERE"))
            If whereAt > 0 Then
                Dim whereEnd = ts.FindIndex(whereAt, Function(t) t.KwAny("WITH", "ON"))
                If whereEnd < 0 Then whereEnd = ts.Count
                sql &= " WHERE " & Lexer.Render(Rewriter.Rewrite(ts.GetRange(whereAt + 1, whereEnd - whereAt - 1)))
            End If
            e.RunRaw(sql)
        End Sub

        Private Sub CreateTable(e As Engine, ts As List(Of Tok))
            Dim name = ts(2)
            If Not ts(3).IsOp("(") Then Throw New TSqlException("Incorrect syntax near '" & name.Text & "'.", 102)
            Dim close = Lexer.MatchParen(ts, 3)
            Dim defs = Lexer.SplitCommas(ts, 4, close)
            Dim cols As New List(Of List(Of Tok)), cons As New List(Of List(Of Tok))
            Dim identityCol As String = Nothing
            Dim seed As Long = 1
            For Each d In defs
                If d.Count = 0 Then Continue For
                If d(0).KwAny("CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK", "INDEX") AndAlso Not d(0).Quoted Then
                    cons.Add(d)
                Else
                    Dim isIdentity = False
                    cols.Add(ColumnDef(d, isIdentity, seed, False))
                    If isIdentity Then identityCol = d(0).Text
                End If
            Next
            Dim out As New List(Of List(Of Tok))(cols)
            For Each c In cons
                Dim x = CleanConstraint(c)
                If x Is Nothing Then Continue For
                Dim pk = x.FindIndex(Function(t) t.Kw("PRIMARY"))
                If pk >= 0 AndAlso identityCol IsNot Nothing Then
                    Dim open = x.FindIndex(pk, Function(t) t.IsOp("("))
                    Dim keyCols = x.GetRange(open + 1, Lexer.MatchParen(x, open) - open - 1).Where(Function(t) t.IsName AndAlso Not t.KwAny("ASC", "DESC")).ToList()
                    If keyCols.Count = 1 AndAlso keyCols(0).Text.Equals(identityCol, StringComparison.OrdinalIgnoreCase) Then Continue For
                    ' Beside an IDENTITY column, a PRIMARY KEY on other columns becomes UNIQUE, so
                    ' those columns may hold NULL unless declared NOT NULL, while a SQL Server
                    ' primary key never allows NULL.
                    x.RemoveAt(pk + 1) : x(pk) = Tok.Word("UNIQUE")
                End If
                out.Add(x)
            Next
            Dim q As New List(Of Tok) From {Tok.Word("CREATE"), Tok.Word("TABLE"), name, Tok.Sym("(")}
            For k = 0 To out.Count - 1
                If k > 0 Then q.Add(Tok.Sym(","))
                q.AddRange(out(k))
            Next
            q.Add(Tok.Sym(")"))
            e.RunRaw(Lexer.Render(q))
            If identityCol IsNot Nothing AndAlso seed <> 1 Then
                e.RunRaw("INSERT INTO sqlite_sequence (name, seq) VALUES (@n, @s)", New Dictionary(Of String, Object) From {{"@n", name.Text}, {"@s", seed - 1}})
            End If
        End Sub

        ''' <summary>A table constraint without CLUSTERED, WITH (...) and ON [filegroup]; Nothing when it is to be dropped.</summary>
        Private Function CleanConstraint(c As List(Of Tok)) As List(Of Tok)
            ' An INDEX clause inside CREATE TABLE is dropped, so that index is never made here,
            ' unlike SQL Server.
            If c.Exists(Function(t) t.Kw("INDEX")) Then Return Nothing
            Dim o As New List(Of Tok)
            Dim i = 0
            While i < c.Count
                Dim t = c(i)
                If t.KwAny("CLUSTERED", "NONCLUSTERED") Then
                    i += 1
                ElseIf t.Kw("WITH") AndAlso i + 1 < c.Count AndAlso c(i + 1).IsOp("(") Then
                    i = Lexer.MatchParen(c, i + 1) + 1
                ElseIf t.Kw("ON") AndAlso i + 1 < c.Count AndAlso Not c(i + 1).KwAny("DELETE", "UPDATE") Then
                    i += 2
                ElseIf t.Kw("CHECK") AndAlso i + 1 < c.Count AndAlso c(i + 1).IsOp("(") Then
                    Dim j = Lexer.MatchParen(c, i + 1)
                    o.Add(t) : o.Add(Tok.Sym("(")) : o.AddRange(Rewriter.Rewrite(c.GetRange(i + 2, j - i - 2))) : o.Add(Tok.Sym(")"))
                    i = j + 1
                ElseIf t.Kw("NOT") AndAlso i + 2 < c.Count AndAlso c(i + 1).Kw("FOR") Then
                    i += 3
                Else
                    o.Add(t) : i += 1
                End If
            End While
            Return o
        End Function

        ''' <summary>A T-SQL column definition as SQLite's.</summary>
        Friend Function ColumnDef(d As List(Of Tok), ByRef isIdentity As Boolean, ByRef seed As Long, forAlter As Boolean) As List(Of Tok)
            Dim o As New List(Of Tok) From {If(d(0).Quoted, d(0), Tok.Name(d(0).Text))}
            Dim j = 1
            Dim typeName = ""
            If j < d.Count AndAlso d(j).IsName AndAlso Not (d(j).KwAny(ConstraintWords) AndAlso Not d(j).Quoted) Then
                typeName = d(j).Text
                j += 1
                ' "double precision", "national character varying" and the like
                While j < d.Count AndAlso d(j).IsName AndAlso Not d(j).Quoted AndAlso d(j).KwAny("PRECISION", "VARYING")
                    typeName &= " " & d(j).Text : j += 1
                End While
                If j < d.Count AndAlso d(j).IsOp("(") Then
                    Dim close = Lexer.MatchParen(d, j)
                    Dim args = Lexer.Plain(d.GetRange(j, close - j + 1))
                    If Not args.ToLowerInvariant().Contains("max") Then typeName &= args
                    j = close + 1
                End If
            ElseIf j < d.Count AndAlso d(j).Kw("AS") Then
                Throw New TSqlException("The stand-in does not support computed columns.", 50000)
            End If
            Dim identAt = d.FindIndex(j, Function(t) t.Kw("IDENTITY"))
            If identAt >= 0 Then
                isIdentity = True
                ' Only the seed is read: IDENTITY(100, 10) numbers 100, 101, 102 here, where SQL
                ' Server gives 100, 110, 120.
                If identAt + 2 < d.Count AndAlso d(identAt + 1).IsOp("(") Then Long.TryParse(d(identAt + 2).Text, seed)
                If forAlter Then
                    ' An IDENTITY column added by ALTER TABLE is a plain INTEGER here, left NULL
                    ' unless given a value, whereas SQL Server numbers existing and new rows.
                    o.Add(Tok.Word("INTEGER"))
                Else
                    o.AddRange({Tok.Word("INTEGER"), Tok.Word("PRIMARY"), Tok.Word("KEY"), Tok.Word("AUTOINCREMENT")})
                End If
                Return o
            End If
            If typeName <> "" Then o.Add(Tok.Word(typeName))
            Dim collate As String = If(TypeMap.Family(typeName) = "str" AndAlso typeName <> "", "NOCASE", If(TypeMap.Family(typeName) = "date", "tsql_date", Nothing))
            Dim hasDefault = False, notNullAt = -1
            While j < d.Count
                Dim t = d(j)
                If t.KwAny("CLUSTERED", "NONCLUSTERED", "ROWGUIDCOL", "SPARSE", "FILESTREAM") Then
                    j += 1
                ElseIf t.Kw("NOT") AndAlso j + 1 < d.Count AndAlso d(j + 1).Kw("FOR") Then
                    j += 3
                ElseIf t.Kw("COLLATE") AndAlso j + 1 < d.Count Then
                    ' Only a collation name containing _CS makes the column case sensitive;
                    ' accent, width and other settings of SQL Server collations are not kept here.
                    collate = If(d(j + 1).Text.ToUpperInvariant().Contains("_CS"), "BINARY", "NOCASE")
                    j += 2
                ElseIf t.Kw("DEFAULT") Then
                    Dim k = j + 1, depth = 0
                    While k < d.Count
                        If d(k).IsOp("(") Then depth += 1
                        If d(k).IsOp(")") Then depth -= 1
                        If depth = 0 AndAlso k > j + 1 AndAlso d(k).KwAny(ConstraintWords) AndAlso Not d(k).Quoted Then Exit While
                        k += 1
                    End While
                    o.Add(Tok.Word("DEFAULT")) : o.Add(Tok.Sym("(")) : o.AddRange(Rewriter.Rewrite(d.GetRange(j + 1, k - j - 1))) : o.Add(Tok.Sym(")"))
                    hasDefault = True
                    j = k
                ElseIf t.Kw("CHECK") AndAlso j + 1 < d.Count AndAlso d(j + 1).IsOp("(") Then
                    Dim k = Lexer.MatchParen(d, j + 1)
                    o.Add(t) : o.Add(Tok.Sym("(")) : o.AddRange(Rewriter.Rewrite(d.GetRange(j + 2, k - j - 2))) : o.Add(Tok.Sym(")"))
                    j = k + 1
                Else
                    If t.Kw("NOT") AndAlso j + 1 < d.Count AndAlso d(j + 1).Kw("NULL") Then notNullAt = o.Count
                    o.Add(t) : j += 1
                End If
            End While
            ' With no DEFAULT, NOT NULL is dropped from an added column, so it accepts NULL here,
            ' whereas SQL Server keeps it NOT NULL.
            If forAlter AndAlso notNullAt > 0 AndAlso Not hasDefault Then o.RemoveRange(notNullAt, 2)
            If collate IsNot Nothing Then o.Add(Tok.Word("COLLATE")) : o.Add(Tok.Word(collate))
            Return o
        End Function

        Private Sub AlterTable(e As Engine, ts As List(Of Tok))
            Dim table = ts(2)
            Dim i = 3
            If ts(i).Kw("WITH") Then i += 2
            If ts(i).Kw("ADD") Then
                Dim rest = i + 1
                If ts(rest).Kw("COLUMN") Then rest += 1
                For Each d In Lexer.SplitCommas(ts, rest, ts.Count)
                    Dim defAt = d.FindIndex(Function(t) t.Kw("DEFAULT"))
                    Dim forAt = d.FindIndex(Function(t) t.Kw("FOR"))
                    If defAt >= 0 AndAlso forAt > defAt AndAlso forAt + 1 < d.Count AndAlso (defAt = 0 OrElse d(0).Kw("CONSTRAINT")) Then
                        AddDefault(e, table.Text, d(forAt + 1).Text, d.GetRange(defAt + 1, forAt - defAt - 1))
                        Continue For
                    End If
                    If d.Count = 0 OrElse (d(0).KwAny("CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK", "DEFAULT", "INDEX") AndAlso Not d(0).Quoted) Then Continue For
                    Dim ident = False, seed As Long = 1
                    Dim def = ColumnDef(d, ident, seed, True)
                    e.RunRaw("ALTER TABLE " & table.Render() & " ADD COLUMN " & Lexer.Render(def))
                Next
            ElseIf ts(i).Kw("DROP") AndAlso ts(i + 1).Kw("COLUMN") Then
                For Each d In Lexer.SplitCommas(ts, i + 2, ts.Count)
                    If d.Count > 0 Then e.RunRaw("ALTER TABLE " & table.Render() & " DROP COLUMN " & d(d.Count - 1).Render())
                Next
            End If
            ' ALTER COLUMN, DROP CONSTRAINT, CHECK/NOCHECK CONSTRAINT: nothing SQLite needs
        End Sub

        ' ALTER TABLE t ADD [CONSTRAINT n] DEFAULT expr FOR col: SQLite can't alter a column, but its
        ' documentation allows adding a default by editing the schema text (PRAGMA writable_schema).
        Private Sub AddDefault(e As Engine, table As String, col As String, expr As List(Of Tok))
            Dim p As New Dictionary(Of String, Object) From {{"@t", table}}
            Dim sql = TryCast(e.RunRawScalar("SELECT sql FROM sqlite_master WHERE type = 'table' AND name = @t COLLATE NOCASE", p), String)
            If sql Is Nothing Then Throw New TSqlException("Invalid object name '" & table & "'.", 208)
            Dim m = Text.RegularExpressions.Regex.Match(sql, "([(,]\s*""" & Text.RegularExpressions.Regex.Escape(col) & """)(\s+[\w]+(\([^)]*\))?)?", Text.RegularExpressions.RegexOptions.IgnoreCase)
            ' A missing column, or one that already has a DEFAULT, makes this do nothing here,
            ' whereas SQL Server raises an error for both.
            If Not m.Success OrElse sql.Substring(m.Index).Split(","c)(0).ToUpperInvariant().Contains(" DEFAULT ") Then Return
            Dim newSql = sql.Insert(m.Index + m.Length, " DEFAULT ( " & Lexer.Render(Rewriter.Rewrite(expr)) & " )")
            Dim version = CLng(e.RunRawScalar("PRAGMA schema_version"))
            e.RunRaw("PRAGMA writable_schema = ON")
            Try
                p("@s") = newSql
                e.RunRaw("UPDATE sqlite_master SET sql = @s WHERE type = 'table' AND name = @t COLLATE NOCASE", p)
                e.RunRaw("PRAGMA schema_version = " & (version + 1))
            Finally
                e.RunRaw("PRAGMA writable_schema = OFF")
            End Try
        End Sub

        Public Sub Rename(e As Engine, oldName As String, newName As String, kind As String)
            If kind.Equals("COLUMN", StringComparison.OrdinalIgnoreCase) Then
                Dim parts = oldName.Split("."c).Select(Function(x) x.Trim().TrimStart("["c).TrimEnd("]"c)).ToArray()
                e.RunRaw("ALTER TABLE " & Tok.Name(parts(parts.Length - 2)).Render() & " RENAME COLUMN " & Tok.Name(parts(parts.Length - 1)).Render() & " TO " & Tok.Name(newName).Render())
                Return
            End If
            Dim bare = Catalog.BareName(oldName)
            If Catalog.TypeOfObject(bare) = "P" Then
                e.RunRaw("UPDATE __procs SET name = @new WHERE name = @old", New Dictionary(Of String, Object) From {{"@new", Catalog.BareName(newName)}, {"@old", bare}})
            Else
                e.RunRaw("ALTER TABLE " & Tok.Name(bare).Render() & " RENAME TO " & Tok.Name(Catalog.BareName(newName)).Render())
            End If
        End Sub
    End Module
End Namespace
