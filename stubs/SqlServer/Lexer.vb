' Stands in for Microsoft SQL Server, which can't be had here: the T-SQL tokenizer.
' It respects string literals (N'..' included), [bracketed] and "quoted" names and comments,
' and splits a script into batches on GO lines.
Imports System.Text
Imports System.Text.RegularExpressions

Namespace SqlServerStandIn

    Friend Enum TokKind
        Ident   ' a name or keyword; Quoted when it was [bracketed] or "quoted"
        Var     ' @name or @@name (kept lower-case: T-SQL variable names ignore case)
        Str     ' a string literal; Text holds its value
        Num     ' a number, or a 0x.. binary literal
        Op      ' punctuation and operators
    End Enum

    Friend Class Tok
        Public Kind As TokKind
        Public Text As String
        Public Quoted As Boolean

        Public Sub New(kind As TokKind, text As String, Optional quoted As Boolean = False)
            Me.Kind = kind : Me.Text = text : Me.Quoted = quoted
        End Sub

        ''' <summary>True for the unquoted word w (any case).</summary>
        Public Function Kw(w As String) As Boolean
            Return Kind = TokKind.Ident AndAlso Not Quoted AndAlso String.Equals(Text, w, StringComparison.OrdinalIgnoreCase)
        End Function

        Public Function KwAny(ParamArray ws As String()) As Boolean
            For Each w In ws
                If Kw(w) Then Return True
            Next
            Return False
        End Function

        Public Function IsOp(s As String) As Boolean
            Return Kind = TokKind.Op AndAlso Text = s
        End Function

        Public ReadOnly Property IsName As Boolean
            Get
                Return Kind = TokKind.Ident
            End Get
        End Property

        ''' <summary>The token as SQLite text.</summary>
        Public Function Render() As String
            Select Case Kind
                Case TokKind.Ident
                    Return If(Quoted, """" & Text.Replace("""", """""") & """", Text)
                Case TokKind.Str
                    Return "'" & Text.Replace("'", "''") & "'"
                Case TokKind.Num
                    If Text.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then Return "X'" & Text.Substring(2) & "'"
                    Return Text
                Case Else
                    Return Text
            End Select
        End Function

        Public Overrides Function ToString() As String
            Return Render()
        End Function

        Public Shared Function Word(w As String) As Tok
            Return New Tok(TokKind.Ident, w)
        End Function
        Public Shared Function Sym(s As String) As Tok
            Return New Tok(TokKind.Op, s)
        End Function
        Public Shared Function Lit(s As String) As Tok
            Return New Tok(TokKind.Str, s)
        End Function
        Public Shared Function Name(s As String) As Tok
            Return New Tok(TokKind.Ident, s, True)
        End Function
    End Class

    Friend Module Lexer

        ''' <summary>Splits a script into batches on lines holding only GO (any case).</summary>
        Public Function SplitBatches(script As String) As List(Of String)
            Dim result As New List(Of String)
            Dim sb As New StringBuilder
            For Each line In script.Replace(vbCrLf, vbLf).Split(ControlChars.Lf)
                ' A GO line with a repeat count, such as "GO 5", does not match here and stays in
                ' the batch text. sqlcmd and SQL Server Management Studio instead run the batch
                ' that many times.
                If Regex.IsMatch(line, "^\s*go\s*(--.*)?$", RegexOptions.IgnoreCase) Then
                    If sb.ToString().Trim() <> "" Then result.Add(sb.ToString())
                    sb.Clear()
                Else
                    sb.Append(line).Append(ControlChars.Lf)
                End If
            Next
            If sb.ToString().Trim() <> "" Then result.Add(sb.ToString())
            Return result
        End Function

        Private Function IsWordChar(c As Char) As Boolean
            Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "$"c OrElse c = "#"c OrElse c = "@"c
        End Function

        Public Function Tokenize(sql As String) As List(Of Tok)
            Dim ts As New List(Of Tok)
            Dim i = 0, n = sql.Length
            While i < n
                Dim c = sql(i)
                Dim nx As Char = If(i + 1 < n, sql(i + 1), ChrW(0))
                If Char.IsWhiteSpace(c) Then
                    i += 1
                ElseIf c = "-"c AndAlso nx = "-"c Then
                    While i < n AndAlso sql(i) <> ControlChars.Lf : i += 1 : End While
                ElseIf c = "/"c AndAlso nx = "*"c Then
                    Dim depth = 0
                    Do
                        If i + 1 < n AndAlso sql(i) = "/"c AndAlso sql(i + 1) = "*"c Then
                            depth += 1 : i += 2
                        ElseIf i + 1 < n AndAlso sql(i) = "*"c AndAlso sql(i + 1) = "/"c Then
                            depth -= 1 : i += 2
                        Else
                            i += 1
                        End If
                    Loop While depth > 0 AndAlso i < n
                ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso nx = "'"c) Then
                    If c <> "'"c Then i += 1
                    Dim sb As New StringBuilder
                    i += 1
                    Do
                        If i >= n Then Throw New TSqlException("Unclosed quotation mark after the character string '" & sb.ToString() & "'.", 105)
                        If sql(i) = "'"c Then
                            If i + 1 < n AndAlso sql(i + 1) = "'"c Then
                                sb.Append("'"c) : i += 2
                            Else
                                i += 1 : Exit Do
                            End If
                        Else
                            sb.Append(sql(i)) : i += 1
                        End If
                    Loop
                    ts.Add(New Tok(TokKind.Str, sb.ToString()))
                ElseIf c = "["c OrElse c = """"c Then
                    Dim close As Char = If(c = "["c, "]"c, """"c)
                    Dim sb As New StringBuilder
                    i += 1
                    Do
                        If i >= n Then Throw New TSqlException("Unclosed quoted name: " & sb.ToString(), 105)
                        If sql(i) = close Then
                            If i + 1 < n AndAlso sql(i + 1) = close Then
                                sb.Append(close) : i += 2
                            Else
                                i += 1 : Exit Do
                            End If
                        Else
                            sb.Append(sql(i)) : i += 1
                        End If
                    Loop
                    ts.Add(New Tok(TokKind.Ident, sb.ToString(), True))
                ElseIf c = "@"c Then
                    Dim st = i
                    i += 1
                    If i < n AndAlso sql(i) = "@"c Then i += 1
                    While i < n AndAlso IsWordChar(sql(i)) : i += 1 : End While
                    ts.Add(New Tok(TokKind.Var, sql.Substring(st, i - st).ToLowerInvariant()))
                ElseIf c = "0"c AndAlso (nx = "x"c OrElse nx = "X"c) Then
                    Dim st = i
                    i += 2
                    While i < n AndAlso Uri.IsHexDigit(sql(i)) : i += 1 : End While
                    ts.Add(New Tok(TokKind.Num, sql.Substring(st, i - st)))
                ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso Char.IsDigit(nx)) Then
                    Dim st = i
                    While i < n AndAlso (Char.IsDigit(sql(i)) OrElse sql(i) = "."c) : i += 1 : End While
                    If i < n AndAlso (sql(i) = "e"c OrElse sql(i) = "E"c) AndAlso i + 1 < n AndAlso
                       (Char.IsDigit(sql(i + 1)) OrElse ((sql(i + 1) = "-"c OrElse sql(i + 1) = "+"c) AndAlso i + 2 < n AndAlso Char.IsDigit(sql(i + 2)))) Then
                        i += 2
                        While i < n AndAlso Char.IsDigit(sql(i)) : i += 1 : End While
                    End If
                    ts.Add(New Tok(TokKind.Num, sql.Substring(st, i - st)))
                ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c Then
                    Dim st = i
                    While i < n AndAlso IsWordChar(sql(i)) : i += 1 : End While
                    ts.Add(New Tok(TokKind.Ident, sql.Substring(st, i - st)))
                Else
                    Dim two = If(i + 1 < n, sql.Substring(i, 2), "")
                    If two = "<=" OrElse two = ">=" OrElse two = "<>" OrElse two = "!=" OrElse two = "!<" OrElse two = "!>" OrElse
                       two = "||" OrElse two = "+=" OrElse two = "-=" OrElse two = "*=" OrElse two = "/=" Then
                        ts.Add(New Tok(TokKind.Op, two)) : i += 2
                    Else
                        ts.Add(New Tok(TokKind.Op, c.ToString())) : i += 1
                    End If
                End If
            End While
            Return ts
        End Function

        ''' <summary>Index of the ")" matching the "(" at i (or the last index when unmatched).</summary>
        Public Function MatchParen(ts As List(Of Tok), i As Integer) As Integer
            Dim depth = 0
            For j = i To ts.Count - 1
                If ts(j).IsOp("(") Then
                    depth += 1
                ElseIf ts(j).IsOp(")") Then
                    depth -= 1
                    If depth = 0 Then Return j
                End If
            Next
            Throw New TSqlException("Incorrect syntax: missing ')'.", 102)
        End Function

        ''' <summary>Splits ts(a..b-1) at commas that are outside parentheses.</summary>
        Public Function SplitCommas(ts As List(Of Tok), a As Integer, b As Integer) As List(Of List(Of Tok))
            Dim parts As New List(Of List(Of Tok))
            Dim cur As New List(Of Tok)
            Dim depth = 0
            For j = a To b - 1
                Dim t = ts(j)
                If t.IsOp("(") Then depth += 1
                If t.IsOp(")") Then depth -= 1
                If depth = 0 AndAlso t.IsOp(",") Then
                    parts.Add(cur) : cur = New List(Of Tok)
                Else
                    cur.Add(t)
                End If
            Next
            If cur.Count > 0 OrElse parts.Count > 0 Then parts.Add(cur)
            Return parts
        End Function

        ''' <summary>Tokens as SQLite text.</summary>
        Public Function Render(ts As IEnumerable(Of Tok)) As String
            Return String.Join(" ", ts.Select(Function(t) t.Render()))
        End Function

        ''' <summary>Tokens as T-SQL text again (kept for procedure bodies; re-tokenizes to the same tokens).</summary>
        Public Function RenderTsql(ts As IEnumerable(Of Tok)) As String
            Return String.Join(" ", ts.Select(Function(t) If(t.Kind = TokKind.Num, t.Text, t.Render())))
        End Function

        ''' <summary>Tokens joined without spaces, for type names such as decimal(18,2).</summary>
        Public Function Plain(ts As IEnumerable(Of Tok)) As String
            Return String.Join("", ts.Select(Function(t) t.Text))
        End Function
    End Module

    ''' <summary>An error that goes back to the client as a T-SQL error (SqlException there).</summary>
    Public Class TSqlException
        Inherits Exception
        Public ReadOnly Number As Integer
        Public ReadOnly Severity As Integer
        Public Sub New(message As String, Optional number As Integer = 50000, Optional severity As Integer = 16)
            MyBase.New(message)
            Me.Number = number : Me.Severity = severity
        End Sub
    End Class
End Namespace
