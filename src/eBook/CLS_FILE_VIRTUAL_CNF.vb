' Loads, holds and saves the column configuration of one book for a template, stored as rows of a
' configuration table where each row describes one column. The constructors query those rows and
' spread them over parallel arrays indexed by row. They take the header values (worksheet, book
' name, last import) from the first row and collect in ColumnCode the indexes of rows flagged "S".
' saveConf writes the arrays back as a delete followed by one insert per entry, while the shared
' getConfigInfo and replaceConfigInfo read and replace a template's rows through a DataTable.
' Every statement is built as text, with SqlText quoting string values, and errors are shown in a
' message box instead of being thrown.
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace eBook
    Public Class CLS_FILE_VIRTUAL_CNF

        ''' <summary>
        ''' Empty instance: the column arrays hold one Nothing entry each, both codes are -1, and
        ''' OriginalName and ColumnCode stay Nothing until assigned.
        ''' </summary>
        Public Sub New()
            m_workSheetName = String.Empty
            m_bookName = String.Empty
            IncludeColumn = New String(0) {}
            ColumnName = New String(0) {}
            ColumnType = New String(0) {}
            KeyColumn = New String(0) {}
            m_bookCode = -1
            m_templateCode = -1

            m_lastImportedId = 1

        End Sub

        ''' <summary>
        ''' Loads the rows matching all three keys. When none match, or a query fails, the object
        ''' keeps the defaults set at the top, and the failure is only reported in a message box.
        ''' </summary>
        Public Sub New(ByVal bookCode As Integer, ByVal templatecode As Integer, ByVal bookname As String)
            Dim objData As New LORVAVEX.PROCNASA.DataAccess.CLS_DATA([GLOBAL].CONFIG.CONN_STRING_BOOK)
            Dim myDataSet As New DataSet(CONSTANTS.TABLE_NAME.CONF)
            Dim i As Integer
            Dim cantidad As Integer

            m_workSheetName = String.Empty
            m_bookName = String.Empty
            IncludeColumn = New String(0) {}
            ColumnName = New String(0) {}
            ColumnType = New String(0) {}

            m_bookCode = -1
            m_templateCode = -1
            m_lastImportedId = 1

            Try
                Dim strSQL As String = "SELECT * From " & CONSTANTS.TABLE_NAME.CONF &
                    " WHERE " & CONSTANTS.COLUMN_NAME.BOOK_CODE & " = " & bookCode &
                     " AND " & CONSTANTS.COLUMN_NAME.TEMPLATE_CODE & " = " & templatecode &
                     " AND " & CONSTANTS.COLUMN_NAME.BOOK_NAME & " = '" & SqlText(bookname) & "'"

                objData.SetDataAdapter_(strSQL)
                ' The rows land in a table named by TABLE_NAME.CONFIG inside the dataset, and
                ' every read below uses that name.
                objData.DataAdapter.Fill(myDataSet, CONSTANTS.TABLE_NAME.CONFIG)
                cantidad = myDataSet.Tables(CONSTANTS.TABLE_NAME.CONFIG).Rows.Count

                If cantidad > 0 Then
                    ' Header values are read from the first row only, so differing values on later
                    ' rows are ignored.
                    m_workSheetName = myDataSet.Tables(CONSTANTS.TABLE_NAME.CONFIG).Rows(0).Item(CONSTANTS.COLUMN_NAME.WORKSHEET_NAME).ToString.Trim
                    m_bookName = myDataSet.Tables(CONSTANTS.TABLE_NAME.CONFIG).Rows(0).Item(CONSTANTS.COLUMN_NAME.BOOK_NAME).ToString().Trim
                    m_bookCode = bookCode
                    m_templateCode = templatecode
                    ' A book never imported may hold no date or file: the date keeps its default
                    ' and the file reads as an empty string.
                    If Not IsDBNull(myDataSet.Tables(CONSTANTS.TABLE_NAME.CONFIG).Rows(0).Item(CONSTANTS.COLUMN_NAME.LAST_IMPORTED_DATE)) Then m_lastImportedDate = myDataSet.Tables(CONSTANTS.TABLE_NAME.CONFIG).Rows(0).Item(CONSTANTS.COLUMN_NAME.LAST_IMPORTED_DATE)
                    m_lastFileImported = myDataSet.Tables(CONSTANTS.TABLE_NAME.CONFIG).Rows(0).Item(CONSTANTS.COLUMN_NAME.LAST_FILE_IMPORTED).ToString

                    ' Each array gets one slot per row, so index k in every array describes row k.
                    ReDim IncludeColumn(cantidad - 1)
                    ReDim ColumnName(cantidad - 1)
                    ReDim ColumnType(cantidad - 1)
                    ReDim KeyColumn(cantidad - 1)
                    ReDim OriginalName(cantidad - 1)

                    For i = 1 To cantidad

                        IncludeColumn(i - 1) = myDataSet.Tables(CONSTANTS.TABLE_NAME.CONFIG).Rows(i - 1).Item(CONSTANTS.COLUMN_NAME.INCLUDE_COLUMN)
                        ColumnName(i - 1) = myDataSet.Tables(CONSTANTS.TABLE_NAME.CONFIG).Rows(i - 1).Item(CONSTANTS.COLUMN_NAME.COLUMN_NAME)
                        ColumnType(i - 1) = myDataSet.Tables(CONSTANTS.TABLE_NAME.CONFIG).Rows(i - 1).Item(CONSTANTS.COLUMN_NAME.COLUMN_TYPE)
                        KeyColumn(i - 1) = myDataSet.Tables(CONSTANTS.TABLE_NAME.CONFIG).Rows(i - 1).Item(CONSTANTS.COLUMN_NAME.KEY_COLUMN).ToString
                        OriginalName(i - 1) = myDataSet.Tables(CONSTANTS.TABLE_NAME.CONFIG).Rows(i - 1).Item(CONSTANTS.COLUMN_NAME.ORIGINAL_COLUMN).ToString
                    Next

                    ' Builds ColumnCode from the indexes of rows whose include flag equals "S",
                    ' growing it one slot at a time. Flags "S", "N", "S" give {0, 2}; with no "S"
                    ' row the array stays Nothing.
                    Dim codeCount As Integer = 0
                    For i = 1 To cantidad
                        If (IncludeColumn(i - 1) = "S") Then
                            ReDim Preserve m_arrColumnCode(codeCount)
                            m_arrColumnCode(codeCount) = i - 1
                            codeCount = codeCount + 1
                        End If
                    Next
                End If
            Catch ex As Exception
                MessageBox.Show("Error to Config data. " & ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Loads the configuration with the highest bookCode stored for the template, its rows in
        ''' Code order. Two queries run in sequence: the first finds that bookCode, and the second
        ''' reads only its rows.
        ''' </summary>
        Public Sub New(ByVal templatecode As Integer)
            Dim objData As New LORVAVEX.PROCNASA.DataAccess.CLS_DATA([GLOBAL].CONFIG.CONN_STRING_BOOK)
            Dim myDataSet As New DataSet(CONSTANTS.TABLE_NAME.CONF)
            Dim i As Integer
            Dim cantidad As Integer
            Dim cont As Integer

            m_workSheetName = String.Empty
            m_bookName = String.Empty
            IncludeColumn = New String(0) {}
            ColumnName = New String(0) {}
            ColumnType = New String(0) {}

            m_bookCode = -1
            m_templateCode = -1
            m_lastImportedId = 1

            Try
                ' The first query returns every row of the template, only to read the bookCode of
                ' the top one.
                Dim strSQL As String = "SELECT * From " & CONSTANTS.TABLE_NAME.CONF & " WHERE " & CONSTANTS.COLUMN_NAME.TEMPLATE_CODE & " = " & templatecode & " order by [bookCode] desc"
                objData.SetDataAdapter_(strSQL)
                objData.DataAdapter.Fill(myDataSet, "MaxBookCode")
                Dim codeMax As Integer
                ' No row for the template: leave at once with the defaults, so bookCode stays -1.
                If (myDataSet.Tables("MaxBookCode").Rows.Count > 0) Then
                    ' Rows are sorted by bookCode descending, so the first row holds the maximum;
                    ' codes 3, 5 and 5 give 5.
                    codeMax = myDataSet.Tables("MaxBookCode").Rows(0).Item("bookCode").ToString.Trim
                Else
                    cont = 0
                    Exit Sub
                End If

                strSQL = "SELECT * From " & CONSTANTS.TABLE_NAME.CONF & " WHERE " & CONSTANTS.COLUMN_NAME.TEMPLATE_CODE & " = " & templatecode & " AND [bookCode]=" & codeMax & " order by [Code]"
                objData.SetDataAdapter_(strSQL)
                objData.DataAdapter.Fill(myDataSet, CONSTANTS.TABLE_NAME.CONFIG)

                cantidad = myDataSet.Tables(CONSTANTS.TABLE_NAME.CONFIG).Rows.Count

                If cantidad > 0 Then
                    m_workSheetName = myDataSet.Tables(CONSTANTS.TABLE_NAME.CONFIG).Rows(0).Item(CONSTANTS.COLUMN_NAME.WORKSHEET_NAME).ToString.Trim
                    m_bookName = myDataSet.Tables(CONSTANTS.TABLE_NAME.CONFIG).Rows(0).Item(CONSTANTS.COLUMN_NAME.BOOK_NAME).ToString().Trim
                    ' bookCode comes from the first query, not from the caller.
                    m_bookCode = codeMax
                    m_templateCode = templatecode
                    If Not IsDBNull(myDataSet.Tables(CONSTANTS.TABLE_NAME.CONFIG).Rows(0).Item(CONSTANTS.COLUMN_NAME.LAST_IMPORTED_DATE)) Then m_lastImportedDate = myDataSet.Tables(CONSTANTS.TABLE_NAME.CONFIG).Rows(0).Item(CONSTANTS.COLUMN_NAME.LAST_IMPORTED_DATE)
                    m_lastFileImported = myDataSet.Tables(CONSTANTS.TABLE_NAME.CONFIG).Rows(0).Item(CONSTANTS.COLUMN_NAME.LAST_FILE_IMPORTED).ToString

                    ReDim IncludeColumn(cantidad - 1)
                    ReDim ColumnName(cantidad - 1)
                    ReDim ColumnType(cantidad - 1)
                    ReDim KeyColumn(cantidad - 1)
                    ReDim OriginalName(cantidad - 1)

                    For i = 1 To cantidad

                        IncludeColumn(i - 1) = myDataSet.Tables(CONSTANTS.TABLE_NAME.CONFIG).Rows(i - 1).Item(CONSTANTS.COLUMN_NAME.INCLUDE_COLUMN)
                        ColumnName(i - 1) = myDataSet.Tables(CONSTANTS.TABLE_NAME.CONFIG).Rows(i - 1).Item(CONSTANTS.COLUMN_NAME.COLUMN_NAME)
                        ColumnType(i - 1) = myDataSet.Tables(CONSTANTS.TABLE_NAME.CONFIG).Rows(i - 1).Item(CONSTANTS.COLUMN_NAME.COLUMN_TYPE)
                        KeyColumn(i - 1) = myDataSet.Tables(CONSTANTS.TABLE_NAME.CONFIG).Rows(i - 1).Item(CONSTANTS.COLUMN_NAME.KEY_COLUMN).ToString
                        OriginalName(i - 1) = myDataSet.Tables(CONSTANTS.TABLE_NAME.CONFIG).Rows(i - 1).Item(CONSTANTS.COLUMN_NAME.ORIGINAL_COLUMN).ToString
                    Next


                    ' Same selection as in the other loading constructor: ColumnCode holds the
                    ' indexes of the rows flagged "S".
                    Dim codeCount As Integer = 0
                    For i = 1 To cantidad
                        If (IncludeColumn(i - 1) = "S") Then
                            ReDim Preserve m_arrColumnCode(codeCount)
                            m_arrColumnCode(codeCount) = i - 1
                            codeCount = codeCount + 1
                        End If
                    Next
                End If
            Catch ex As Exception
                MessageBox.Show("Error to Config data. " & ex.Message)
            End Try


        End Sub

        ''' <summary>
        ''' Header values shared by all rows of the configuration; the codes read -1 until a load
        ''' finds rows.
        ''' </summary>
        Private m_workSheetName As String
        Private m_bookName As String
        Private m_lastImportedDate As Date
        Private m_lastFileImported As String
        Private m_bookCode As Integer
        Private m_templateCode As Integer

        ''' <summary>
        ''' Parallel per-column arrays, one entry per configuration row at the same index.
        ''' </summary>
        Private m_includeColumn() As String
        Private m_keyColumn() As String
        Private m_columnName() As String
        Private m_columnType() As String
        ''' <summary>
        ''' Zero-based indexes into the arrays above for the columns flagged "S".
        ''' </summary>
        Private m_arrColumnCode() As Integer

        Private m_lastImportedId As Integer

        ''' <summary>
        ''' Holds the date read from the first row; saveConf does not write it and stamps the
        ''' server's getdate() instead.
        ''' </summary>
        Public Property lastImportDate() As Date
            Get
                Return m_lastImportedDate
            End Get
            Set(value As Date)
                m_lastImportedDate = value
            End Set
        End Property

        Public Property lastFileImported() As String
            Get
                Return m_lastFileImported
            End Get
            Set(value As String)
                m_lastFileImported = value
            End Set
        End Property

        Public Property bookCode() As Integer
            Get
                Return m_bookCode
            End Get
            Set(value As Integer)
                m_bookCode = value
            End Set
        End Property

        Public Property templateCode() As Integer
            Get
                Return m_templateCode
            End Get
            Set(value As Integer)
                m_templateCode = value
            End Set
        End Property

        Public Property WorkSheetName() As String
            Get
                Return m_workSheetName
            End Get
            Set(value As String)
                m_workSheetName = value
            End Set
        End Property

        Public Property BookName() As String
            Get
                Return m_bookName
            End Get
            Set(value As String)
                m_bookName = value
            End Set
        End Property

        ''' <summary>
        ''' Returns and stores the array itself, so element changes a caller makes reach saveConf.
        ''' </summary>
        Public Property IncludeColumn() As String()
            Get
                Return m_includeColumn
            End Get
            Set(value As String())
                m_includeColumn = value
            End Set
        End Property

        Public Property KeyColumn() As String()
            Get
                Return m_keyColumn
            End Get
            Set(value As String())
                m_keyColumn = value
            End Set
        End Property

        Public Property ColumnName() As String()
            Get
                Return m_columnName
            End Get
            Set(value As String())
                m_columnName = value
            End Set
        End Property


        Private m_OriginalName() As String


        Public Property OriginalName() As String()
            Get
                Return m_OriginalName
            End Get
            Set(value As String())
                m_OriginalName = value
            End Set
        End Property

        Public Property ColumnType() As String()
            Get
                Return m_columnType
            End Get
            Set(value As String())
                m_columnType = value
            End Set
        End Property

        ''' <summary>
        ''' Not rebuilt when IncludeColumn changes; it reflects the flags as loaded by a constructor
        ''' or as set here.
        ''' </summary>
        Public Property ColumnCode() As Integer()
            Get
                Return m_arrColumnCode
            End Get
            Set(value As Integer())
                m_arrColumnCode = value
            End Set
        End Property

        ''' <summary>
        ''' Replaces this book's rows in one batch: a DELETE on the same three keys the loading
        ''' constructor uses, then one INSERT per IncludeColumn entry. The four other arrays must
        ''' have at least as many entries, index-aligned, or the loop fails and the error is only
        ''' shown in a message box.
        ''' </summary>
        Public Sub saveConf()
            Try
                Dim strSQL As String = "DELETE FROM " & CONSTANTS.TABLE_NAME.CONF &
                      " WHERE " & CONSTANTS.COLUMN_NAME.BOOK_CODE & " = " & Me.m_bookCode &
                      " AND " & CONSTANTS.COLUMN_NAME.TEMPLATE_CODE & " = " & Me.m_templateCode &
                      " AND " & CONSTANTS.COLUMN_NAME.BOOK_NAME & " = '" & SqlText(Me.m_bookName) & "'" & vbCrLf

                ' Column list shared by every INSERT; only the values part changes per row.
                Dim insertInto As String = "INSERT INTO " & CONSTANTS.TABLE_NAME.CONF & " (" &
                      CONSTANTS.COLUMN_NAME.BOOK_CODE & "," &
                      CONSTANTS.COLUMN_NAME.TEMPLATE_CODE & "," &
                      CONSTANTS.COLUMN_NAME.WORKSHEET_NAME & "," &
                      CONSTANTS.COLUMN_NAME.BOOK_NAME & "," &
                      CONSTANTS.COLUMN_NAME.LAST_IMPORTED_DATE & "," &
                      CONSTANTS.COLUMN_NAME.LAST_FILE_IMPORTED & "," &
                      CONSTANTS.COLUMN_NAME.INCLUDE_COLUMN & "," &
                      CONSTANTS.COLUMN_NAME.COLUMN_NAME & "," &
                      CONSTANTS.COLUMN_NAME.COLUMN_TYPE & "," &
                      CONSTANTS.COLUMN_NAME.KEY_COLUMN & "," &
                      CONSTANTS.COLUMN_NAME.ORIGINAL_COLUMN & ") " &
                      "VALUES("

                ' Each inserted row repeats the header values and takes the import date from the
                ' server's getdate(). Three entries give one DELETE followed by three INSERTs.
                For i As Integer = 1 To Me.m_includeColumn.Length
                    strSQL &= insertInto &
                              Me.m_bookCode & "," &
                              Me.m_templateCode & ",'" &
                              SqlText(Me.m_workSheetName) & "','" &
                              SqlText(Me.m_bookName) & "',getdate(),'" &
                              SqlText(Me.m_lastFileImported) & "','" &
                              SqlText(Me.m_includeColumn(i - 1)) & "','" &
                              SqlText(Me.m_columnName(i - 1)) & "','" &
                              SqlText(Me.m_columnType(i - 1)) & "','" &
                              SqlText(Me.m_keyColumn(i - 1)) & "','" &
                              SqlText(Me.m_OriginalName(i - 1)) & "')"
                Next

                ' The delete and all inserts go through a single ExecuteNonQuery call as one
                ' batch.
                SqlHelper.ExecuteNonQuery(strSQL, [GLOBAL].CONFIG.CONN_STRING_BOOK)
            Catch ex As Exception
                MessageBox.Show("Error to save. " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Obtener la configuracion para almacenarlo en una grilla
        ''' </summary>
        Public Shared Function getConfigInfo(ByVal templateId As Integer) As DataTable
            Try
                ' Returns the template's rows across every bookCode, read with a NOLOCK hint so
                ' the read does not wait on writers' locks. On failure the error is shown and
                ' Nothing is returned, which callers must check.
                Return SqlHelper.ExecuteDatatable("SELECT * FROM BookConfiguration(NOLOCK) WHERE Templatecode = " & templateId & " ORDER BY code", [GLOBAL].CONFIG.CONN_STRING_BOOK)
            Catch ex As Exception
                MessageBox.Show("There was an error reading the database information" & vbNewLine & ex.Message, [GLOBAL].INFOCOENX.MESSAGE_TITLE)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Actualizar o Grabar la configuracion con la grilla
        ''' </summary>
        Public Shared Function replaceConfigInfo(ByVal templateId As Integer, ByVal dt As DataTable) As Integer
            Try
                ' A missing table returns -1 without touching the database.
                If IsNothing(dt) Then Return -1
                ' @bookCode is computed over the whole table before the DELETE, so it is above
                ' every code still stored, the template's old ones included; a max of 7 gives 8.
                ' The DELETE then removes every row of the template, whatever its bookCode. An
                ' empty DataTable therefore leaves the template with no rows and still returns 0.
                Dim sentence As String = "DECLARE @bookCode INT = (SELECT isnull(max(bookCode), 0) + 1 FROM BookConfiguration)" & vbCrLf & "DELETE FROM BookConfiguration WHERE Templatecode=" & templateId & vbCrLf
                ' Only these eight columns are written; worksheet name, key column and original
                ' column are not supplied by this insert.
                Dim insertInto As String = "INSERT INTO BookConfiguration([bookCode],[Templatecode],[bookName],[lastImportedDate],[lastFileImported],[incCol],[colNAme],[type]) VALUES"
                Dim n As Integer
                For n = 1 To dt.Rows.Count
                    ' Every row of one call gets the same bookCode, max(bookCode)+1 taken once
                    ' before the rows (1 on an empty table).
                    sentence &= insertInto & "(@bookCode," & templateId & ",'" &
                        SqlText(dt.Rows(n - 1).Item("bookName").ToString.Trim) & "',getdate(), '" &
                        SqlText(dt.Rows(n - 1).Item("lastFileImported").ToString.Trim) & "','" &
                        SqlText(dt.Rows(n - 1).Item("incCol").ToString.Trim) & "','" &
                        SqlText(dt.Rows(n - 1).Item("colNAme").ToString.Trim) & "','" &
                        SqlText(dt.Rows(n - 1).Item("type").ToString.Trim) & "')"
                Next
                ' Variable, delete and inserts run as one batch, so @bookCode is in scope for
                ' every INSERT. Returns 0 on success and -1 after any error, which is shown in a
                ' message box.
                SqlHelper.ExecuteNonQuery(sentence, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                Return 0
            Catch ex As Exception
                MessageBox.Show("There was a error saving a configuration" & vbNewLine & ex.Message)
                Return -1
            End Try
        End Function

        ''' <summary>
        ''' Makes a value fit inside a single-quoted SQL literal by doubling each quote, so it's
        ''' becomes it''s. Nothing becomes an empty string, so callers never concatenate Nothing.
        ''' </summary>
        Private Shared Function SqlText(ByVal value As String) As String
            If value Is Nothing Then Return String.Empty
            Return value.Replace("'", "''")
        End Function

    End Class
End Namespace
