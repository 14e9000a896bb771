' Stands in for Microsoft SQL Server, which can't be had here: the TDS data types (MS-TDS 2.2.5).
' Chooses the SQL Server type of each result column (from the SQLite declared type of its source
' column, a CAST in the select list, or else the values' own types), writes token-stream messages
' (COLMETADATA, ROW, DONE, ERROR, ...) and reads the typed parameters of RPC requests.
Imports System.IO
Imports System.Text
Imports System.Globalization

Namespace SqlServerStandIn

    Friend Enum ColType
        Int
        BigInt
        SmallInt
        TinyInt
        Bit
        Dec
        Money
        Float
        Real
        DateTime
        NVarChar
        VarBinary
        Guid
    End Enum

    Friend Class ColumnInfo
        Public Name As String
        Public Type As ColType
        Public Precision As Byte = 18
        Public Scale As Byte = 0
        Public IsMax As Boolean
        Public IsIdentity As Boolean
    End Class

    Friend Module TypeMap
        Public ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
        Public Const DateFormat As String = "yyyy-MM-dd HH:mm:ss.fff"

        ''' <summary>The family of a T-SQL type name: int, bit, dec, money, float, date, str, guid, bin or "".</summary>
        Public Function Family(typeName As String) As String
            Dim n = If(typeName, "").Trim().ToLowerInvariant()
            Dim p = n.IndexOf("("c)
            If p >= 0 Then n = n.Substring(0, p).Trim()
            Select Case n
                Case "int", "integer", "bigint", "smallint", "tinyint", "mediumint" : Return "int"
                Case "bit", "boolean" : Return "bit"
                Case "decimal", "numeric" : Return "dec"
                Case "money", "smallmoney" : Return "money"
                Case "float", "real", "double", "double precision" : Return "float"
                Case "datetime", "datetime2", "smalldatetime", "date", "datetimeoffset", "timestamp without time zone" : Return "date"
                Case "uniqueidentifier" : Return "guid"
                Case "binary", "varbinary", "image", "blob", "rowversion" : Return "bin"
                Case "char", "varchar", "nchar", "nvarchar", "text", "ntext", "sysname", "xml", "time", "clob" : Return "str"
                Case "" : Return ""
                Case Else : Return "str"
            End Select
        End Function

        ''' <summary>The column type for a declared T-SQL/SQLite type name, or Nothing when there is none.</summary>
        Public Function FromTypeName(typeName As String) As ColumnInfo
            If String.IsNullOrWhiteSpace(typeName) Then Return Nothing
            Dim n = typeName.Trim().ToLowerInvariant()
            Dim args As String() = {}
            Dim p = n.IndexOf("("c)
            If p >= 0 Then
                args = n.Substring(p + 1).TrimEnd(")"c, " "c).Split(","c)
                n = n.Substring(0, p).Trim()
            End If
            Dim c As New ColumnInfo
            Select Case Family(n)
                Case "int"
                    c.Type = If(n = "bigint", ColType.BigInt, If(n = "smallint", ColType.SmallInt, If(n = "tinyint", ColType.TinyInt, ColType.Int)))
                Case "bit" : c.Type = ColType.Bit
                Case "dec"
                    c.Type = ColType.Dec
                    Dim pr, sc As Integer
                    If args.Length > 0 AndAlso Integer.TryParse(args(0).Trim(), pr) Then c.Precision = CByte(Math.Min(38, Math.Max(1, pr)))
                    If args.Length > 1 AndAlso Integer.TryParse(args(1).Trim(), sc) Then c.Scale = CByte(Math.Min(c.Precision, sc))
                Case "money" : c.Type = ColType.Money
                Case "float" : c.Type = If(n = "real", ColType.Real, ColType.Float)
                Case "date" : c.Type = ColType.DateTime
                Case "guid" : c.Type = ColType.Guid
                Case "bin" : c.Type = ColType.VarBinary
                Case Else : c.Type = ColType.NVarChar
            End Select
            Return c
        End Function

        ''' <summary>The column type from the values themselves (an expression column).</summary>
        Public Function FromValues(rows As List(Of Object()), i As Integer) As ColumnInfo
            Dim sawLong = False, sawBigLong = False, sawDouble = False, sawStr = False, sawBin = False, sawOther As Type = Nothing
            For Each r In rows
                Dim v = r(i)
                If v Is Nothing OrElse TypeOf v Is DBNull Then Continue For
                If TypeOf v Is Long OrElse TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte Then
                    sawLong = True
                    Dim l = CLng(v)
                    If l > Integer.MaxValue OrElse l < Integer.MinValue Then sawBigLong = True
                ElseIf TypeOf v Is Double OrElse TypeOf v Is Single Then
                    sawDouble = True
                ElseIf TypeOf v Is String Then
                    sawStr = True
                ElseIf TypeOf v Is Byte() Then
                    sawBin = True
                Else
                    sawOther = v.GetType()
                End If
            Next
            Dim c As New ColumnInfo
            If sawStr OrElse (sawBin AndAlso (sawLong OrElse sawDouble)) Then
                c.Type = ColType.NVarChar
            ElseIf sawBin Then
                c.Type = ColType.VarBinary
            ElseIf sawDouble Then
                c.Type = ColType.Float
            ElseIf sawLong Then
                c.Type = If(sawBigLong, ColType.BigInt, ColType.Int)
            ElseIf sawOther Is GetType(Boolean) Then
                c.Type = ColType.Bit
            ElseIf sawOther Is GetType(Decimal) Then
                c.Type = ColType.Dec : c.Precision = 38 : c.Scale = 10
            ElseIf sawOther Is GetType(Date) Then
                c.Type = ColType.DateTime
            ElseIf sawOther IsNot Nothing Then
                c.Type = ColType.NVarChar
            Else
                ' A column whose values are all NULL is reported as int here, whatever type SQL
                ' Server would give the expression.
                c.Type = ColType.Int      ' all NULL: mostly aggregates over nothing
            End If
            Return c
        End Function

        ' ------------------------------------------------------------ value conversion
        Public Function ParseDate(s As String, ByRef d As Date) As Boolean
            Dim formats = {DateFormat, "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd",
                           "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm:ss", "yyyyMMdd", "yyyyMMdd HH:mm:ss", "yyyy/MM/dd",
                           "yyyy/MM/dd HH:mm:ss", "MM/dd/yyyy", "MM/dd/yyyy HH:mm:ss", "M/d/yyyy", "M/d/yyyy h:mm:ss tt",
                           "M/d/yyyy H:mm:ss", "dd/MM/yyyy", "dd/MM/yyyy HH:mm:ss", "HH:mm:ss", "HH:mm"}
            s = s.Trim()
            If Date.TryParseExact(s, formats, Inv, DateTimeStyles.AllowWhiteSpaces, d) Then Return True
            Return Date.TryParse(s, Inv, DateTimeStyles.AllowWhiteSpaces, d) OrElse Date.TryParse(s, CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces, d)
        End Function

        ''' <summary>A .NET value as the value SQLite stores (Long, Double, String, Byte() or DBNull).</summary>
        Public Function ToSqlite(v As Object) As Object
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
            Select Case True
                Case TypeOf v Is Boolean : Return If(CBool(v), 1L, 0L)
                Case TypeOf v Is Date : Return CDate(v).ToString(DateFormat, Inv)
                Case TypeOf v Is DateTimeOffset : Return CType(v, DateTimeOffset).DateTime.ToString(DateFormat, Inv)
                Case TypeOf v Is TimeSpan : Return CType(v, TimeSpan).ToString("hh\:mm\:ss", Inv)
                Case TypeOf v Is Decimal, TypeOf v Is Double, TypeOf v Is Single : Return Convert.ToDouble(v, Inv)
                Case TypeOf v Is Long, TypeOf v Is Integer, TypeOf v Is Short, TypeOf v Is Byte, TypeOf v Is SByte, TypeOf v Is UShort, TypeOf v Is UInteger
                    Return Convert.ToInt64(v, Inv)
                Case TypeOf v Is Guid : Return v.ToString().ToUpperInvariant()
                Case TypeOf v Is Byte() : Return v
                Case Else : Return Convert.ToString(v, Inv)
            End Select
        End Function

        ''' <summary>A value converted for a variable or column of a T-SQL type (as SQLite would store it).</summary>
        Public Function ForType(v As Object, typeName As String) As Object
            v = ToSqlite(v)
            If TypeOf v Is DBNull OrElse String.IsNullOrEmpty(typeName) Then Return v
            Try
                Select Case Family(typeName)
                    Case "int", "bit"
                        If TypeOf v Is String Then
                            Dim s = CStr(v).Trim()
                            If Family(typeName) = "bit" AndAlso s.Equals("true", StringComparison.OrdinalIgnoreCase) Then Return 1L
                            If Family(typeName) = "bit" AndAlso s.Equals("false", StringComparison.OrdinalIgnoreCase) Then Return 0L
                            If s = "" Then Return 0L
                            v = Double.Parse(s, Inv)
                        End If
                        If TypeOf v Is Double Then v = CLng(Math.Truncate(CDbl(v)))
                        If Family(typeName) = "bit" Then Return If(CLng(v) <> 0, 1L, 0L)
                        Return v
                    Case "dec", "money", "float"
                        If TypeOf v Is String Then Return Double.Parse(CStr(v).Trim(), Inv)
                        Return v
                    Case "date"
                        Dim d As Date
                        If TypeOf v Is String AndAlso ParseDate(CStr(v), d) Then Return d.ToString(DateFormat, Inv)
                        Return v
                    Case "str", "guid"
                        If TypeOf v Is Double Then Return CDbl(v).ToString("R", Inv)
                        If TypeOf v Is Byte() Then Return v
                        Return Convert.ToString(v, Inv)
                End Select
            Catch ex As FormatException
                Throw New TSqlException("Conversion failed when converting the value '" & CStr(v) & "' to data type " & typeName & ".", 245)
            End Try
            Return v
        End Function
    End Module

    ''' <summary>Builds one TDS response message and sends it in packets.</summary>
    Friend Class TdsWriter
        Private ReadOnly ms As New MemoryStream
        Private ReadOnly bw As New BinaryWriter(ms, Encoding.Unicode)
        ''' <summary>
        ''' The same collation bytes go out for every nvarchar column here, not each column's own
        ''' collation as SQL Server sends.
        ''' </summary>
        Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}   ' Latin1_General CI_AS

        Public ReadOnly Property Length As Long
            Get
                Return ms.Length
            End Get
        End Property

        Public Sub Append(other As TdsWriter)
            other.bw.Flush() : other.ms.WriteTo(ms)
        End Sub

        Public Sub [Byte](b As Integer)
            bw.Write(CByte(b And &HFF))
        End Sub
        Public Sub U16(v As Integer)
            bw.Write(CUShort(v And &HFFFF))
        End Sub
        Public Sub Int(v As Integer)
            bw.Write(v)
        End Sub
        Public Sub Long8(v As Long)
            bw.Write(v)
        End Sub
        Public Sub Bytes(b As Byte())
            bw.Write(b)
        End Sub
        Public Sub BVarChar(s As String)
            s = If(s, "")
            If s.Length > 255 Then s = s.Substring(0, 255)
            [Byte](s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
        End Sub
        Public Sub UsVarChar(s As String)
            s = If(s, "")
            U16(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
        End Sub

        ''' <summary>Sends what was written as one message of packets of type 4 (tabular result).</summary>
        Public Sub Send(stream As Stream, packetSize As Integer, Optional type As Byte = 4)
            Dim data = ms.ToArray()
            Dim payload = Math.Max(512, packetSize) - 8
            Dim off = 0, id = 1
            Do
                Dim n = Math.Min(payload, data.Length - off)
                Dim last = off + n >= data.Length
                ' Bytes 4 and 5 of each header, the SPID field, stay 0 here, where SQL Server puts
                ' the session's id.
                Dim hdr As Byte() = {type, CByte(If(last, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And &HFF), 0, 0, CByte(id And &HFF), 0}
                stream.Write(hdr, 0, 8)
                stream.Write(data, off, n)
                off += n : id += 1
                If last Then Exit Do
            Loop
            stream.Flush()
            ms.SetLength(0)
        End Sub

        ' -------------------------------------------------------------- tokens
        Public Sub Done(token As Integer, status As Integer, curCmd As Integer, count As Long)
            [Byte](token) : U16(status) : U16(curCmd) : Long8(count)
        End Sub

        Public Sub [Error](number As Integer, severity As Integer, message As String, Optional token As Integer = &HAA)
            Dim body As New TdsWriter
            ' The state is always 1, the server name is fixed, the procedure name is empty and the
            ' line number is 1, whereas SQL Server reports where the error arose.
            body.Int(number) : body.Byte(1) : body.Byte(severity) : body.UsVarChar(message)
            body.BVarChar("STANDIN") : body.BVarChar("") : body.Int(1)
            Dim b = body.ms.ToArray()
            [Byte](token) : U16(b.Length) : Bytes(b)
        End Sub

        Public Sub EnvChange(type As Integer, newValue As String, oldValue As String)
            Dim body As New TdsWriter
            body.Byte(type) : body.BVarChar(newValue) : body.BVarChar(oldValue)
            Dim b = body.ms.ToArray()
            [Byte](&HE3) : U16(b.Length) : Bytes(b)
        End Sub

        Public Sub EnvChangeBytes(type As Integer, newValue As Byte(), oldValue As Byte())
            [Byte](&HE3) : U16(3 + newValue.Length + oldValue.Length)
            [Byte](type) : [Byte](newValue.Length) : Bytes(newValue) : [Byte](oldValue.Length) : Bytes(oldValue)
        End Sub

        Public Sub LoginAck(tdsVersion As UInteger)
            Dim body As New TdsWriter
            body.Byte(1)
            body.Byte(CInt(tdsVersion >> 24)) : body.Byte(CInt((tdsVersion >> 16) And &HFF)) : body.Byte(CInt((tdsVersion >> 8) And &HFF)) : body.Byte(CInt(tdsVersion And &HFF))
            body.BVarChar("Microsoft SQL Server")
            body.Byte(13) : body.Byte(0) : body.Byte(&H10) : body.Byte(0)
            Dim b = body.ms.ToArray()
            [Byte](&HAD) : U16(b.Length) : Bytes(b)
        End Sub

        Public Sub ColMetadata(cols As List(Of ColumnInfo))
            [Byte](&H81) : U16(cols.Count)
            For Each c In cols
                ' Each non-identity column is flagged nullable and no column gets a user type,
                ' whatever the source table declares; SQL Server reports each column's real
                ' nullability.
                Int(0) : U16(If(c.IsIdentity, &H18, &H9))    ' user type; flags: nullable, updatable unknown / identity
                TypeInfo(c)
                BVarChar(c.Name)
            Next
        End Sub

        Public Sub TypeInfo(c As ColumnInfo)
            Select Case c.Type
                Case ColType.Int : [Byte](&H26) : [Byte](4)
                Case ColType.BigInt : [Byte](&H26) : [Byte](8)
                Case ColType.SmallInt : [Byte](&H26) : [Byte](2)
                Case ColType.TinyInt : [Byte](&H26) : [Byte](1)
                Case ColType.Bit : [Byte](&H68) : [Byte](1)
                Case ColType.Dec : [Byte](&H6A) : [Byte](17) : [Byte](c.Precision) : [Byte](c.Scale)
                Case ColType.Money : [Byte](&H6E) : [Byte](8)
                Case ColType.Float : [Byte](&H6D) : [Byte](8)
                Case ColType.Real : [Byte](&H6D) : [Byte](4)
                ' Every date-family type, including date, datetime2 and datetimeoffset, goes out
                ' as 8-byte datetime here, while SQL Server sends those with their own TDS types;
                ' time columns go out as nvarchar.
                Case ColType.DateTime : [Byte](&H6F) : [Byte](8)
                Case ColType.Guid : [Byte](&H24) : [Byte](16)
                ' Non-max nvarchar and varbinary columns always announce 8000 bytes here, not the
                ' length the column declares as SQL Server does.
                Case ColType.NVarChar : [Byte](&HE7) : U16(If(c.IsMax, &HFFFF, 8000)) : Bytes(Collation)
                Case ColType.VarBinary : [Byte](&HA5) : U16(If(c.IsMax, &HFFFF, 8000))
            End Select
        End Sub

        ' TABNAME and COLINFO: the base table and columns of browse-mode results.
        Public Sub BaseInfo(table As String, baseCols As String(), keyCols As Boolean(), cols As List(Of ColumnInfo))
            Dim t = Encoding.Unicode.GetBytes(table)
            [Byte](&HA4) : U16(3 + t.Length) : [Byte](1) : U16(table.Length) : Bytes(t)
            Dim body As New TdsWriter
            For i = 0 To baseCols.Length - 1
                body.Byte(i + 1)
                If baseCols(i) Is Nothing Then
                    body.Byte(0) : body.Byte(&H4)
                ElseIf baseCols(i) <> cols(i).Name Then
                    body.Byte(1) : body.Byte(If(keyCols(i), &H8, 0) Or &H20) : body.BVarChar(baseCols(i))
                Else
                    body.Byte(1) : body.Byte(If(keyCols(i), &H8, 0))
                End If
            Next
            Dim b = body.ms.ToArray()
            [Byte](&HA5) : U16(b.Length) : Bytes(b)
        End Sub

        Public Sub Row(cols As List(Of ColumnInfo), values As Object())
            [Byte](&HD1)
            For i = 0 To cols.Count - 1
                Value(cols(i), values(i))
            Next
        End Sub

        Private Sub Plp(data As Byte())
            If data Is Nothing Then Long8(-1L) : Return
            Long8(data.Length)
            If data.Length > 0 Then Int(data.Length) : Bytes(data)
            Int(0)
        End Sub

        Public Sub Value(c As ColumnInfo, v As Object)
            Dim isNull = v Is Nothing OrElse TypeOf v Is DBNull
            If c.Type = ColType.NVarChar OrElse c.Type = ColType.VarBinary Then
                Dim b As Byte() = Nothing
                If Not isNull Then
                    b = If(c.Type = ColType.NVarChar,
                           Encoding.Unicode.GetBytes(If(TypeOf v Is Byte(), Encoding.UTF8.GetString(CType(v, Byte())), Str(v))),
                           If(TypeOf v Is Byte(), CType(v, Byte()), Encoding.UTF8.GetBytes(Str(v))))
                End If
                If c.IsMax Then
                    Plp(b)
                ElseIf b Is Nothing Then
                    U16(&HFFFF)
                Else
                    U16(b.Length) : Bytes(b)
                End If
                Return
            End If
            If isNull Then [Byte](0) : Return
            Select Case c.Type
                Case ColType.Int : [Byte](4) : Int(CInt(ToLong(v, c)))
                Case ColType.BigInt : [Byte](8) : Long8(ToLong(v, c))
                Case ColType.SmallInt : [Byte](2) : bw.Write(CShort(ToLong(v, c)))
                Case ColType.TinyInt : [Byte](1) : [Byte](CInt(ToLong(v, c)))
                Case ColType.Bit : [Byte](1) : [Byte](If(ToLong(v, c) <> 0, 1, 0))
                Case ColType.Float : [Byte](8) : bw.Write(ToDbl(v, c))
                Case ColType.Real : [Byte](4) : bw.Write(CSng(ToDbl(v, c)))
                Case ColType.Money
                    Dim m = CLng(Math.Round(ToDec(v, c) * 10000D))
                    [Byte](8) : Int(CInt(m >> 32)) : bw.Write(CUInt(m And &HFFFFFFFFL))
                Case ColType.Dec
                    Dim d = Math.Round(ToDec(v, c), c.Scale, MidpointRounding.AwayFromZero)
                    Dim scaled = Decimal.Truncate(d * CDec(Math.Pow(10, c.Scale)))
                    Dim bits = Decimal.GetBits(Math.Abs(scaled))
                    [Byte](17) : [Byte](If(scaled < 0, 0, 1))
                    Int(bits(0)) : Int(bits(1)) : Int(bits(2)) : Int(0)
                Case ColType.DateTime
                    Dim d = ToDate(v, c)
                    Dim days = CInt((d.Date - New Date(1900, 1, 1)).TotalDays)
                    Dim ticks = CUInt(Math.Round((d - d.Date).TotalMilliseconds * 0.3))
                    [Byte](8) : Int(days) : bw.Write(ticks)
                Case ColType.Guid
                    Dim g As Guid
                    If TypeOf v Is Guid Then g = CType(v, Guid) Else g = New Guid(Str(v))
                    [Byte](16) : Bytes(g.ToByteArray())
            End Select
        End Sub

        ' -------------------------------------------------------------- conversions for the wire
        Private Shared Function Str(v As Object) As String
            If TypeOf v Is Double Then Return CDbl(v).ToString("R", TypeMap.Inv)
            If TypeOf v Is Date Then Return CDate(v).ToString(TypeMap.DateFormat, TypeMap.Inv)
            If TypeOf v Is Boolean Then Return If(CBool(v), "1", "0")
            Return Convert.ToString(v, TypeMap.Inv)
        End Function

        Private Shared Function Fail(v As Object, c As ColumnInfo) As Exception
            Return New TSqlException("Conversion failed when converting the value '" & Str(v) & "' of column '" & c.Name & "' to data type " & c.Type.ToString().ToLowerInvariant() & ".", 245)
        End Function

        Private Shared Function ToDbl(v As Object, c As ColumnInfo) As Double
            If TypeOf v Is String Then
                Dim d As Double
                If Double.TryParse(CStr(v).Trim(), NumberStyles.Float, TypeMap.Inv, d) Then Return d
                If CStr(v).Trim() = "" Then Return 0
                Throw Fail(v, c)
            End If
            If TypeOf v Is Boolean Then Return If(CBool(v), 1, 0)
            If TypeOf v Is Date OrElse TypeOf v Is Byte() Then Throw Fail(v, c)
            Return Convert.ToDouble(v, TypeMap.Inv)
        End Function

        Private Shared Function ToLong(v As Object, c As ColumnInfo) As Long
            If TypeOf v Is String AndAlso c.Type = ColType.Bit Then
                If CStr(v).Equals("true", StringComparison.OrdinalIgnoreCase) Then Return 1
                If CStr(v).Equals("false", StringComparison.OrdinalIgnoreCase) Then Return 0
            End If
            If TypeOf v Is Long OrElse TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte Then Return Convert.ToInt64(v)
            Return CLng(Math.Truncate(ToDbl(v, c)))
        End Function

        Private Shared Function ToDec(v As Object, c As ColumnInfo) As Decimal
            If TypeOf v Is Decimal Then Return CDec(v)
            If TypeOf v Is Long OrElse TypeOf v Is Integer Then Return Convert.ToDecimal(v)
            If TypeOf v Is String Then
                Dim d As Decimal
                If Decimal.TryParse(CStr(v).Trim(), NumberStyles.Float, TypeMap.Inv, d) Then Return d
            End If
            Return CDec(ToDbl(v, c))
        End Function

        Private Shared Function ToDate(v As Object, c As ColumnInfo) As Date
            If TypeOf v Is Date Then Return CDate(v)
            Dim d As Date
            If TypeOf v Is String AndAlso TypeMap.ParseDate(CStr(v), d) Then Return d
            If TypeOf v Is String AndAlso CStr(v).Trim() = "" Then Return New Date(1900, 1, 1)
            If TypeOf v Is Long OrElse TypeOf v Is Double OrElse TypeOf v Is Integer Then Return New Date(1900, 1, 1).AddDays(Convert.ToDouble(v))
            Throw Fail(v, c)
        End Function
    End Class

    ''' <summary>Reads the parts of a request message (little-endian, UCS-2 strings).</summary>
    Friend Class TdsReader
        Public ReadOnly Data As Byte()
        Public Pos As Integer

        Public Sub New(data As Byte())
            Me.Data = data
        End Sub

        Public ReadOnly Property AtEnd As Boolean
            Get
                Return Pos >= Data.Length
            End Get
        End Property
        Public Function U8() As Integer
            Pos += 1 : Return Data(Pos - 1)
        End Function
        Public Function U16() As Integer
            Pos += 2 : Return BitConverter.ToUInt16(Data, Pos - 2)
        End Function
        Public Function I32() As Integer
            Pos += 4 : Return BitConverter.ToInt32(Data, Pos - 4)
        End Function
        Public Function I64() As Long
            Pos += 8 : Return BitConverter.ToInt64(Data, Pos - 8)
        End Function
        Public Function Take(n As Integer) As Byte()
            Dim b(n - 1) As Byte
            Array.Copy(Data, Pos, b, 0, n) : Pos += n
            Return b
        End Function
        Public Function UcsChars(n As Integer) As String
            Pos += n * 2 : Return Encoding.Unicode.GetString(Data, Pos - n * 2, n * 2)
        End Function
        Public Sub SkipAllHeaders()
            If Data.Length >= 4 Then
                Dim total = BitConverter.ToInt32(Data, 0)
                If total >= 4 AndAlso total <= Data.Length Then Pos = total
            End If
        End Sub

        Private Function ReadPlp() As Byte()
            Dim total = I64()
            If total = -1 Then Return Nothing
            Dim ms As New MemoryStream
            Do
                Dim n = I32()
                If n = 0 Then Exit Do
                ms.Write(Data, Pos, n) : Pos += n
            Loop
            Return ms.ToArray()
        End Function

        Private Shared Function Unscale(mag As Byte(), sign As Integer, scale As Integer) As Decimal
            Dim ints(3) As Integer
            For k = 0 To Math.Min(mag.Length, 16) - 1
                ints(k \ 4) = ints(k \ 4) Or (CInt(mag(k)) << ((k Mod 4) * 8))
            Next
            Return New Decimal(ints(0), ints(1), ints(2), sign = 0, CByte(scale))
        End Function

        ''' <summary>Reads TYPE_INFO then a value (MS-TDS 2.2.5.4-6); returns the .NET value and the T-SQL type name.</summary>
        Public Function TypedValue(ByRef typeName As String) As Object
            Dim t = U8()
            Select Case t
                Case &H1F : typeName = "" : Return DBNull.Value
                Case &H30 : typeName = "tinyint" : Return CLng(U8())
                Case &H32 : typeName = "bit" : Return CLng(U8())
                Case &H34 : typeName = "smallint" : Pos += 2 : Return CLng(BitConverter.ToInt16(Data, Pos - 2))
                Case &H38 : typeName = "int" : Return CLng(I32())
                Case &H7F : typeName = "bigint" : Return I64()
                Case &H3E : typeName = "float" : Pos += 8 : Return BitConverter.ToDouble(Data, Pos - 8)
                Case &H3B : typeName = "real" : Pos += 4 : Return CDbl(BitConverter.ToSingle(Data, Pos - 4))
                Case &H3D : typeName = "datetime" : Return DateTime8()
                Case &H3C : typeName = "money" : Return Money8()
                Case &H7A : typeName = "money" : Return I32() / 10000D
                Case &H3A : typeName = "datetime" : Return New Date(1900, 1, 1).AddDays(U16()).AddMinutes(U16())
                Case &H26, &H68, &H6D, &H6E, &H6F, &H24
                    U8()
                    Dim n = U8()
                    Select Case t
                        Case &H26 : typeName = If(n = 8, "bigint", If(n = 2, "smallint", If(n = 1, "tinyint", "int")))
                        Case &H68 : typeName = "bit"
                        Case &H6D : typeName = "float"
                        Case &H6E : typeName = "money"
                        Case &H6F : typeName = "datetime"
                        Case &H24 : typeName = "uniqueidentifier"
                    End Select
                    If n = 0 Then Return DBNull.Value
                    Select Case t
                        Case &H26
                            Select Case n
                                Case 1 : Return CLng(U8())
                                Case 2 : Pos += 2 : Return CLng(BitConverter.ToInt16(Data, Pos - 2))
                                Case 4 : Return CLng(I32())
                                Case Else : Return I64()
                            End Select
                        Case &H68 : Return CLng(U8())
                        Case &H6D
                            If n = 4 Then Pos += 4 : Return CDbl(BitConverter.ToSingle(Data, Pos - 4))
                            Pos += 8 : Return BitConverter.ToDouble(Data, Pos - 8)
                        Case &H6E
                            If n = 4 Then Return I32() / 10000D
                            Return Money8()
                        Case &H6F
                            If n = 4 Then Return New Date(1900, 1, 1).AddDays(U16()).AddMinutes(U16())
                            Return DateTime8()
                        Case Else : Return New Guid(Take(16))
                    End Select
                Case &H6A, &H6C
                    U8() : Dim prec = U8() : Dim scale = U8()
                    typeName = "decimal(" & prec & "," & scale & ")"
                    Dim n = U8()
                    If n = 0 Then Return DBNull.Value
                    Dim sign = U8()
                    Return Unscale(Take(n - 1), sign, scale)
                Case &H28
                    typeName = "date"
                    Dim n = U8()
                    If n = 0 Then Return DBNull.Value
                    Return New Date(1, 1, 1).AddDays(Days3())
                Case &H29, &H2A, &H2B
                    Dim scale = U8()
                    typeName = If(t = &H29, "time", "datetime2")
                    Dim n = U8()
                    If n = 0 Then Return DBNull.Value
                    Dim tlen = If(scale <= 2, 3, If(scale <= 4, 4, 5))
                    Dim tb = Take(tlen)
                    Dim units As Long = 0
                    For k = tlen - 1 To 0 Step -1 : units = (units << 8) Or tb(k) : Next
                    Dim time = TimeSpan.FromTicks(CLng(units * Math.Pow(10, 7 - scale)))
                    If t = &H29 Then Return time
                    Dim d = New Date(1, 1, 1).AddDays(Days3()).Add(time)
                    If t = &H2B Then
                        ' The offset is folded into the value and then dropped, so a
                        ' datetimeoffset parameter arrives as a plain Date, unlike SQL Server,
                        ' which keeps the offset.
                        Pos += 2 : d = d.AddMinutes(BitConverter.ToInt16(Data, Pos - 2))
                    End If
                    Return d
                Case &HE7, &HA7, &HEF, &HAF, &HA5, &HAD
                    Dim maxLen = U16()
                    Dim isText = t <> &HA5 AndAlso t <> &HAD
                    If isText Then Pos += 5
                    typeName = If(isText, If(t = &HE7 OrElse t = &HEF, "nvarchar", "varchar"), "varbinary")
                    Dim b As Byte()
                    If maxLen = &HFFFF Then
                        b = ReadPlp()
                    Else
                        Dim n = U16()
                        b = If(n = &HFFFF, Nothing, Take(n))
                    End If
                    If b Is Nothing Then Return DBNull.Value
                    If Not isText Then Return b
                    If t = &HE7 OrElse t = &HEF Then Return Encoding.Unicode.GetString(b)
                    ' Non-Unicode text is decoded with one fixed code page whatever the collation
                    ' bytes skipped above say, while SQL Server uses the code page of the
                    ' parameter's collation.
                    Return Encoding.GetEncoding(28591).GetString(b)
                Case &H63, &H23, &H22
                    I32()
                    If t <> &H22 Then Pos += 5
                    typeName = If(t = &H22, "image", If(t = &H63, "ntext", "text"))
                    Dim n = I32()
                    If n = -1 Then Return DBNull.Value
                    Dim b = Take(n)
                    If t = &H22 Then Return b
                    Return If(t = &H63, Encoding.Unicode.GetString(b), Encoding.GetEncoding(28591).GetString(b))
                Case Else
                    ' Types not handled above, such as xml or sql_variant, are refused here,
                    ' though SQL Server accepts them as parameters.
                    Throw New TSqlException("The stand-in does not accept parameters of TDS type 0x" & t.ToString("X2") & ".", 8016)
            End Select
        End Function

        Private Function Days3() As Integer
            Dim b = Take(3)
            Return b(0) Or (CInt(b(1)) << 8) Or (CInt(b(2)) << 16)
        End Function
        Private Function DateTime8() As Date
            Dim days = I32()
            Pos += 4
            Dim ticks = BitConverter.ToUInt32(Data, Pos - 4)
            Return New Date(1900, 1, 1).AddDays(days).AddMilliseconds(Math.Round(ticks / 0.3))
        End Function
        Private Function Money8() As Decimal
            Dim hi = I32()
            Pos += 4
            Dim lo = BitConverter.ToUInt32(Data, Pos - 4)
            Return ((CLng(hi) << 32) Or lo) / 10000D
        End Function
    End Class
End Namespace
