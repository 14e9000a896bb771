' Stands in for Microsoft SQL Server, which can't be had here: splits a T-SQL batch into statements.
' T-SQL separates statements by ";" or by nothing at all ("UPDATE ... INSERT ..."), so a statement
' ends at ";" or where a statement keyword starts outside parentheses and CASE ... END, with a few
' known exceptions (INSERT ... SELECT, UPDATE ... SET, UNION SELECT, ON DELETE). IF/ELSE, WHILE,
' BEGIN ... END and BEGIN TRY/CATCH become nodes of a small tree that the engine walks.

Namespace SqlServerStandIn

    ''' <summary>
    ''' Turns a batch's tokens into a tree of simple, block, IF/ELSE, WHILE and TRY/CATCH nodes.
    ''' ParseBatch, ParseStatement, ParseUntilEnd and Scan all advance one shared token position.
    ''' </summary>
    Friend Enum StmtKind
        Simple
        Block
        IfElse
        WhileLoop
        TryCatch
    End Enum

    Friend Class Stmt
        Public Kind As StmtKind
        Public Toks As List(Of Tok)          ' Simple: the statement; IfElse/WhileLoop: the condition
        Public Body As New List(Of Stmt)     ' Block, WhileLoop, TryCatch (the TRY part)
        Public Other As New List(Of Stmt)    ' TryCatch: the CATCH part
        Public ThenS As Stmt, ElseS As Stmt  ' IfElse
        Public Sub New(kind As StmtKind)
            Me.Kind = kind
        End Sub
    End Class

    Friend Class Parser
        Private ReadOnly ts As List(Of Tok)
        Private pos As Integer

        Friend Shared ReadOnly StartWords As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "SELECT", "INSERT", "UPDATE", "DELETE", "SET", "DECLARE", "IF", "ELSE", "BEGIN", "END", "EXEC", "EXECUTE",
            "CREATE", "ALTER", "DROP", "TRUNCATE", "PRINT", "RAISERROR", "RETURN", "WHILE", "BREAK", "CONTINUE",
            "COMMIT", "ROLLBACK", "USE", "THROW", "GRANT", "SAVE", "MERGE", "CHECKPOINT", "DBCC"}

        Public Sub New(tokens As List(Of Tok))
            ts = tokens
        End Sub

        Public Shared Function ParseBatch(sql As String) As List(Of Stmt)
            Dim p As New Parser(Lexer.Tokenize(sql))
            Dim list As New List(Of Stmt)
            Do
                p.SkipSemis()
                If p.pos >= p.ts.Count Then Exit Do
                If p.ts(p.pos).Kw("END") OrElse p.ts(p.pos).Kw("ELSE") Then
                    Throw New TSqlException("Incorrect syntax near the keyword '" & p.ts(p.pos).Text & "'.", 156)
                End If
                list.Add(p.ParseStatement())
            Loop
            Return list
        End Function

        Private Sub SkipSemis()
            While pos < ts.Count AndAlso ts(pos).IsOp(";") : pos += 1 : End While
        End Sub

        Private Function Peek(k As Integer) As Tok
            Return If(pos + k < ts.Count, ts(pos + k), New Tok(TokKind.Op, ""))
        End Function

        Private Function ParseStatement() As Stmt
            Dim t = ts(pos)
            If t.Kw("IF") OrElse t.Kw("WHILE") Then
                pos += 1
                Dim s As New Stmt(If(t.Kw("IF"), StmtKind.IfElse, StmtKind.WhileLoop))
                s.Toks = Scan(Nothing)
                If pos >= ts.Count Then Throw New TSqlException("Incorrect syntax near '" & t.Text & "': statement expected.", 102)
                Dim body = ParseStatement()
                If s.Kind = StmtKind.WhileLoop Then
                    s.Body.Add(body)
                Else
                    s.ThenS = body
                    Dim save = pos
                    SkipSemis()
                    If pos < ts.Count AndAlso ts(pos).Kw("ELSE") Then
                        pos += 1
                        s.ElseS = ParseStatement()
                    Else
                        pos = save
                    End If
                End If
                Return s
            End If
            If t.Kw("BEGIN") AndAlso Not Peek(1).KwAny("TRAN", "TRANSACTION", "DISTRIBUTED") Then
                If Peek(1).Kw("TRY") Then
                    pos += 2
                    Dim s As New Stmt(StmtKind.TryCatch)
                    s.Body = ParseUntilEnd("TRY")
                    SkipSemis()
                    If Not (Peek(0).Kw("BEGIN") AndAlso Peek(1).Kw("CATCH")) Then Throw New TSqlException("BEGIN TRY must be followed by BEGIN CATCH.", 102)
                    pos += 2
                    s.Other = ParseUntilEnd("CATCH")
                    Return s
                End If
                pos += 1
                Dim b As New Stmt(StmtKind.Block)
                b.Body = ParseUntilEnd(Nothing)
                Return b
            End If
            Dim simple As New Stmt(StmtKind.Simple)
            simple.Toks = Scan(t)
            Return simple
        End Function

        Private Function ParseUntilEnd(tag As String) As List(Of Stmt)
            Dim list As New List(Of Stmt)
            Do
                SkipSemis()
                If pos >= ts.Count Then Throw New TSqlException("Incorrect syntax: END expected.", 102)
                ' BEGIN followed directly by END gives an empty block here, while SQL Server
                ' rejects an empty BEGIN ... END as a syntax error.
                If ts(pos).Kw("END") Then
                    pos += 1
                    ' A bare END also closes BEGIN TRY or BEGIN CATCH here, because the tag is
                    ' consumed only when it is present. SQL Server requires END TRY and END CATCH.
                    If tag IsNot Nothing AndAlso Peek(0).Kw(tag) Then pos += 1
                    Return list
                End If
                If ts(pos).Kw("ELSE") Then Throw New TSqlException("Incorrect syntax near the keyword 'ELSE'.", 156)
                list.Add(ParseStatement())
            Loop
        End Function

        ''' <summary>Scans one simple statement starting with keyword k (or an IF/WHILE condition when k is
        ''' Nothing) and returns its tokens, without the ending ";".</summary>
        Private Function Scan(k As Tok) As List(Of Tok)
            Dim st = pos
            If k IsNot Nothing Then
                ' CREATE PROCEDURE/VIEW/FUNCTION/TRIGGER takes the rest of the batch, as in SQL Server.
                Dim w = If(Peek(1).Kw("OR"), Peek(3), Peek(1))
                ' This branch is taken wherever the statement sits in the batch. SQL Server raises
                ' an error unless CREATE PROCEDURE, VIEW, FUNCTION or TRIGGER is the first
                ' statement of its batch.
                If k.KwAny("CREATE", "ALTER") AndAlso w.KwAny("PROCEDURE", "PROC", "VIEW", "FUNCTION", "TRIGGER") Then
                    pos = ts.Count
                    Return ts.GetRange(st, pos - st)
                End If
                pos += 1
            End If
            Dim depth = 0, caseDepth = 0
            Dim sawSet = False, sawValues = False, sawSelect = False
            While pos < ts.Count
                Dim t = ts(pos)
                If depth = 0 Then
                    If t.IsOp(";") Then
                        Dim r = ts.GetRange(st, pos - st)
                        pos += 1
                        Return r
                    End If
                    If t.Kind = TokKind.Ident AndAlso Not t.Quoted Then
                        If t.Kw("CASE") Then
                            caseDepth += 1
                        ElseIf t.Kw("END") Then
                            If caseDepth = 0 Then Exit While
                            caseDepth -= 1
                        ElseIf t.Kw("ELSE") Then
                            If caseDepth = 0 Then Exit While
                        ElseIf caseDepth = 0 AndAlso StartWords.Contains(t.Text) AndAlso pos > st Then
                            Dim prev = ts(pos - 1)
                            Dim allowed = False
                            If k Is Nothing Then
                                allowed = False
                            ElseIf prev.KwAny("UNION", "ALL", "EXCEPT", "INTERSECT") AndAlso t.Kw("SELECT") Then
                                allowed = True
                            ElseIf (prev.Kw("ON") OrElse prev.Kw("FOR")) AndAlso t.KwAny("DELETE", "UPDATE", "INSERT") Then
                                allowed = True     ' ON DELETE CASCADE, FOR UPDATE
                            ElseIf k.Kw("INSERT") AndAlso t.KwAny("SELECT", "EXEC", "EXECUTE") AndAlso Not sawValues AndAlso Not sawSelect Then
                                allowed = True : sawSelect = True
                            ElseIf k.Kw("UPDATE") AndAlso t.Kw("SET") AndAlso Not sawSet Then
                                allowed = True : sawSet = True
                            ElseIf k.Kw("BEGIN") AndAlso prev Is k Then
                                allowed = True
                            End If
                            If Not allowed Then Exit While
                        ElseIf t.Kw("VALUES") Then
                            sawValues = True
                        End If
                    End If
                End If
                If t.IsOp("(") Then depth += 1
                If t.IsOp(")") Then depth -= 1
                pos += 1
            End While
            Return ts.GetRange(st, pos - st)
        End Function
    End Class
End Namespace
