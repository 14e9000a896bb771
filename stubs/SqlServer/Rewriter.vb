' Stands in for Microsoft SQL Server, which can't be had here: rewrites the tokens of one T-SQL
' statement or expression into SQLite's dialect, one small pass per form:
'   Names     [x] -> "x", schema prefixes (dbo., ebook., ...) dropped, sys.* / INFORMATION_SCHEMA.* /
'             sysobjects -> the stand-in's catalogue views, table hints WITH (NOLOCK) / (NOLOCK) dropped,
'             a reserved word as a qualifier (column.x) refused as SQL Server refuses it
'   Specials  @@IDENTITY, SCOPE_IDENTITY(), @@ROWCOUNT, GETDATE() ..., renamed functions (ISNULL, LEN ...)
'   Casts     CAST(x AS t) / CONVERT(t, x [, style]) -> SQLite casts or the stand-in's functions
'   Tops      SELECT TOP n ... -> SELECT ... LIMIT n
'   Aliases   SELECT name = expr -> SELECT expr AS name
'   Plus      a + b -> tsql_add(a, b): SQLite can't tell a string join from a sum before it has the
'             values, so every binary "+" (except between two number literals) becomes a call to the
'             stand-in's function, which adds numbers and joins strings at run time, as SQL Server does
'             by the operands' types.
Imports System.Globalization

