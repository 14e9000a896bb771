' Loads, saves and lists Excel import settings kept in the BookImportConfig table, where each row
' describes one spreadsheet column of a book and template pair. CLS_EXCEL_IMPORT_CNF fills its
' properties from the rows matching a book, template and book name, or from a template's first
' header, and saveConf writes them back by deleting and reinserting those rows.
' CLS_EXCEL_IMPORT_LIST reads each distinct book, template and name triple and builds one
' CLS_EXCEL_IMPORT_CNF per triple, issuing one further query per triple. Database errors are shown
' in a message box and swallowed, leaving defaults or returning Nothing or -1.
Namespace eBook
''' <summary>
''' Holds one import setting as parallel per-column arrays, where IncludeColumn, ColumnName and
''' ColumnType share an index and ColumnCode lists the indexes marked for import.
''' </summary>
Public Class CLS_EXCEL_IMPORT_CNF
    ''' <summary>
    ''' Sets the same defaults the loading constructors start from: one-element string arrays, codes
    ''' of -1 and workbookType 1.
    ''' </summary>
    Public Sub New()
        WorkSheetName = String.Empty
        BookName = String.Empty
        IncludeColumn = New String(0) {}
        ColumnName = New String(0) {}
        ColumnType = New String(0) {}
        bookCode = -1
        templateCode = -1
        workbookType = 1
    End Sub
    ''' <summary>
    ''' Loads the setting for an exact book code, template code and book name; bookCode stays -1
    ''' when no row matches, which tells callers nothing was loaded.
    ''' </summary>
    Public Sub New(ByVal bookCode As Integer, ByVal templatecode As Integer, ByVal bookname As String)
        Dim conf_data_access As New LORVAVEX.PROCNASA.DataAccess.CLS_DATA(LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK)
        Dim myDataset As New DataSet("Dataset")
        Dim i As Integer
        Dim nrows As Integer
        Dim qrystring As String
        Dim colcount As Integer = 0
        WorkSheetName = String.Empty
        Me.BookName = String.Empty
        IncludeColumn = New String(0) {}
        ColumnName = New String(0) {}
        ColumnType = New String(0) {}
        Me.bookCode = -1
        Me.templateCode = -1
        workbookType = 1

        Try
            ' Quotes in the name are doubled, so a name such as book's is sent as book''s inside
            ' the literal.
            qrystring = "select * from BookImportConfig where BookCode=" & bookCode & " and TemplateCode = " & templatecode & " and Bookname = '" & Replace(bookname, "'", "''") & "'"

            conf_data_access.SetDataAdapter_(qrystring)
            conf_data_access.DataAdapter.Fill(myDataset, "Dataset")
            nrows = myDataset.Tables("Dataset").Rows.Count
            If nrows > 0 Then
                ' Sheet, name, date and file come from the first row only; saveConf writes the
                ' same values into every row of a setting.
                WorkSheetName = myDataset.Tables("Dataset").Rows(0).Item("SheetName").ToString.Trim
                Me.BookName = myDataset.Tables("Dataset").Rows(0).Item("bookname").ToString.Trim
                Me.bookCode = bookCode
                Me.templateCode = templatecode
                ' A setting never imported may hold no date or file: the date keeps its default
                ' and the file reads as an empty string.
                If Not IsDBNull(myDataset.Tables("Dataset").Rows(0).Item("lastimportdate")) Then lastImportDate = myDataset.Tables("Dataset").Rows(0).Item("lastimportdate")
                lastFileImported = myDataset.Tables("Dataset").Rows(0).Item("lastfileimported").ToString
                ' Array position i-1 follows the row order the query returns, which has no ORDER
                ' BY here.
                ReDim IncludeColumn(0 To nrows - 1)
                ReDim ColumnName(0 To nrows - 1)
                ReDim ColumnType(0 To nrows - 1)
                For i = 1 To nrows
                    ' Each item is assigned to a String, so a null column value raises a cast
                    ' error that the Catch below reports.
                    IncludeColumn(i - 1) = myDataset.Tables("Dataset").Rows(i - 1).Item("IncludeColumn")
                    ColumnName(i - 1) = myDataset.Tables("Dataset").Rows(i - 1).Item("ColumnName")
                    ColumnType(i - 1) = myDataset.Tables("Dataset").Rows(i - 1).Item("ColumnType")
                Next

                ' Collects the indexes of rows marked X; for IncludeColumn values X, blank, X this
                ' gives ColumnCode {0, 2}.
                colcount = 0
                For i = 1 To nrows
                    If IncludeColumn(i - 1) = "X" Then
                        ' The array grows by one slot per match, so when no row is marked X,
                        ' ColumnCode stays Nothing.
                        ReDim Preserve ColumnCode(0 To colcount)
                        ColumnCode(colcount) = i - 1
                        colcount = colcount + 1
                    End If
                Next
            End If

        Catch ex As Exception
            ' Properties assigned before the error keep their loaded values; the rest keep the
            ' defaults set above.
            MessageBox.Show("Errore in recupero configurazione template excel: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Loads a setting by template alone: it takes the template's first header and reads the config
    ''' rows for that header, with the book code taken from the data.
    ''' </summary>
    Public Sub New(ByVal templatecode As Integer)
        Dim conf_data_access As New LORVAVEX.PROCNASA.DataAccess.CLS_DATA(LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK)
        Dim myDataset As New DataSet("Dataset")
        Dim i As Integer
        Dim nrows As Integer
        Dim qrystring As String
        Dim colcount As Integer = 0
        WorkSheetName = String.Empty
        BookName = String.Empty
        IncludeColumn = New String(0) {}
        ColumnName = New String(0) {}
        ColumnType = New String(0) {}
        bookCode = -1
        Me.templateCode = -1
        workbookType = 1

        Try
            Dim _intestation As Integer

            ' Rows are ordered by headergidx, so the first row gives the header with the lowest
            ' index.
            qrystring = "select templateHeader from bookImportintestation where templateCode= " & templatecode & " order by headergidx"
            conf_data_access.SetDataAdapter_(qrystring)
            conf_data_access.DataAdapter.Fill(myDataset, "DatasetHeader")

            If myDataset.Tables("DatasetHeader").Rows.Count > 0 Then
                ' The trimmed text is converted to Integer on assignment; a non-numeric header
                ' raises an error reported by the Catch.
                _intestation = myDataset.Tables("DatasetHeader").Rows(0).Item("templateHeader").ToString.Trim
            Else
                nrows = 0
                ' With no header for the template, the constructor returns with every default
                ' still in place.
                Exit Sub
            End If

            ' Ordering by headergidx fixes the array positions filled below.
            qrystring = "select * from BookImportConfig where templateCode = " & templatecode & " and templateHeader = " & _intestation & " order by headergidx"

            conf_data_access.SetDataAdapter_(qrystring)
            conf_data_access.DataAdapter.Fill(myDataset, "Dataset")
            nrows = myDataset.Tables("Dataset").Rows.Count
            If nrows > 0 Then
                WorkSheetName = myDataset.Tables("Dataset").Rows(0).Item("SheetName").ToString.Trim
                BookName = myDataset.Tables("Dataset").Rows(0).Item("bookname").ToString.Trim
                ' Unlike the other loading constructor, the book code comes from the first row
                ' rather than from a parameter.
                bookCode = myDataset.Tables("Dataset").Rows(0).Item("bookcode")
                Me.templateCode = templatecode
                If Not IsDBNull(myDataset.Tables("Dataset").Rows(0).Item("lastimportdate")) Then lastImportDate = myDataset.Tables("Dataset").Rows(0).Item("lastimportdate")
                lastFileImported = myDataset.Tables("Dataset").Rows(0).Item("lastfileimported").ToString
                ReDim IncludeColumn(0 To nrows - 1)
                ReDim ColumnName(0 To nrows - 1)
                ReDim ColumnType(0 To nrows - 1)
                For i = 1 To nrows
                    IncludeColumn(i - 1) = myDataset.Tables("Dataset").Rows(i - 1).Item("IncludeColumn")
                    ColumnName(i - 1) = myDataset.Tables("Dataset").Rows(i - 1).Item("ColumnName")
                    ColumnType(i - 1) = myDataset.Tables("Dataset").Rows(i - 1).Item("ColumnType")
                Next

                colcount = 0
                For i = 1 To nrows
                    If IncludeColumn(i - 1) = "X" Then
                        ReDim Preserve ColumnCode(0 To colcount)
                        ColumnCode(colcount) = i - 1
                        colcount = colcount + 1
                    End If
                Next
            End If

        Catch ex As Exception
            MessageBox.Show("Errore in recupero configurazione template excel: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Read by both loading constructors but not written by saveConf, so a saved setting keeps its
    ''' stored date.
    ''' </summary>
    Public Property lastImportDate As Date
    Public Property lastFileImported As String
    Public Property bookCode As Integer
    Public Property templateCode As Integer
    Public Property WorkSheetName As String
    Public Property BookName As String
    Public Property IncludeColumn As String()
    Public Property ColumnName As String()
    Public Property ColumnType As String()
    ''' <summary>
    ''' Zero-based positions into the column arrays of the columns marked X, in ascending order.
    ''' </summary>
    Public Property ColumnCode As Integer()
    Public Property workbookType As Integer

    ''' <summary>
    ''' Replaces every stored row for the current book code, template code and book name with one
    ''' row per entry of the column arrays, sending the delete and all inserts as one script.
    ''' </summary>
    Public Sub saveConf()
        Dim sql As String
        Dim sqlInsert As String
        Dim i As Integer
        Dim ncol As Integer
        Try

            sql = "delete from BookImportConfig where bookCode=" & bookCode & " and templateCode = " & templateCode & " and bookname = '" & Replace(BookName, "'", "''") & "'" & vbCrLf
            ' Each insert is preceded by a go line; lastimportdate is not among the written
            ' columns.
            sqlInsert = "go" & vbCrLf & "insert into BookImportConfig (bookcode, templatecode, SheetName, bookname, lastfileimported, IncludeColumn, ColumnName, ColumnType ) values( "
            ' The column count comes from IncludeColumn alone, so ColumnName and ColumnType must
            ' be at least as long or the indexing raises an error caught below.
            ncol = IncludeColumn.Length
            For i = 1 To ncol
                sql = sql & sqlInsert & bookCode & ", " & templateCode & " ,'" & Replace(WorkSheetName, "'", "''") & "','" & Replace(BookName, "'", "''") & "','" & Replace(lastFileImported, "'", "''") & "','" & Replace(IncludeColumn(i - 1), "'", "''") & "','" & Replace(ColumnName(i - 1), "'", "''") & "','" & Replace(ColumnType(i - 1), "'", "''") & "')" & vbCrLf
            Next
            ' The whole delete and insert script is run in a single call on the book connection.
            LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sql, LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK)
        Catch ex As Exception
            MessageBox.Show("Errore in salvataggio configurazione template: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Returns the columns of the topic linked to a template, with topic code and description,
    ''' ordered by column idx, or Nothing after showing an error.
    ''' </summary>
    Public Shared Function getConfigInfo(ByVal templateId As Integer) As DataTable
        Try
            Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable("SELECT        topic.code AS topicCode, topic.description AS topicDescription, [column].code AS column_code, [column].description AS column_description, [column].idx AS idx FROM            m_bk_tp_columns AS [column] INNER JOIN               m_bk_topics AS topic ON [column].topicCode = topic.code INNER JOIN              m_bk_tp_templates AS template ON topic.code = template.topicCode Where                 (template.code = " & templateId & ") ORDER BY [column].idx", LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK)
        Catch ex As Exception
            MessageBox.Show("Errore in recupero configurazione tracciato: " + ex.Message, "errore")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Replaces a template's column definitions with the rows of dt, returning 0 on success and -1
    ''' when dt is Nothing or the script fails.
    ''' </summary>
    Public Shared Function replaceConfigInfo(ByVal templateId As Integer, ByVal dt As DataTable) As Integer
        Try
            If IsNothing(dt) Then
                Return -1
            End If

            ' All existing columns of the template are deleted first, so an empty dt leaves the
            ' template with no columns.
            Dim querystring = "Delete from m_bk_tp_columns where templateCode=" & templateId & vbCrLf
            Dim goLine = "go" & vbCrLf
            For i As Integer = 1 To dt.Rows.Count
                ' The topic code is looked up from m_bk_tp_templates inside each insert, and dt
                ' must supply description, code, type, idx and ColumnType columns.
                querystring &= goLine & "insert into  m_bk_tp_columns (templateCode, topicCode, description,code, type, idx, ColumnType ) values (" & templateId & ",(select topicCode from m_bk_tp_templates where code = " & templateId & "),'" & dt.Rows(i - 1)("description").ToString.Trim.Replace("'", "''") & "','" & dt.Rows(i - 1)("code").ToString.Trim.Replace("'", "''") & "','" & dt.Rows(i - 1)("type").ToString.Trim.Replace("'", "''") & "','" & dt.Rows(i - 1)("idx").ToString.Trim.Replace("'", "''") & "','" & dt.Rows(i - 1)("ColumnType").ToString.Trim.Replace("'", "''") & "')" & vbCrLf
            Next
            LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(querystring, LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK)
            Return 0
        Catch ex As Exception
            MessageBox.Show("Errore in salvataggio configurazione template: " & ex.Message)
            Return -1
        End Try
    End Function

End Class

''' <summary>
''' Builds the full list of stored import settings when created.
''' </summary>
Public Class CLS_EXCEL_IMPORT_LIST
    Public Sub New()
        init()
    End Sub

    ''' <summary>
    ''' Nothing when no setting is stored or loading fails before assignment.
    ''' </summary>
    Public Property list As CLS_EXCEL_IMPORT_CNF()

    ''' <summary>
    ''' Groups BookImportConfig by book code, template code and book name, then loads each group
    ''' through the three-argument constructor, so N groups cost N further queries.
    ''' </summary>
    Private Sub init()
        Dim conf_data_access As New LORVAVEX.PROCNASA.DataAccess.CLS_DATA(LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK)
        Dim qrystring As String
        Dim myDataset As New DataSet("Dataset")
        Dim nrows As Integer
        Dim cnf As CLS_EXCEL_IMPORT_CNF

        Try
            qrystring = "select bookcode, templatecode, bookname from BookImportConfig group by bookCode, templateCode, bookname"

            conf_data_access.SetDataAdapter_(qrystring)
            conf_data_access.DataAdapter.Fill(myDataset, "Dataset")
            nrows = myDataset.Tables("Dataset").Rows.Count
            If nrows > 0 Then
                Dim conf(0 To nrows - 1) As CLS_EXCEL_IMPORT_CNF
                Dim i As Integer
                For i = 1 To nrows
                    Dim codbook As Integer
                    Dim codtemplate As Integer
                    Dim namebook As String
                    ' Values are read as text and converted to Integer on assignment.
                    codbook = myDataset.Tables("Dataset").Rows(i - 1).Item("bookCode").ToString
                    codtemplate = myDataset.Tables("Dataset").Rows(i - 1).Item("templateCode").ToString
                    namebook = myDataset.Tables("Dataset").Rows(i - 1).Item("bookname").ToString
                    cnf = New CLS_EXCEL_IMPORT_CNF(codbook, codtemplate, namebook)
                    conf(i - 1) = cnf
                Next
                list = conf
            Else
                ' An empty table gives Nothing rather than an empty array, so callers must test
                ' for Nothing.
                list = Nothing
            End If

        Catch ex As Exception
            MessageBox.Show("Errore in inizializzazione lista config: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns every row of m_bk_books with the highest code first, or Nothing after showing an
    ''' error.
    ''' </summary>
    Public Shared Function getAllBookList() As DataTable
        Dim conf_data_access As New LORVAVEX.PROCNASA.DataAccess.CLS_DATA(LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK)
        Dim myDataset As New DataSet("Dataset")
        Try
            conf_data_access.SetDataAdapter_("Select * from m_bk_books order by code desc")
            conf_data_access.DataAdapter.Fill(myDataset, "Dataset")
            Return myDataset.Tables("Dataset")
        Catch ex As Exception
            MessageBox.Show("getAllBookList():" & ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns code and description of templates whose commonTemplate is negative, highest code
    ''' first, or Nothing on error.
    ''' </summary>
    Public Shared Function getAllTemplatesList() As DataTable
        Dim conf_data_access As New LORVAVEX.PROCNASA.DataAccess.CLS_DATA(LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK)
        Dim myDataset As New DataSet("Dataset")
        Try
            ' Templates with commonTemplate equal to zero appear in neither this list nor the
            ' common one.
            conf_data_access.SetDataAdapter_("SELECT code , description FROM m_bk_tp_templates where commonTemplate<0 order by code Desc")
            conf_data_access.DataAdapter.Fill(myDataset, "Dataset")
            Return myDataset.Tables("Dataset")
        Catch ex As Exception
            MessageBox.Show("getAllTemplatesList():" & ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns code and description of templates whose commonTemplate is positive, highest code
    ''' first, or Nothing on error.
    ''' </summary>
    Public Shared Function getAllCommonTemplatesList() As DataTable
        Dim conf_data_access As New LORVAVEX.PROCNASA.DataAccess.CLS_DATA(LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK)
        Dim myDataset As New DataSet("Dataset")
        Try
            conf_data_access.SetDataAdapter_("SELECT code , description FROM m_bk_tp_templates where commonTemplate>0 order by code Desc")
            conf_data_access.DataAdapter.Fill(myDataset, "Dataset")
            Return myDataset.Tables("Dataset")
        Catch ex As Exception
            MessageBox.Show("getAllTemplatesList():" & ex.Message)
            Return Nothing
        End Try
    End Function
End Class

End Namespace
