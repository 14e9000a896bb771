' Stands in for Microsoft SQL Server, which can't be had here: the T-SQL functions SQLite lacks,
' registered as SQLite functions (Mono.Data.Sqlite SqliteFunction), and the catalogue of objects
' (tables, views, procedures) behind OBJECT_ID, sysobjects, sys.tables and INFORMATION_SCHEMA.
Imports System.Globalization
Imports System.Text
Imports Mono.Data.Sqlite

Namespace SqlServerStandIn

    ''' <summary>Names of one database's objects, kept in memory so that functions can answer without a query.</summary>
    Friend Class CatalogData
        Private ReadOnly sync As New Object
        Private names As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)   ' name -> U, V or P
        Private byId As New Dictionary(Of Long, String)
        Public DatabaseName As String = "master"

        Public Sub Refresh(cn As SqliteConnection)
            Dim n As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Using cmd As New SqliteCommand("SELECT name, type FROM sqlite_master WHERE type IN ('table','view') UNION ALL SELECT name, 'proc' FROM __procs", cn)
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        Dim nm = r.GetString(0)
                        If nm.StartsWith("sqlite_") OrElse nm.StartsWith("__") Then Continue While
                        n(nm) = If(r.GetString(1) = "table", "U", If(r.GetString(1) = "view", "V", "P"))
                    End While
                End Using
            End Using
            SyncLock sync
                names = n
                byId = n.Keys.ToDictionary(Function(k) Catalog.IdOf(k), Function(k) k)
            End SyncLock
        End Sub

        Public Function TypeOfObject(name As String) As String
            SyncLock sync
                Dim t As String = Nothing
                Return If(names.TryGetValue(Catalog.BareName(name), t), t, Nothing)
            End SyncLock
        End Function

        Public Function NameOfId(id As Long) As String
            SyncLock sync
                Dim n As String = Nothing
                Return If(byId.TryGetValue(id, n), n, Nothing)
            End SyncLock
        End Function
    End Class

    ''' <summary>The catalogue of the database the current session works on (Engine.Current).</summary>
    Friend Module Catalog
        Private ReadOnly Empty As New CatalogData

        Private Function Cur() As CatalogData
            Dim e = Engine.Current
            Return If(e Is Nothing, Empty, e.Cat)
        End Function

        ''' <summary>A stable object id made from the name (SQL Server's ids are arbitrary numbers too).</summary>
        Public Function IdOf(name As String) As Long
            Dim h As UInteger = 2166136261UI
            For Each ch In name.ToLowerInvariant()
                h = CUInt((CULng(h Xor CUInt(AscW(ch))) * 16777619UL) And &HFFFFFFFFUL)
            Next
            Return CLng(h And &H7FFFFFFFUI) + 1000
        End Function

        ''' <summary>"dbo.[x]" -> "x"</summary>
        Public Function BareName(name As String) As String
            Dim parts = name.Split("."c)
            ' Any schema or database prefix is dropped, so 'other.t' finds t. SQL Server's
            ' OBJECT_ID returns NULL when the named schema does not hold the object.
            Return parts(parts.Length - 1).Trim().TrimStart("["c).TrimEnd("]"c).Trim(""""c)
        End Function

        Public Sub Refresh(cn As SqliteConnection)
            Cur().Refresh(cn)
        End Sub
        Public Function HasObject(name As String) As Boolean
            Return Cur().TypeOfObject(name) IsNot Nothing
        End Function
        Public Function TypeOfObject(name As String) As String
            Return Cur().TypeOfObject(name)
        End Function
        Public Function NameOfId(id As Long) As String
            Return Cur().NameOfId(id)
        End Function
        Public Function DatabaseName() As String
            Return Cur().DatabaseName
        End Function

        ''' <summary>The catalogue views; made TEMP on each SQLite connection so they never show as tables.</summary>
        Public ReadOnly ViewsSql As String() = {
            "CREATE TEMP VIEW IF NOT EXISTS sys_objects AS SELECT name, tsql_objid(name) AS object_id, tsql_objid(name) AS id, " &
                "CASE type WHEN 'table' THEN 'U' ELSE 'V' END AS type, CASE type WHEN 'table' THEN 'U' ELSE 'V' END AS xtype, " &
                "CASE type WHEN 'table' THEN 'USER_TABLE' ELSE 'VIEW' END AS type_desc, 1 AS schema_id, 1 AS uid, 0 AS parent_obj, 0 AS parent_object_id, 0 AS is_ms_shipped " &
                "FROM main.sqlite_master WHERE type IN ('table','view') AND name NOT LIKE 'sqlite!_%' ESCAPE '!' AND name NOT LIKE '!_!_%' ESCAPE '!' " &
                "UNION ALL SELECT name, tsql_objid(name), tsql_objid(name), 'P', 'P', 'SQL_STORED_PROCEDURE', 1, 1, 0, 0, 0 FROM main.__procs",
            "CREATE TEMP VIEW IF NOT EXISTS sys_tables AS SELECT name, object_id, schema_id, 'U' AS type, 'USER_TABLE' AS type_desc, 0 AS is_ms_shipped FROM sys_objects WHERE type = 'U'",
            "CREATE TEMP VIEW IF NOT EXISTS sys_views AS SELECT name, object_id, schema_id, 'V' AS type FROM sys_objects WHERE type = 'V'",
            "CREATE TEMP VIEW IF NOT EXISTS sys_procedures AS SELECT name, object_id, schema_id, 'P' AS type FROM sys_objects WHERE type = 'P'",
            "CREATE TEMP VIEW IF NOT EXISTS sys_schemas AS SELECT 'dbo' AS name, 1 AS schema_id",
            "CREATE TEMP VIEW IF NOT EXISTS info_tables AS SELECT tsql_db_name() AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, name AS TABLE_NAME, " &
                "CASE type WHEN 'U' THEN 'BASE TABLE' ELSE 'VIEW' END AS TABLE_TYPE FROM sys_objects WHERE type IN ('U','V')",
            "CREATE TEMP VIEW IF NOT EXISTS info_routines AS SELECT tsql_db_name() AS ROUTINE_CATALOG, 'dbo' AS ROUTINE_SCHEMA, name AS ROUTINE_NAME, 'PROCEDURE' AS ROUTINE_TYPE, body AS ROUTINE_DEFINITION FROM main.__procs",
            "CREATE TEMP VIEW IF NOT EXISTS info_columns AS SELECT tsql_db_name() AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, o.name AS TABLE_NAME, p.name AS COLUMN_NAME, " &
                "p.cid + 1 AS ORDINAL_POSITION, p.dflt_value AS COLUMN_DEFAULT, CASE WHEN p.""notnull"" OR p.pk THEN 'NO' ELSE 'YES' END AS IS_NULLABLE, " &
                "tsql_type_base(p.type) AS DATA_TYPE, tsql_type_len(p.type) AS CHARACTER_MAXIMUM_LENGTH, tsql_type_prec(p.type) AS NUMERIC_PRECISION, " &
                "tsql_type_scale(p.type) AS NUMERIC_SCALE FROM sys_objects o JOIN pragma_table_info(o.name) p WHERE o.type IN ('U','V')",
            "CREATE TEMP VIEW IF NOT EXISTS sys_columns AS SELECT o.object_id, p.name, p.cid + 1 AS column_id, tsql_type_len(p.type) AS max_length, " &
                "CASE WHEN p.""notnull"" THEN 0 ELSE 1 END AS is_nullable, CASE WHEN p.pk AND lower(p.type) = 'integer' THEN 1 ELSE 0 END AS is_identity, " &
                "tsql_type_base(p.type) AS type_name FROM sys_objects o JOIN pragma_table_info(o.name) p WHERE o.type IN ('U','V')",
            "CREATE TEMP VIEW IF NOT EXISTS sys_syscolumns AS SELECT object_id AS id, name, column_id AS colid, max_length AS length FROM sys_columns"}
    End Module

    ''' <summary>The T-SQL semantics behind the registered functions.</summary>
    Friend Module Fn
        Public Function IsNull(v As Object) As Boolean
            Return v Is Nothing OrElse TypeOf v Is DBNull
        End Function

        Public Function ToText(v As Object) As String
            If TypeOf v Is Double Then
                Dim d = CDbl(v)
                If d = Math.Truncate(d) AndAlso Math.Abs(d) < 1.0E+15 Then Return d.ToString("0", TypeMap.Inv)
                Return d.ToString("R", TypeMap.Inv)
            End If
            If TypeOf v Is Byte() Then Return Encoding.UTF8.GetString(CType(v, Byte()))
            Return Convert.ToString(v, TypeMap.Inv)
        End Function

        Public Function IsNum(v As Object) As Boolean
            Return TypeOf v Is Long OrElse TypeOf v Is Double OrElse TypeOf v Is Integer OrElse TypeOf v Is Decimal
        End Function

        Public Function TryNum(v As Object, ByRef d As Double) As Boolean
            If IsNum(v) Then d = Convert.ToDouble(v) : Return True
            Return TypeOf v Is String AndAlso Double.TryParse(CStr(v).Trim(), NumberStyles.Float, TypeMap.Inv, d) AndAlso CStr(v).Trim() <> ""
        End Function

        Public Function ToDate(v As Object, ByRef d As Date) As Boolean
            If IsNull(v) Then Return False
            If IsNum(v) Then d = New Date(1900, 1, 1).AddDays(Convert.ToDouble(v)) : Return True
            Return TypeMap.ParseDate(ToText(v), d)
        End Function

        Public Function Fmt(d As Date) As String
            Return d.ToString(TypeMap.DateFormat, TypeMap.Inv)
        End Function

        Private Function LooksLikeDate(v As Object) As Boolean
            Return TypeOf v Is String AndAlso Text.RegularExpressions.Regex.IsMatch(CStr(v), "^\d{4}-\d{2}-\d{2}( |T|$)")
        End Function

        ''' <summary>T-SQL "+": numbers add, strings join, a date plus a number adds days.</summary>
        Public Function Add(a As Object, b As Object) As Object
            If IsNull(a) OrElse IsNull(b) Then Return DBNull.Value
            If TypeOf a Is Byte() AndAlso TypeOf b Is Byte() Then Return CType(a, Byte()).Concat(CType(b, Byte())).ToArray()
            If IsNum(a) AndAlso IsNum(b) Then
                If TypeOf a Is Long AndAlso TypeOf b Is Long Then Return CLng(a) + CLng(b)
                Return Convert.ToDouble(a) + Convert.ToDouble(b)
            End If
            Dim d As Date
            ' A text that looks like yyyy-mm-dd plus a number adds days and returns text here. In
            ' SQL Server only a datetime value does this; varchar plus int tries to convert the
            ' text to int.
            If LooksLikeDate(a) AndAlso IsNum(b) AndAlso ToDate(a, d) Then Return Fmt(d.AddDays(Convert.ToDouble(b)))
            If LooksLikeDate(b) AndAlso IsNum(a) AndAlso ToDate(b, d) Then Return Fmt(d.AddDays(Convert.ToDouble(a)))
            Dim x, y As Double
            If (IsNum(a) OrElse IsNum(b)) AndAlso TryNum(a, x) AndAlso TryNum(b, y) Then
                If TypeOf a Is Long OrElse TypeOf b Is Long Then
                    If x = Math.Truncate(x) AndAlso y = Math.Truncate(y) Then Return CLng(x) + CLng(y)
                End If
                Return x + y
            End If
            ' A non-numeric text added to a number is concatenated here, where SQL Server raises a
            ' conversion error.
            Return ToText(a) & ToText(b)
        End Function

        Private Function Part(p As String) As String
            Select Case p.ToLowerInvariant()
                Case "yy", "yyyy", "year" : Return "year"
                Case "qq", "q", "quarter" : Return "quarter"
                Case "mm", "m", "month" : Return "month"
                Case "dy", "y", "dayofyear" : Return "dayofyear"
                Case "dd", "d", "day" : Return "day"
                Case "wk", "ww", "week" : Return "week"
                Case "dw", "w", "weekday" : Return "weekday"
                Case "hh", "hour" : Return "hour"
                Case "mi", "n", "minute" : Return "minute"
                Case "ss", "s", "second" : Return "second"
                Case "ms", "millisecond" : Return "millisecond"
                Case Else : Return p.ToLowerInvariant()
            End Select
        End Function

        Public Function DateAdd(p As Object, n As Object, v As Object) As Object
            Dim d As Date
            If IsNull(n) OrElse Not ToDate(v, d) Then Return DBNull.Value
            ' CInt rounds, with halves going to even, so DATEADD(day, 1.5, d) adds 2 days here.
            ' SQL Server truncates a fractional number and adds 1.
            Dim k = Convert.ToDouble(n, TypeMap.Inv)
            Select Case Part(ToText(p))
                Case "year" : d = d.AddYears(CInt(k))
                Case "quarter" : d = d.AddMonths(CInt(k) * 3)
                Case "month" : d = d.AddMonths(CInt(k))
                Case "week" : d = d.AddDays(7 * CInt(k))
                Case "hour" : d = d.AddHours(CInt(k))
                Case "minute" : d = d.AddMinutes(CInt(k))
                Case "second" : d = d.AddSeconds(CInt(k))
                Case "millisecond" : d = d.AddMilliseconds(CInt(k))
                Case Else : d = d.AddDays(CInt(k))
            End Select
            Return Fmt(d)
        End Function

        Public Function DateDiff(p As Object, a As Object, b As Object) As Object
            Dim x, y As Date
            If Not ToDate(a, x) OrElse Not ToDate(b, y) Then Return DBNull.Value
            Select Case Part(ToText(p))
                Case "year" : Return CLng(y.Year - x.Year)
                Case "quarter" : Return CLng((y.Year - x.Year) * 4 + ((y.Month - 1) \ 3 - (x.Month - 1) \ 3))
                Case "month" : Return CLng((y.Year - x.Year) * 12 + y.Month - x.Month)
                Case "week" : Return CLng(Math.Floor((y.Date.AddDays(-CInt(y.DayOfWeek)) - x.Date.AddDays(-CInt(x.DayOfWeek))).TotalDays / 7))
                Case "hour" : Return CLng((Trunc(y, 36000000000L) - Trunc(x, 36000000000L)) / 36000000000L)
                Case "minute" : Return CLng((Trunc(y, 600000000L) - Trunc(x, 600000000L)) / 600000000L)
                Case "second" : Return CLng((Trunc(y, 10000000L) - Trunc(x, 10000000L)) / 10000000L)
                Case "millisecond" : Return CLng((Trunc(y, 10000L) - Trunc(x, 10000L)) / 10000L)
                Case Else : Return CLng((y.Date - x.Date).TotalDays)
            End Select
        End Function

        Private Function Trunc(d As Date, unit As Long) As Long
            Return d.Ticks - d.Ticks Mod unit
        End Function

        Public Function DatePart(p As Object, v As Object, asName As Boolean) As Object
            Dim d As Date
            If Not ToDate(v, d) Then Return DBNull.Value
            Dim pp = Part(ToText(p))
            If asName AndAlso pp = "month" Then Return d.ToString("MMMM", TypeMap.Inv)
            If asName AndAlso pp = "weekday" Then Return d.ToString("dddd", TypeMap.Inv)
            Dim r As Long
            Select Case pp
                Case "year" : r = d.Year
                Case "quarter" : r = (d.Month - 1) \ 3 + 1
                Case "month" : r = d.Month
                Case "dayofyear" : r = d.DayOfYear
                Case "week" : r = CultureInfo.InvariantCulture.Calendar.GetWeekOfYear(d, CalendarWeekRule.FirstDay, DayOfWeek.Sunday)
                Case "weekday" : r = CInt(d.DayOfWeek) + 1
                Case "hour" : r = d.Hour
                Case "minute" : r = d.Minute
                Case "second" : r = d.Second
                Case "millisecond" : r = d.Millisecond
                Case Else : r = d.Day
            End Select
            If asName Then Return r.ToString(TypeMap.Inv)
            Return r
        End Function

        ''' <summary>CONVERT(varchar(n), x, style) / CAST(x AS varchar(n)).</summary>
        Public Function ToStr(v As Object, n As Object, style As Object) As Object
            If IsNull(v) Then Return DBNull.Value
            Dim st = If(IsNull(style), -1, CInt(Convert.ToDouble(style)))
            Dim r As String
            Dim d As Date
            If st >= 0 AndAlso TypeOf v Is String AndAlso LooksLikeDate(v) AndAlso ToDate(v, d) Then
                Select Case st Mod 100
                    Case 1 : r = d.ToString(If(st >= 100, "MM/dd/yyyy", "MM/dd/yy"), TypeMap.Inv)
                    Case 2 : r = d.ToString(If(st >= 100, "yyyy.MM.dd", "yy.MM.dd"), TypeMap.Inv)
                    Case 3 : r = d.ToString(If(st >= 100, "dd/MM/yyyy", "dd/MM/yy"), TypeMap.Inv)
                    Case 4 : r = d.ToString(If(st >= 100, "dd.MM.yyyy", "dd.MM.yy"), TypeMap.Inv)
                    Case 5 : r = d.ToString(If(st >= 100, "dd-MM-yyyy", "dd-MM-yy"), TypeMap.Inv)
                    ' Style 14 gives no milliseconds here. SQL Server's style 14 and 114 append
                    ' them, as hh:mi:ss:mmm.
                    Case 8, 14, 24 : r = d.ToString("HH:mm:ss", TypeMap.Inv)
                    Case 10 : r = d.ToString(If(st >= 100, "MM-dd-yyyy", "MM-dd-yy"), TypeMap.Inv)
                    Case 11 : r = d.ToString(If(st >= 100, "yyyy/MM/dd", "yy/MM/dd"), TypeMap.Inv)
                    Case 12 : r = d.ToString(If(st >= 100, "yyyyMMdd", "yyMMdd"), TypeMap.Inv)
                    Case 20 : r = d.ToString("yyyy-MM-dd HH:mm:ss", TypeMap.Inv)
                    Case 21 : r = Fmt(d)
                    Case 23 : r = d.ToString("yyyy-MM-dd", TypeMap.Inv)
                    Case 26 : r = d.ToString("yyyy-MM-ddTHH:mm:ss.fff", TypeMap.Inv)
                    Case Else : r = d.ToString("MMM d yyyy h:mmtt", TypeMap.Inv)
                End Select
            Else
                r = ToText(v)
            End If
            ' A NULL length means no cut. SQL Server's CAST or CONVERT to varchar without a length
            ' cuts the result to 30 characters.
            Dim len = If(IsNull(n), -1, CInt(Convert.ToDouble(n)))
            If len >= 0 AndAlso r.Length > len Then r = r.Substring(0, len)
            Return r
        End Function

        Public Function ToDateTime(v As Object, style As Object, typeName As Object) As Object
            If IsNull(v) Then Return DBNull.Value
            Dim d As Date
            Dim st = If(IsNull(style), -1, CInt(Convert.ToDouble(style)))
            Dim s = ToText(v).Trim()
            Dim ok = False
            If st Mod 100 = 3 OrElse st Mod 100 = 4 OrElse st Mod 100 = 5 Then
                ok = Date.TryParseExact(s, {"dd/MM/yyyy", "dd.MM.yyyy", "dd-MM-yyyy", "dd/MM/yy", "dd/MM/yyyy HH:mm:ss"}, TypeMap.Inv, DateTimeStyles.None, d)
            End If
            If Not ok Then ok = ToDate(v, d)
            If Not ok Then Throw New ArgumentException("Conversion failed when converting date and/or time from character string.")
            If ToText(typeName).ToLowerInvariant() = "date" Then d = d.Date
            Return Fmt(d)
        End Function

        Public Function ParseName(v As Object, p As Object) As Object
            If IsNull(v) OrElse IsNull(p) Then Return DBNull.Value
            Dim parts = ToText(v).Split("."c).Select(Function(x) x.Trim().TrimStart("["c).TrimEnd("]"c)).Reverse().ToArray()
            ' Any number of dot-separated parts is accepted here. SQL Server's PARSENAME returns
            ' NULL for a name of more than four parts.
            Dim k = CInt(Convert.ToDouble(p)) - 1
            Return If(k >= 0 AndAlso k < parts.Length AndAlso parts(k) <> "", CObj(parts(k)), DBNull.Value)
        End Function

        Public Function ObjectId(v As Object, type As Object) As Object
            If IsNull(v) Then Return DBNull.Value
            Dim t = Catalog.TypeOfObject(ToText(v))
            If t Is Nothing Then Return DBNull.Value
            If Not IsNull(type) AndAlso ToText(type).Trim().ToUpperInvariant() <> t Then Return DBNull.Value
            Return Catalog.IdOf(Catalog.BareName(ToText(v)))
        End Function

        Public Function ObjectProperty(id As Object, prop As Object) As Object
            If IsNull(id) Then Return DBNull.Value
            Dim n = Catalog.NameOfId(CLng(Convert.ToDouble(id)))
            If n Is Nothing Then Return DBNull.Value
            Dim t = Catalog.TypeOfObject(n)
            Select Case ToText(prop).ToLowerInvariant()
                Case "isusertable", "istable" : Return If(t = "U", 1L, 0L)
                Case "isprocedure" : Return If(t = "P", 1L, 0L)
                Case "isview" : Return If(t = "V", 1L, 0L)
                ' An unknown property name gives 0 here, where SQL Server's OBJECTPROPERTY returns
                ' NULL.
                Case Else : Return 0L
            End Select
        End Function

        Public Function TypeBase(t As Object) As Object
            Dim typeText = ToText(t).ToLowerInvariant().Trim()
            Dim p = typeText.IndexOf("("c)
            Return If(p >= 0, typeText.Substring(0, p).Trim(), If(typeText = "", "sql_variant", typeText))
        End Function

        Public Function TypeArg(t As Object, k As Integer) As Object
            Dim typeText = ToText(t)
            Dim p = typeText.IndexOf("("c)
            If p < 0 Then
                Dim f = TypeMap.Family(typeText)
                If k = 0 AndAlso (ToText(TypeBase(t)).EndsWith("text") OrElse ToText(TypeBase(t)).EndsWith("varchar")) Then Return -1L
                If k = 0 AndAlso f = "int" Then Return DBNull.Value
                Return DBNull.Value
            End If
            Dim args = typeText.Substring(p + 1).TrimEnd(")"c, " "c).Split(","c)
            Dim n As Long
            If k < args.Length AndAlso Long.TryParse(args(k).Trim(), n) Then Return n
            If k < args.Length AndAlso args(k).Trim().ToLowerInvariant() = "max" Then Return -1L
            Return DBNull.Value
        End Function
    End Module

    ' ---------------------------------------------------------------- the registered functions
    ' Mono.Data.Sqlite wants one class per function, named by its attribute; they all run Invoke below,
    ' which picks the body by that name. Any exception becomes NULL: it must not cross SQLite's callback.
    Friend MustInherit Class TsqlFunction
        Inherits SqliteFunction
        Private ReadOnly name As String = CType(Attribute.GetCustomAttribute(Me.GetType(), GetType(SqliteFunctionAttribute)), SqliteFunctionAttribute).Name

        Public Overrides Function Invoke(args As Object()) As Object
            Try
                Dim r = Run(name, args)
                If TypeOf r Is Integer Then Return CLng(r)
                If TypeOf r Is Boolean Then Return If(CBool(r), 1L, 0L)
                Return r
            Catch ex As Exception
                ' Every exception, including a failed date conversion from ToDateTime, becomes
                ' NULL here. SQL Server raises the error and stops the statement.
                Return DBNull.Value
            End Try
        End Function

        Private Shared Function Arg(a As Object(), i As Integer) As Object
            Return If(i < a.Length, a(i), DBNull.Value)
        End Function

        Private Shared Function Run(name As String, a As Object()) As Object
            Select Case name
                Case "tsql_add"
                    Return Fn.Add(a(0), a(1))
                Case "tsql_left"
                    If Fn.IsNull(a(0)) OrElse Fn.IsNull(a(1)) Then Return DBNull.Value
                    Dim s = Fn.ToText(a(0)), n = Math.Max(0, CInt(Convert.ToDouble(a(1))))
                    Return If(n >= s.Length, s, s.Substring(0, n))
                Case "tsql_right"
                    If Fn.IsNull(a(0)) OrElse Fn.IsNull(a(1)) Then Return DBNull.Value
                    Dim s = Fn.ToText(a(0)), n = Math.Max(0, CInt(Convert.ToDouble(a(1))))
                    Return If(n >= s.Length, s, s.Substring(s.Length - n))
                Case "tsql_len"
                    If Fn.IsNull(a(0)) Then Return DBNull.Value
                    Return CLng(Fn.ToText(a(0)).TrimEnd(" "c).Length)
                Case "tsql_datalength"
                    If Fn.IsNull(a(0)) Then Return DBNull.Value
                    If TypeOf a(0) Is Byte() Then Return CLng(CType(a(0), Byte()).Length)
                    ' Counts characters. SQL Server's DATALENGTH counts bytes, which is two per
                    ' character for nvarchar.
                    Return CLng(Fn.ToText(a(0)).Length)
                Case "charindex"
                    If Fn.IsNull(a(0)) OrElse Fn.IsNull(a(1)) Then Return DBNull.Value
                    Dim start = If(a.Length > 2 AndAlso Not Fn.IsNull(a(2)), Math.Max(1, CInt(Convert.ToDouble(a(2)))), 1)
                    Dim s = Fn.ToText(a(1))
                    If start > s.Length Then Return 0L
                    Return CLng(s.IndexOf(Fn.ToText(a(0)), start - 1, StringComparison.OrdinalIgnoreCase) + 1)
                Case "tsql_dateadd"
                    Return Fn.DateAdd(a(0), a(1), a(2))
                Case "tsql_datediff"
                    Return Fn.DateDiff(a(0), a(1), a(2))
                Case "tsql_datepart"
                    Return Fn.DatePart(a(0), a(1), False)
                Case "tsql_datename"
                    Return Fn.DatePart(a(0), a(1), True)
                Case "year"
                    Return Fn.DatePart("year", a(0), False)
                Case "month"
                    Return Fn.DatePart("month", a(0), False)
                Case "day"
                    Return Fn.DatePart("day", a(0), False)
                Case "upper"
                    If Fn.IsNull(a(0)) Then Return DBNull.Value
                    Return Fn.ToText(a(0)).ToUpperInvariant()
                Case "lower"
                    If Fn.IsNull(a(0)) Then Return DBNull.Value
                    Return Fn.ToText(a(0)).ToLowerInvariant()
                Case "replicate"
                    If Fn.IsNull(a(0)) OrElse Fn.IsNull(a(1)) Then Return DBNull.Value
                    Return String.Concat(Enumerable.Repeat(Fn.ToText(a(0)), Math.Max(0, CInt(Convert.ToDouble(a(1))))))
                Case "space"
                    If Fn.IsNull(a(0)) Then Return DBNull.Value
                    Return New String(" "c, Math.Max(0, CInt(Convert.ToDouble(a(0)))))
                Case "reverse"
                    If Fn.IsNull(a(0)) Then Return DBNull.Value
                    Return New String(Fn.ToText(a(0)).Reverse().ToArray())
                Case "stuff"
                    If Fn.IsNull(a(0)) Then Return DBNull.Value
                    Dim s = Fn.ToText(a(0)), st = CInt(Convert.ToDouble(a(1))) - 1, n = CInt(Convert.ToDouble(a(2)))
                    ' A start exactly one past the end is allowed and appends the replacement
                    ' here. SQL Server's STUFF returns NULL whenever start is greater than the
                    ' string's length.
                    If st < 0 OrElse st > s.Length Then Return DBNull.Value
                    Return s.Substring(0, st) & If(Fn.IsNull(a(3)), "", Fn.ToText(a(3))) & s.Substring(Math.Min(s.Length, st + n))
                Case "concat"
                    Return String.Concat(a.Select(Function(x) If(Fn.IsNull(x), "", Fn.ToText(x))))
                Case "quotename"
                    If Fn.IsNull(a(0)) Then Return DBNull.Value
                    Dim q = If(a.Length > 1 AndAlso Not Fn.IsNull(a(1)), Fn.ToText(a(1)), "[")
                    If q = "'" OrElse q = """" Then Return q & Fn.ToText(a(0)).Replace(q, q & q) & q
                    ' Any quote character other than ' or " falls back to brackets here. SQL
                    ' Server returns NULL for a quote character it does not accept, and for input
                    ' over 128 characters.
                    Return "[" & Fn.ToText(a(0)).Replace("]", "]]") & "]"
                Case "parsename"
                    Return Fn.ParseName(a(0), a(1))
                Case "object_id"
                    Return Fn.ObjectId(Arg(a, 0), Arg(a, 1))
                Case "tsql_objid"
                    Return Catalog.IdOf(Fn.ToText(a(0)))
                Case "object_name"
                    If Fn.IsNull(a(0)) Then Return DBNull.Value
                    Return If(CObj(Catalog.NameOfId(CLng(Convert.ToDouble(a(0))))), DBNull.Value)
                Case "objectproperty"
                    Return Fn.ObjectProperty(a(0), a(1))
                Case "isnumeric"
                    Dim d As Double
                    ' Only texts that parse as floating-point numbers count. SQL Server's
                    ' ISNUMERIC also returns 1 for texts such as '$' or '+' alone.
                    Return If(Fn.TryNum(a(0), d), 1L, 0L)
                Case "isdate"
                    Dim d As Date
                    Return If(TypeOf a(0) Is String AndAlso Fn.ToDate(a(0), d), 1L, 0L)
                Case "newid"
                    Return Guid.NewGuid().ToString().ToUpperInvariant()
                Case "ceiling"
                    If Fn.IsNull(a(0)) Then Return DBNull.Value
                    If TypeOf a(0) Is Long Then Return a(0)
                    Return Math.Ceiling(Convert.ToDouble(a(0)))
                Case "floor"
                    If Fn.IsNull(a(0)) Then Return DBNull.Value
                    If TypeOf a(0) Is Long Then Return a(0)
                    Return Math.Floor(Convert.ToDouble(a(0)))
                Case "power"
                    If Fn.IsNull(a(0)) OrElse Fn.IsNull(a(1)) Then Return DBNull.Value
                    ' The result is always a double here. In SQL Server, POWER takes the type of
                    ' its first argument, so POWER(2, 0.5) returns the int 1.
                    Return Math.Pow(Convert.ToDouble(a(0)), Convert.ToDouble(a(1)))
                Case "tsql_bit"
                    If Fn.IsNull(a(0)) Then Return DBNull.Value
                    Return TypeMap.ForType(a(0), "bit")
                Case "tsql_str"
                    Return Fn.ToStr(a(0), a(1), a(2))
                Case "tsql_datetime"
                    Return Fn.ToDateTime(a(0), a(1), a(2))
                Case "tsql_user"
                    Return "dbo"
                Case "tsql_schema_name"
                    If a.Length > 0 AndAlso Fn.IsNull(a(0)) Then Return DBNull.Value
                    ' Any non-NULL schema id, or no argument, gives 'dbo'. SQL Server's
                    ' SCHEMA_NAME returns NULL for an id that matches no schema.
                    Return "dbo"
                Case "tsql_db_name"
                    Return Catalog.DatabaseName
                Case "tsql_error_message"
                    Dim e = Engine.Current
                    Return If(e Is Nothing OrElse e.LastError Is Nothing, CObj(DBNull.Value), e.LastError.Message)
                Case "tsql_error_number"
                    Dim e = Engine.Current
                    Return If(e Is Nothing OrElse e.LastError Is Nothing, CObj(DBNull.Value), CLng(e.LastError.Number))
                Case "tsql_type_base"
                    Return Fn.TypeBase(a(0))
                Case "tsql_type_len"
                    If TypeMap.Family(Fn.ToText(a(0))) <> "str" AndAlso TypeMap.Family(Fn.ToText(a(0))) <> "bin" Then Return DBNull.Value
                    Return Fn.TypeArg(a(0), 0)
                Case "tsql_type_prec"
                    If TypeMap.Family(Fn.ToText(a(0))) <> "dec" Then Return DBNull.Value
                    Return Fn.TypeArg(a(0), 0)
                Case "tsql_type_scale"
                    If TypeMap.Family(Fn.ToText(a(0))) <> "dec" Then Return DBNull.Value
                    Return Fn.TypeArg(a(0), 1)
            End Select
            Return DBNull.Value
        End Function
    End Class

    <SqliteFunction(Name:="tsql_add", Arguments:=2, FuncType:=FunctionType.Scalar)> Friend Class FnAdd : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="tsql_left", Arguments:=2, FuncType:=FunctionType.Scalar)> Friend Class FnLeft : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="tsql_right", Arguments:=2, FuncType:=FunctionType.Scalar)> Friend Class FnRight : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="tsql_len", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class FnLen : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="tsql_datalength", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class FnDataLength : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="charindex", Arguments:=-1, FuncType:=FunctionType.Scalar)> Friend Class FnCharIndex : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="tsql_dateadd", Arguments:=3, FuncType:=FunctionType.Scalar)> Friend Class FnDateAdd : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="tsql_datediff", Arguments:=3, FuncType:=FunctionType.Scalar)> Friend Class FnDateDiff : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="tsql_datepart", Arguments:=2, FuncType:=FunctionType.Scalar)> Friend Class FnDatePart : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="tsql_datename", Arguments:=2, FuncType:=FunctionType.Scalar)> Friend Class FnDateName : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="year", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class FnYear : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="month", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class FnMonth : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="day", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class FnDay : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="upper", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class FnUpper : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="lower", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class FnLower : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="replicate", Arguments:=2, FuncType:=FunctionType.Scalar)> Friend Class FnReplicate : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="space", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class FnSpace : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="reverse", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class FnReverse : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="stuff", Arguments:=4, FuncType:=FunctionType.Scalar)> Friend Class FnStuff : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="concat", Arguments:=-1, FuncType:=FunctionType.Scalar)> Friend Class FnConcat : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="quotename", Arguments:=-1, FuncType:=FunctionType.Scalar)> Friend Class FnQuoteName : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="parsename", Arguments:=2, FuncType:=FunctionType.Scalar)> Friend Class FnParseName : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="object_id", Arguments:=-1, FuncType:=FunctionType.Scalar)> Friend Class FnObjectId : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="tsql_objid", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class FnObjId : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="object_name", Arguments:=-1, FuncType:=FunctionType.Scalar)> Friend Class FnObjectName : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="objectproperty", Arguments:=2, FuncType:=FunctionType.Scalar)> Friend Class FnObjectProperty : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="isnumeric", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class FnIsNumeric : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="isdate", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class FnIsDate : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="newid", Arguments:=0, FuncType:=FunctionType.Scalar)> Friend Class FnNewId : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="ceiling", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class FnCeiling : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="floor", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class FnFloor : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="power", Arguments:=2, FuncType:=FunctionType.Scalar)> Friend Class FnPower : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="tsql_bit", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class FnBit : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="tsql_str", Arguments:=3, FuncType:=FunctionType.Scalar)> Friend Class FnStr : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="tsql_datetime", Arguments:=3, FuncType:=FunctionType.Scalar)> Friend Class FnDateTime : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="tsql_user", Arguments:=-1, FuncType:=FunctionType.Scalar)> Friend Class FnUser : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="tsql_schema_name", Arguments:=-1, FuncType:=FunctionType.Scalar)> Friend Class FnSchemaName : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="tsql_db_name", Arguments:=-1, FuncType:=FunctionType.Scalar)> Friend Class FnDbName : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="tsql_error_message", Arguments:=0, FuncType:=FunctionType.Scalar)> Friend Class FnErrorMessage : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="tsql_error_number", Arguments:=0, FuncType:=FunctionType.Scalar)> Friend Class FnErrorNumber : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="tsql_type_base", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class FnTypeBase : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="tsql_type_len", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class FnTypeLen : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="tsql_type_prec", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class FnTypePrec : Inherits TsqlFunction : End Class
    <SqliteFunction(Name:="tsql_type_scale", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class FnTypeScale : Inherits TsqlFunction : End Class

    ''' <summary>The collation of the datetime columns: two texts that read as dates (month first, as SQL Server
    ''' reads them under its default language) compare as those dates, so a column compares with '06/30/2023'.</summary>
    <SqliteFunction(Name:="tsql_date", FuncType:=FunctionType.Collation)> Friend Class DateCollation
        Inherits TsqlFunction
        Public Overrides Function Compare(x As String, y As String) As Integer
            Dim a, b As Date
            If TypeMap.ParseDate(x, a) AndAlso TypeMap.ParseDate(y, b) Then Return Date.Compare(a, b)
            Return String.CompareOrdinal(x, y)
        End Function
    End Class

    Friend Module FunctionRegistry
        Private done As Boolean
        Public Sub RegisterAll()
            SyncLock GetType(FunctionRegistry)
                If done Then Return
                For Each t In GetType(FunctionRegistry).Assembly.GetTypes()
                    If GetType(TsqlFunction).IsAssignableFrom(t) AndAlso Not t.IsAbstract Then SqliteFunction.RegisterFunction(t)
                Next
                done = True
            End SyncLock
        End Sub
    End Module
End Namespace