Namespace SqlServerStandIn

    Friend Module Rewriter

        ''' <summary>Schema names seen in front of table names; dropped wherever they prefix a name.</summary>
        Public ReadOnly Schemas As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {"dbo", "ebook"}

        Private ReadOnly TablePosWords As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "FROM", "JOIN", "INTO", "UPDATE", "TABLE", "INSERT", "DELETE", "EXEC", "EXECUTE", "PROCEDURE", "PROC",
            "VIEW", "REFERENCES", "TRUNCATE"}

        Private ReadOnly Hints As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "NOLOCK", "READUNCOMMITTED", "UPDLOCK", "ROWLOCK", "HOLDLOCK", "READPAST", "TABLOCK", "TABLOCKX",
            "PAGLOCK", "XLOCK", "NOWAIT", "SERIALIZABLE", "READCOMMITTED", "REPEATABLEREAD", "FORCESEEK", "NOEXPAND"}

        ''' <summary>
        ''' ISNULL becomes SQLite's ifnull, which keeps the type of whichever argument it returns,
        ''' whereas SQL Server's ISNULL converts the result to the type of its first argument;
        ''' COUNT_BIG becomes plain count.
        ''' </summary>
        Private ReadOnly Renames As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"ISNULL", "ifnull"}, {"LEFT", "tsql_left"}, {"RIGHT", "tsql_right"}, {"COUNT_BIG", "count"},
            {"SUBSTRING", "substr"}, {"LEN", "tsql_len"}, {"DATALENGTH", "tsql_datalength"}, {"CHAR", "char"},
            {"NCHAR", "char"}, {"UNICODE", "unicode"}, {"ASCII", "unicode"}, {"USER_NAME", "tsql_user"},
            {"SUSER_SNAME", "tsql_user"}, {"SUSER_NAME", "tsql_user"}, {"DB_NAME", "tsql_db_name"},
            {"OBJECT_SCHEMA_NAME", "tsql_schema_name"}, {"SCHEMA_NAME", "tsql_schema_name"},
            {"ERROR_MESSAGE", "tsql_error_message"}, {"ERROR_NUMBER", "tsql_error_number"}}

        Private ReadOnly Views As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"sys.tables", "sys_tables"}, {"sys.objects", "sys_objects"}, {"sys.columns", "sys_columns"},
            {"sys.procedures", "sys_procedures"}, {"sys.views", "sys_views"}, {"sys.schemas", "sys_schemas"},
            {"sys.all_objects", "sys_objects"}, {"information_schema.tables", "info_tables"},
            {"information_schema.columns", "info_columns"}, {"information_schema.routines", "info_routines"},
            {"sysobjects", "sys_objects"}, {"syscolumns", "sys_syscolumns"}}

        ''' <summary>T-SQL's reserved keywords: SQL Server takes none of them unbracketed as a name, SQLite takes many.</summary>
        Private ReadOnly Reserved As New HashSet(Of String)(("ADD ALL ALTER AND ANY AS ASC AUTHORIZATION BACKUP BEGIN BETWEEN BREAK BROWSE BULK BY CASCADE " &
            "CASE CHECK CHECKPOINT CLOSE CLUSTERED COALESCE COLLATE COLUMN COMMIT COMPUTE CONSTRAINT CONTAINS CONTAINSTABLE CONTINUE " &
            "CONVERT CREATE CROSS CURRENT CURRENT_DATE CURRENT_TIME CURRENT_TIMESTAMP CURRENT_USER CURSOR DATABASE DBCC DEALLOCATE " &
            "DECLARE DEFAULT DELETE DENY DESC DISK DISTINCT DISTRIBUTED DOUBLE DROP DUMP ELSE END ERRLVL ESCAPE EXCEPT EXEC EXECUTE " &
            "EXISTS EXIT EXTERNAL FETCH FILE FILLFACTOR FOR FOREIGN FREETEXT FREETEXTTABLE FROM FULL FUNCTION GOTO GRANT GROUP HAVING " &
            "HOLDLOCK IDENTITY IDENTITY_INSERT IDENTITYCOL IF IN INDEX INNER INSERT INTERSECT INTO IS JOIN KEY KILL LEFT LIKE LINENO " &
            "LOAD MERGE NATIONAL NOCHECK NONCLUSTERED NOT NULL NULLIF OF OFF OFFSETS ON OPEN OPENDATASOURCE OPENQUERY OPENROWSET " &
            "OPENXML OPTION OR ORDER OUTER OVER PERCENT PIVOT PLAN PRECISION PRIMARY PRINT PROC PROCEDURE PUBLIC RAISERROR READ " &
            "READTEXT RECONFIGURE REFERENCES REPLICATION RESTORE RESTRICT RETURN REVERT REVOKE RIGHT ROLLBACK ROWCOUNT ROWGUIDCOL RULE " &
            "SAVE SCHEMA SECURITYAUDIT SELECT SESSION_USER SET SETUSER SHUTDOWN SOME STATISTICS SYSTEM_USER TABLE TABLESAMPLE TEXTSIZE " &
            "THEN TO TOP TRAN TRANSACTION TRIGGER TRUNCATE TRY_CONVERT TSEQUAL UNION UNIQUE UNPIVOT UPDATE UPDATETEXT USE USER VALUES " &
            "VARYING VIEW WAITFOR WHEN WHERE WHILE WITH WRITETEXT").Split(" "c), StringComparer.OrdinalIgnoreCase)

        Private ReadOnly Boundaries As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "SELECT", "FROM", "WHERE", "AND", "OR", "NOT", "AS", "ON", "JOIN", "INNER", "LEFT", "RIGHT", "OUTER",
            "CROSS", "FULL", "GROUP", "ORDER", "BY", "HAVING", "UNION", "ALL", "DISTINCT", "WHEN", "THEN", "ELSE",
            "END", "CASE", "IS", "IN", "LIKE", "GLOB", "BETWEEN", "EXISTS", "SET", "VALUES", "INTO", "INSERT", "UPDATE",
            "DELETE", "LIMIT", "ASC", "DESC", "ESCAPE", "COLLATE", "OFFSET", "RETURN", "IF", "WHILE", "TOP", "ANY",
            "SOME", "EXCEPT", "INTERSECT", "DEFAULT", "CHECK", "PRIMARY", "KEY", "REFERENCES", "UNIQUE", "CONSTRAINT"}

        Private ReadOnly BoundaryOps As New HashSet(Of String) From {
            ",", "=", "<", ">", "<=", ">=", "<>", "!=", "!<", "!>", "||", ";"}

        ''' <summary>Runs every pass over a statement or expression.</summary>
        Public Function Rewrite(src As List(Of Tok)) As List(Of Tok)
            Dim ts = Names(src)
            ts = Specials(ts)
            ts = Casts(ts)
            ts = Tops(ts)
            ts = Aliases(ts)
            Return Plus(ts, 0, ts.Count)
        End Function

        Private Function At(ts As List(Of Tok), i As Integer) As Tok
            Return If(i >= 0 AndAlso i < ts.Count, ts(i), New Tok(TokKind.Op, ""))
        End Function

        ' ---------------------------------------------------------------- names, hints, catalogue views
        Public Function Names(ts As List(Of Tok)) As List(Of Tok)
            Dim o As New List(Of Tok)
            Dim i = 0
            While i < ts.Count
                Dim t = ts(i)
                ' table hints: WITH (NOLOCK), (NOLOCK)
                If (t.Kw("WITH") AndAlso At(ts, i + 1).IsOp("(")) OrElse (t.IsOp("(") AndAlso o.Count > 0 AndAlso o(o.Count - 1).IsName) Then
                    ' Hints are dropped here and have no effect on locking or plans, whereas SQL
                    ' Server applies them; a parenthesised list holding any word outside Hints is
                    ' left in place.
                    Dim p = If(t.IsOp("("), i, i + 1)
                    Dim j = p + 1, allHints = True
                    While j < ts.Count AndAlso Not ts(j).IsOp(")")
                        If Not (ts(j).IsOp(",") OrElse (ts(j).IsName AndAlso Hints.Contains(ts(j).Text))) Then allHints = False
                        j += 1
                    End While
                    If allHints AndAlso j > p + 1 AndAlso j < ts.Count Then
                        i = j + 1
                        Continue While
                    End If
                End If
                If t.IsName Then
                    ' a dotted chain a.b.c (a..c allowed)
                    Dim parts As New List(Of Tok) From {t}
                    Dim j = i + 1
                    While At(ts, j).IsOp(".") AndAlso (At(ts, j + 1).IsName OrElse At(ts, j + 1).IsOp(".") OrElse At(ts, j + 1).IsOp("*"))
                        If At(ts, j + 1).IsOp(".") Then
                            j += 1
                        Else
                            parts.Add(ts(j + 1))
                            j += 2
                        End If
                    End While
                    ' a reserved word as a qualifier (column.code) is a syntax error in SQL Server
                    If parts.Count >= 2 AndAlso Not t.Quoted AndAlso Reserved.Contains(t.Text) Then Throw New TSqlException("Incorrect syntax near the keyword '" & t.Text & "'.", 156)
                    Dim key = String.Join(".", parts.Select(Function(x) x.Text))
                    If Views.ContainsKey(key) Then
                        o.Add(Tok.Word(Views(key))) : i = j : Continue While
                    End If
                    If parts.Count >= 2 AndAlso Views.ContainsKey(parts(parts.Count - 2).Text & "." & parts(parts.Count - 1).Text) Then
                        o.Add(Tok.Word(Views(parts(parts.Count - 2).Text & "." & parts(parts.Count - 1).Text))) : i = j : Continue While
                    End If
                    If parts.Count >= 2 AndAlso Views.ContainsKey(parts(parts.Count - 1).Text) AndAlso Schemas.Contains(parts(0).Text) Then
                        o.Add(Tok.Word(Views(parts(parts.Count - 1).Text))) : i = j : Continue While
                    End If
                    Dim tablePos = o.Count > 0 AndAlso o(o.Count - 1).IsName AndAlso Not o(o.Count - 1).Quoted AndAlso TablePosWords.Contains(o(o.Count - 1).Text)
                    Dim keep = parts.Count
                    If parts.Count >= 2 AndAlso parts(parts.Count - 1).IsName Then
                        If tablePos Then
                            ' Any qualifier seen before a table name is added to the shared
                            ' Schemas set and dropped from then on, so dbo.x and another schema's
                            ' x name the same table here, while in SQL Server they are distinct
                            ' objects.
                            If parts.Count = 2 Then Schemas.Add(parts(0).Text)
                            keep = 1
                        ElseIf parts.Count >= 3 Then
                            keep = 2
                        ElseIf Schemas.Contains(parts(0).Text) AndAlso Not Catalog.HasObject(parts(0).Text) Then
                            keep = 1
                        End If
                    ElseIf parts.Count >= 3 Then
                        keep = 2   ' schema.table.* -> table.*
                    End If
                    For k = parts.Count - keep To parts.Count - 1
                        If k > parts.Count - keep Then o.Add(Tok.Sym("."))
                        Dim p = parts(k)
                        If p.IsName AndAlso Views.ContainsKey(p.Text) AndAlso Not p.Quoted Then
                            o.Add(Tok.Word(Views(p.Text)))
                        ElseIf p.IsName AndAlso p.Text.StartsWith("#") Then
                            o.Add(Tok.Name(p.Text))
                        Else
                            o.Add(p)
                        End If
                    Next
                    i = j
                    Continue While
                End If
                If t.IsOp("!<") Then
                    o.Add(Tok.Sym(">="))
                ElseIf t.IsOp("!>") Then
                    o.Add(Tok.Sym("<="))
                Else
                    o.Add(t)
                End If
                i += 1
            End While
            Return o
        End Function

        ' ---------------------------------------------------------------- @@ values, date functions, renames
        Private Function NowToks(utc As Boolean) As List(Of Tok)
            ' SQLite's %f gives seconds with three decimals, so SYSDATETIME and SYSUTCDATETIME
            ' yield millisecond text here, while SQL Server returns datetime2 with seven
            ' fractional digits; every one of these forms yields text rather than a date type.
            Return Lexer.Tokenize("strftime('%Y-%m-%d %H:%M:%f','now'" & If(utc, "", ",'localtime'") & ")")
        End Function

        Public Function Specials(ts As List(Of Tok)) As List(Of Tok)
            Dim o As New List(Of Tok)
            Dim i = 0
            While i < ts.Count
                Dim t = ts(i)
                Dim isCall = t.IsName AndAlso Not t.Quoted AndAlso At(ts, i + 1).IsOp("(")
                Dim empty = isCall AndAlso At(ts, i + 2).IsOp(")")
                If t.Kind = TokKind.Var AndAlso t.Text.StartsWith("@@") Then
                    Select Case t.Text
                        Case "@@identity" : o.Add(New Tok(TokKind.Var, "@__identity"))
                        Case "@@rowcount" : o.Add(New Tok(TokKind.Var, "@__rowcount"))
                        Case "@@trancount" : o.Add(New Tok(TokKind.Var, "@__trancount"))
                        Case "@@error" : o.Add(New Tok(TokKind.Var, "@__error"))
                        ' @@FETCH_STATUS is always -1 and @@SPID always 51 here, while SQL Server
                        ' gives the outcome of the session's last FETCH and the session's own id.
                        Case "@@fetch_status" : o.Add(New Tok(TokKind.Num, "-1"))
                        Case "@@spid" : o.Add(New Tok(TokKind.Num, "51"))
                        ' @@VERSION, @@SERVERNAME and @@SERVICENAME are fixed strings here, not
                        ' the server's real values.
                        Case "@@version" : o.Add(Tok.Lit("Microsoft SQL Server (stand-in over SQLite)"))
                        Case "@@servername", "@@servicename" : o.Add(Tok.Lit("STANDIN"))
                        ' Every other @@ name becomes 0 here, while SQL Server returns the real
                        ' value of a known one such as @@MAX_CONNECTIONS.
                        Case Else : o.Add(New Tok(TokKind.Num, "0"))
                    End Select
                ElseIf empty AndAlso t.Kw("SCOPE_IDENTITY") Then
                    o.Add(New Tok(TokKind.Var, "@__identity")) : i += 3 : Continue While
                ElseIf (empty AndAlso t.KwAny("GETDATE", "SYSDATETIME", "GETUTCDATE", "SYSUTCDATETIME")) OrElse t.Kw("CURRENT_TIMESTAMP") Then
                    o.AddRange(NowToks(t.KwAny("GETUTCDATE", "SYSUTCDATETIME")))
                    i += If(t.Kw("CURRENT_TIMESTAMP"), 1, 3) : Continue While
                ElseIf isCall AndAlso t.KwAny("DATEADD", "DATEDIFF", "DATEPART", "DATENAME") AndAlso At(ts, i + 2).IsName AndAlso At(ts, i + 3).IsOp(",") Then
                    o.Add(Tok.Word("tsql_" & t.Text.ToLowerInvariant())) : o.Add(ts(i + 1)) : o.Add(Tok.Lit(ts(i + 2).Text.ToLowerInvariant()))
                    i += 3 : Continue While
                ElseIf isCall AndAlso Renames.ContainsKey(t.Text) Then
                    o.Add(Tok.Word(Renames(t.Text)))
                Else
                    o.Add(t)
                End If
                i += 1
            End While
            Return o
        End Function

        ' ---------------------------------------------------------------- CAST / CONVERT
        Public Function Casts(ts As List(Of Tok)) As List(Of Tok)
            Dim o As New List(Of Tok)
            Dim i = 0
            While i < ts.Count
                Dim t = ts(i)
                ' TRY_CAST and TRY_CONVERT are rewritten exactly like CAST and CONVERT, with
                ' nothing that turns a failed conversion into NULL as SQL Server's TRY_ forms do.
                If t.KwAny("CAST", "CONVERT", "TRY_CAST", "TRY_CONVERT") AndAlso At(ts, i + 1).IsOp("(") Then
                    Dim j = Lexer.MatchParen(ts, i + 1)
                    Dim expr As List(Of Tok), typ As List(Of Tok), style As List(Of Tok) = Nothing
                    If t.KwAny("CAST", "TRY_CAST") Then
                        Dim depth = 0, asAt = -1
                        For k = i + 2 To j - 1
                            If ts(k).IsOp("(") Then depth += 1
                            If ts(k).IsOp(")") Then depth -= 1
                            If depth = 0 AndAlso ts(k).Kw("AS") Then asAt = k
                        Next
                        If asAt < 0 Then Throw New TSqlException("Incorrect syntax near 'CAST': AS expected.", 102)
                        expr = ts.GetRange(i + 2, asAt - i - 2)
                        typ = ts.GetRange(asAt + 1, j - asAt - 1)
                    Else
                        Dim parts = Lexer.SplitCommas(ts, i + 2, j)
                        If parts.Count < 2 Then Throw New TSqlException("Incorrect syntax near 'CONVERT'.", 102)
                        typ = parts(0) : expr = parts(1)
                        If parts.Count > 2 Then style = parts(2)
                    End If
                    o.AddRange(CastTo(Casts(expr), typ, style))
                    i = j + 1
                Else
                    o.Add(t)
                    i += 1
                End If
            End While
            Return o
        End Function

        Private Function CastTo(expr As List(Of Tok), typ As List(Of Tok), style As List(Of Tok)) As List(Of Tok)
            Dim name = If(typ.Count > 0, typ(0).Text.ToLowerInvariant(), "")
            Dim arg1 = If(typ.Count > 2 AndAlso typ(1).IsOp("("), typ(2).Text, Nothing)
            Dim arg2 = If(typ.Count > 4 AndAlso typ(3).IsOp(","), typ(4).Text, Nothing)
            Dim o As New List(Of Tok)
            Dim wrap = Sub(fn As String, extra As List(Of Tok))
                           o.Add(Tok.Word(fn)) : o.Add(Tok.Sym("(")) : o.AddRange(expr)
                           If extra IsNot Nothing Then o.AddRange(extra)
                           o.Add(Tok.Sym(")"))
                       End Sub
            Dim styleToks = If(style, New List(Of Tok) From {New Tok(TokKind.Num, "-1")})
            Select Case TypeMap.Family(name)
                Case "int"
                    ' SQLite's CAST AS INTEGER reads a leading number from text and gives 0 for
                    ' text with none, where SQL Server raises a conversion error; CAST('12abc' AS
                    ' int) gives 12 here.
                    o.Add(Tok.Word("CAST")) : o.Add(Tok.Sym("(")) : o.AddRange(expr) : o.Add(Tok.Word("AS")) : o.Add(Tok.Word("INTEGER")) : o.Add(Tok.Sym(")"))
                Case "bit"
                    wrap("tsql_bit", Nothing)
                Case "dec", "money", "float"
                    Dim x As New List(Of Tok)
                    If arg2 IsNot Nothing Then x.Add(Tok.Word("ROUND")) : x.Add(Tok.Sym("("))
                    ' Decimal and money values become SQLite REAL, a binary float, not SQL
                    ' Server's exact decimal, and are rounded only when the type names a scale:
                    ' CAST(2.5 AS decimal) stays 2.5 here but is 3 in SQL Server, whose default
                    ' scale is 0.
                    x.Add(Tok.Word("CAST")) : x.Add(Tok.Sym("(")) : x.AddRange(expr) : x.Add(Tok.Word("AS")) : x.Add(Tok.Word("REAL")) : x.Add(Tok.Sym(")"))
                    If arg2 IsNot Nothing Then x.Add(Tok.Sym(",")) : x.Add(New Tok(TokKind.Num, arg2)) : x.Add(Tok.Sym(")"))
                    o.AddRange(x)
                Case "date"
                    Dim extra As New List(Of Tok) From {Tok.Sym(",")}
                    extra.AddRange(styleToks) : extra.Add(Tok.Sym(",")) : extra.Add(Tok.Lit(name))
                    wrap("tsql_datetime", extra)
                Case "bin"
                    o.Add(Tok.Word("CAST")) : o.Add(Tok.Sym("(")) : o.AddRange(expr) : o.Add(Tok.Word("AS")) : o.Add(Tok.Word("BLOB")) : o.Add(Tok.Sym(")"))
                Case "str", "guid"
                    Dim n = If(arg1 Is Nothing, If(name.Contains("char"), "30", "-1"), If(arg1.Equals("max", StringComparison.OrdinalIgnoreCase), "-1", arg1))
                    Dim extra As New List(Of Tok) From {Tok.Sym(","), New Tok(TokKind.Num, n), Tok.Sym(",")}
                    extra.AddRange(styleToks)
                    wrap("tsql_str", extra)
                Case Else
                    o.Add(Tok.Sym("(")) : o.AddRange(expr) : o.Add(Tok.Sym(")"))
            End Select
            Return o
        End Function

        ' ---------------------------------------------------------------- TOP n -> LIMIT n
        Public Function Tops(src As List(Of Tok)) As List(Of Tok)
            Dim ts As New List(Of Tok)(src)
            Dim from = 0
            Do
                Dim i = ts.FindIndex(from, Function(x) x.Kw("TOP"))
                If i < 0 Then Return ts
                from = i + 1
                If i < 1 OrElse Not ts(i - 1).KwAny("SELECT", "DISTINCT", "ALL") Then Continue Do
                Dim count As List(Of Tok), topEnd As Integer
                If At(ts, i + 1).IsOp("(") Then
                    Dim j = Lexer.MatchParen(ts, i + 1)
                    count = ts.GetRange(i + 2, j - i - 2)
                    topEnd = j + 1
                Else
                    count = New List(Of Tok) From {ts(i + 1)}
                    topEnd = i + 2
                End If
                ' With PERCENT, TOP is removed and no LIMIT is added, so every row comes back;
                ' WITH TIES is dropped too, so rows tied with the last one are not added as SQL
                ' Server adds them.
                Dim percent = At(ts, topEnd).Kw("PERCENT")
                If percent Then topEnd += 1
                If At(ts, topEnd).Kw("WITH") AndAlso At(ts, topEnd + 1).Kw("TIES") Then topEnd += 2
                ts.RemoveRange(i, topEnd - i)
                If percent Then Continue Do
                Dim depth = 0, e = i
                While e < ts.Count
                    If ts(e).IsOp("(") Then depth += 1
                    If ts(e).IsOp(")") Then
                        depth -= 1
                        If depth < 0 Then Exit While
                    End If
                    If depth = 0 AndAlso ts(e).IsOp(";") Then Exit While
                    e += 1
                End While
                Dim lim As New List(Of Tok) From {Tok.Word("LIMIT")}
                lim.AddRange(count)
                ts.InsertRange(e, lim)
            Loop
        End Function

        ' ---------------------------------------------------------------- SELECT list items
        ''' <summary>The ranges (start, end exclusive) of the items in the select list of the SELECT at s.</summary>
        Public Function SelectItems(ts As List(Of Tok), s As Integer) As List(Of Integer())
            Dim items As New List(Of Integer())
            Dim i = s + 1
            While At(ts, i).KwAny("DISTINCT", "ALL") : i += 1 : End While
            If At(ts, i).Kw("TOP") Then
                i += If(At(ts, i + 1).IsOp("("), Lexer.MatchParen(ts, i + 1) - i + 1, 2)
                If At(ts, i).Kw("PERCENT") Then i += 1
            End If
            Dim st = i, depth = 0
            While i < ts.Count
                Dim t = ts(i)
                If t.IsOp("(") Then depth += 1
                If t.IsOp(")") Then
                    depth -= 1
                    If depth < 0 Then Exit While
                End If
                If depth = 0 Then
                    If t.IsOp(";") OrElse t.KwAny("FROM", "INTO", "WHERE", "GROUP", "ORDER", "HAVING", "UNION", "EXCEPT", "INTERSECT", "LIMIT") Then Exit While
                    If t.IsOp(",") Then items.Add({st, i}) : st = i + 1
                End If
                i += 1
            End While
            If i > st Then items.Add({st, i})
            Return items
        End Function

        ''' <summary>SELECT name = expr  ->  SELECT expr AS name (every SELECT, at any depth).</summary>
        Public Function Aliases(src As List(Of Tok)) As List(Of Tok)
            Dim ts As New List(Of Tok)(src)
            For s = ts.Count - 1 To 0 Step -1
                If Not ts(s).Kw("SELECT") Then Continue For
                Dim items = SelectItems(ts, s)
                For k = items.Count - 1 To 0 Step -1
                    Dim a = items(k)(0), b = items(k)(1)
                    If b - a >= 3 AndAlso (ts(a).IsName OrElse ts(a).Kind = TokKind.Str) AndAlso ts(a + 1).IsOp("=") Then
                        Dim nm = Tok.Name(ts(a).Text)
                        ts.Insert(b, nm) : ts.Insert(b, Tok.Word("AS"))
                        ts.RemoveRange(a, 2)
                    End If
                Next
            Next
            Return ts
        End Function

        ' ---------------------------------------------------------------- "+" by value type
        Private Function IsArith(item As List(Of Tok)) As Boolean
            Return item.Count = 1 AndAlso item(0).Kind = TokKind.Op AndAlso "+-*/%&|^~".Contains(item(0).Text) AndAlso item(0).Text.Length = 1
        End Function

        Private Function IsBoundary(item As List(Of Tok)) As Boolean
            If item.Count <> 1 Then Return False
            Dim t = item(0)
            Return (t.Kind = TokKind.Op AndAlso BoundaryOps.Contains(t.Text)) OrElse (t.IsName AndAlso Not t.Quoted AndAlso Boundaries.Contains(t.Text))
        End Function

        Public Function Plus(ts As List(Of Tok), a As Integer, b As Integer) As List(Of Tok)
            ' 1. items: single tokens, (groups) with their function name, CASE ... END
            Dim items As New List(Of List(Of Tok))
            Dim i = a
            While i < b
                Dim t = ts(i)
                If t.IsOp("(") Then
                    Dim j = Lexer.MatchParen(ts, i)
                    Dim g As New List(Of Tok) From {t}
                    g.AddRange(Plus(ts, i + 1, j)) : g.Add(ts(j))
                    Dim prevItem = If(items.Count > 0, items(items.Count - 1), Nothing)
                    If prevItem IsNot Nothing AndAlso prevItem.All(Function(x) x.IsName OrElse x.IsOp(".")) AndAlso Not IsBoundary(prevItem) Then
                        prevItem.AddRange(g)
                    Else
                        items.Add(g)
                    End If
                    i = j + 1
                ElseIf t.Kw("CASE") Then
                    Dim depth = 0, j = i
                    Do
                        If ts(j).Kw("CASE") Then depth += 1
                        If ts(j).Kw("END") Then depth -= 1
                        If depth = 0 Then Exit Do
                        j += 1
                        If j >= b Then Throw New TSqlException("Incorrect syntax: CASE without END.", 102)
                    Loop
                    Dim g As New List(Of Tok) From {t}
                    g.AddRange(Plus(ts, i + 1, j)) : g.Add(ts(j))
                    items.Add(g)
                    i = j + 1
                ElseIf t.IsName AndAlso Not IsBoundary(New List(Of Tok) From {t}) Then
                    ' a dotted name (a.b.c, t.*) is one item
                    Dim it As New List(Of Tok) From {t}
                    i += 1
                    While i + 1 < b AndAlso ts(i).IsOp(".") AndAlso (ts(i + 1).IsName OrElse ts(i + 1).IsOp("*"))
                        it.Add(ts(i)) : it.Add(ts(i + 1)) : i += 2
                    End While
                    items.Add(it)
                Else
                    items.Add(New List(Of Tok) From {t})
                    i += 1
                End If
            End While
            ' 2. segments between boundaries; fold "+" inside each
            Dim o As New List(Of Tok)
            Dim seg As New List(Of List(Of Tok))
            For Each it In items
                ' a name right after an operand is an alias ("max(x) + 1 total"): it ends the expression too
                Dim isAlias = it.Count = 1 AndAlso it(0).IsName AndAlso seg.Count > 0 AndAlso Not IsArith(seg(seg.Count - 1)) AndAlso Not it(0).Kw("NULL")
                If IsBoundary(it) OrElse isAlias Then
                    o.AddRange(Fold(seg)) : seg.Clear() : o.AddRange(it)
                Else
                    seg.Add(it)
                End If
            Next
            o.AddRange(Fold(seg))
            Return o
        End Function

        Private Function IsNumLit(term As List(Of Tok)) As Boolean
            Return term.Count = 1 AndAlso term(0).Kind = TokKind.Num
        End Function

        Private Function Fold(seg As List(Of List(Of Tok))) As List(Of Tok)
            Dim terms As New List(Of List(Of Tok)), ops As New List(Of String)
            Dim cur As New List(Of Tok), lastWasOp = True
            For Each it In seg
                If IsArith(it) AndAlso (it(0).Text = "+" OrElse it(0).Text = "-") AndAlso Not lastWasOp Then
                    terms.Add(cur) : ops.Add(it(0).Text) : cur = New List(Of Tok) : lastWasOp = True
                Else
                    cur.AddRange(it) : lastWasOp = IsArith(it)
                End If
            Next
            terms.Add(cur)
            If Not ops.Contains("+") Then
                Dim flat As New List(Of Tok)
                For Each it In seg : flat.AddRange(it) : Next
                Return flat
            End If
            Dim acc = terms(0)
            For k = 0 To ops.Count - 1
                Dim nx = terms(k + 1)
                Dim r As New List(Of Tok)
                If ops(k) = "+" AndAlso Not (IsNumLit(acc) AndAlso IsNumLit(nx)) Then
                    r.Add(Tok.Word("tsql_add")) : r.Add(Tok.Sym("(")) : r.AddRange(acc) : r.Add(Tok.Sym(",")) : r.AddRange(nx) : r.Add(Tok.Sym(")"))
                Else
                    r.AddRange(acc) : r.Add(Tok.Sym(ops(k))) : r.AddRange(nx)
                End If
                acc = r
            Next
            Return acc
        End Function
    End Module
End Namespace
