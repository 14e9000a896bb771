Imports System.Reflection
Imports LORVAVEX.MINETRA.CoreFoundation.eBook

''' <summary>
''' Shares the "db" collection and its single database instance, so these tests never run in
''' parallel with the block tests.
''' </summary>
<Collection("db")>
Public Class ConfigImportTests
    Private ReadOnly db As DatabaseFixture

    ' Help table 711; the config book is the schema's own.
    Public Sub New(fixture As DatabaseFixture)
        db = fixture
        ' xUnit builds this class once per test, so the object_id guard creates PromptHelpRegion
        ' only once. The guard also seeds the table with N and S and registers it as help 711.
        db.Query("if object_id('PromptHelpRegion') is null begin create table PromptHelpRegion (Code varchar(10), Name varchar(50)); " &
                 "insert into PromptHelpRegion values ('N', 'North'); insert into PromptHelpRegion values ('S', 'South'); " &
                 "insert into TAB_EST (Tab_id, TabNom, Descrip, Campo1, Campo2, Campo3, Campo4) values (711, 'PromptHelpRegion', 'Regions', 'Code', 'Name', '', '') end; select 1")
    End Sub

    Private Shared Function Rows(t As DataTable, ParamArray cols As String()) As String()
        ' One string per row, with the chosen columns joined by "|".
        Return t.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", cols.Select(Function(c) r(c).ToString()))).ToArray()
    End Function

    <Fact>
    Public Sub PromptConfigurationOfATemplateIsInsertedReplacedAndDeleted()
        Dim dt As New DataTable
        dt.Columns.Add("HelpId") : dt.Columns.Add("Prompt") : dt.Columns.Add("ListOrder")
        dt.Rows.Add("4", "Zone", "2") : dt.Rows.Add("5", "Customer's year", "1")
        Dim msgs = Dialogs.Answering(Sub()
                                         ' insert returns 1 for its single row. replaceConfigInfo
                                         ' returns 0 and replaces the "Old" prompt, since only
                                         ' HelpIds 4 and 5 remain afterwards.
                                         Assert.Equal(1, New CLS_CONFIGIMPORTEXCEL With {.TemplateId = 701, .HelpId = "3", .prompt = "Old", .ListOrder = 1}.insert())
                                         Assert.Equal(0, CLS_CONFIGIMPORTEXCEL.replaceConfigInfo(701, dt))
                                     End Sub)
        Assert.Empty(msgs)
        Dim bookId = CLS_CONFIGIMPORTEXCEL.getBookId()
        ' getBookId reads bookId from hdr0000.
        Assert.Equal(CInt(db.Query("select bookId from hdr0000").Rows(0)(0)), bookId)
        Assert.Equal({"4|Zone|2", "5|Customer's year|1"}, Rows(CLS_CONFIGIMPORTEXCEL.getConfigTable2(701), "HelpId", "prompt", "ListOrder").OrderBy(Function(s) s).ToArray())
        ' Replaced rows are stamped with that book id and the current user's initials.
        Assert.Equal({bookId & "|TST|2"}, Rows(db.Query("select * from BookPromptConfig where TemplateId = 701 and HelpId = 4"), "BookID", "IMPORT_AUD_USUARIO", "ListOrder"))
        ' getConfigTable spans every template, so only these two prompts are picked out. They come
        ' back in their ListOrder of 1 then 2.
        Assert.Equal({"Customer's year", "Zone"}, Rows(CLS_CONFIGIMPORTEXCEL.getConfigTable(), "prompt").Where(Function(p) p = "Zone" OrElse p.StartsWith("Customer")).ToArray())
        ' deleteConfig returns the number of rows it removed.
        Assert.Equal(2, CLS_CONFIGIMPORTEXCEL.deleteConfig(701))
        Assert.Empty(CLS_CONFIGIMPORTEXCEL.getConfigTable2(701).Rows)
    End Sub

    <Fact>
    Public Sub ReportPromptRowsStopAtTheirHiddenColumnNames()
        ' A BookID 0 prompt for template 702, using help 711.
        db.Query("insert into BookPromptConfig (BookID, ListOrder, Prompt, HelpId, TemplateId) values (0, 0, 'Region', 711, 702); select 1")
        Dim form As New Wizards.frmInputRepPrompts
        Dim panel = form.pnlAreaTrabajo
        Dim msgs = Dialogs.Answering(Sub() CLS_CONFIGIMPORTEXCEL.loadReportConfig(panel))
        ' The row's ids are read under hidden column names: the first row stops the control's constructor.
        Assert.Contains("Column '396778966' does not belong to table", Assert.Single(msgs))
        ' The failure happens before any control is added to the panel.
        Assert.Empty(panel.Controls)
        ' What a row would reach next: addControl stacks the rows, F4 puts the help row picked into the box.
        Dim first As New CTRL_PARTBOOK(panel, Nothing), part As New CTRL_PARTBOOK(panel, Nothing) With {.IdHelp = 711, .ViewSeleccion = True}
        first.addControl() : part.addControl()
        ' The second addControl places its control below the first.
        Assert.Equal(New Drawing.Point(10, 25), part.Location)
        Dim box = part.Controls.OfType(Of TextBox).Single()
        ' OnKeyDown is protected, so reflection raises F4 on the text box. The second action runs
        ' on the help form: it picks grid row 1, South as seeded, and presses the form's only
        ' button.
        msgs = Dialogs.Answering(Sub() GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(box, {New KeyEventArgs(Keys.F4)}),
                                 Sub(f)
                                     Dim grid = f.Controls.OfType(Of DataGridView).Single()
                                     grid.CurrentCell = grid.Rows(1).Cells(0)
                                     f.Controls.OfType(Of Button).Single().PerformClick()
                                 End Sub)
        Assert.Empty(msgs)
        Assert.Equal("S", box.Text)
    End Sub

    <Fact>
    Public Sub PromptsOfAReportAreStoredReadAndDeleted()
        ' Config points report prompts at book 42. Template 703 gets Region, with help 711, at
        ' order 1 and Year, with help 712, at order 2.
        db.Query("insert into Config (ConfigName, BookId) values ('BookReport', 42); " &
                 "insert into BookPromptConfig (BookID, ListOrder, Prompt, HelpId, TemplateId) values (0, 1, 'Region', 711, 703); " &
                 "insert into BookPromptConfig (BookID, ListOrder, Prompt, HelpId, TemplateId) values (0, 2, 'Year', 712, 703); select 1")
        Dim prompts As New DataTable
        prompts.Columns.Add("PromptId", GetType(Integer)) : prompts.Columns.Add("prompt") : prompts.Columns.Add("ListOrder", GetType(Integer))
        ' The flag columns are named after the help ids 711 and 712, plus an include flag.
        prompts.Columns.Add("prompt711", GetType(Boolean)) : prompts.Columns.Add("prompt712", GetType(Boolean)) : prompts.Columns.Add("promptinclude", GetType(Boolean))
        prompts.Rows.Add(12, "Year", 2, False, True, True)
        prompts.Rows.Add(11, "Region's", 1, True, DBNull.Value, False)
        Dim msgs = Dialogs.Answering(Sub()
                                         ' Adds prompt 10 to report 801 with no text or flags.
                                         CLS_CONFIGIMPORTEXCEL.insertPreguntainReport(801, 10)
                                         CLS_CONFIGIMPORTEXCEL.insertPromptsinReport(801, prompts, 703)
                                     End Sub)
        Assert.Empty(msgs)
        Assert.Equal("BookReportVariables", CLS_CONFIGIMPORTEXCEL.getConfigReportVarTableName())
        Assert.Equal(42, CLS_CONFIGIMPORTEXCEL.getConfigReportBookId())
        ' Traced: prompt 11 has prompt711 True, which becomes Help1 "X", and its include flag is
        ' False. Prompt 12 has prompt712 and include True, which gives Help2 and PromptInclude
        ' "X". DBNull gives an empty field, and Help3 stays null. Prompts come back as 10, 11, 12
        ' even though 12 was passed first.
        Assert.Equal({"10||||null|", "11|Region's|X||null|", "12|Year||X|null|X"},
                     CLS_CONFIGIMPORTEXCEL.getReportPrompts(801).Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r("PromptId"), r("Prompt"), r("Help1"), r("Help2"), If(IsDBNull(r("Help3")), "null", r("Help3")), r("PromptInclude"))).ToArray())
        Assert.Equal(3, CLS_CONFIGIMPORTEXCEL.deletePrompts(801))
        Assert.Empty(CLS_CONFIGIMPORTEXCEL.getReportPrompts(801).Rows)
        ' getRecordByKey finds the row keyed "S" in the table registered as help 711.
        Assert.Equal({"S|South"}, Rows(CLS_CONFIGIMPORTEXCEL.getRecordByKey(711, "S"), "Code", "Name"))
    End Sub

    <Fact>
    Public Sub SpreadsheetColumnSettingsAreSavedLoadedAndReplaced()
        ' Three columns with include flags S, N, S. The apostrophe in the book name has to survive
        ' saving and loading.
        Dim cnf As New CLS_FILE_VIRTUAL_CNF With {.bookCode = 5, .templateCode = 704, .WorkSheetName = "Sheet1", .BookName = "Sales's", .lastFileImported = "sales.xlsx",
            .IncludeColumn = {"S", "N", "S"}, .ColumnName = {"Account", "Notes", "Amount"}, .ColumnType = {"int", "text", "money"}, .KeyColumn = {"S", "N", "N"}, .OriginalName = {"Cuenta", "Nota", "Importe"}}
        Dim byBook As CLS_FILE_VIRTUAL_CNF = Nothing, byTemplate As CLS_FILE_VIRTUAL_CNF = Nothing, replaced As CLS_FILE_VIRTUAL_CNF = Nothing, grid As DataTable = Nothing
        ' A book never imported: no file in its row.
        db.Query("insert into BookConfiguration (bookCode, Templatecode, bookName, incCol, colNAme, type) values (3, 709, 'Fresh', 'S', 'Id', 'int'); select 1")
        Dim fresh As CLS_FILE_VIRTUAL_CNF = Nothing, freshByBook As CLS_FILE_VIRTUAL_CNF = Nothing
        Dim msgs = Dialogs.Answering(Sub()
                                         fresh = New CLS_FILE_VIRTUAL_CNF(709)
                                         freshByBook = New CLS_FILE_VIRTUAL_CNF(3, 709, "Fresh")
                                         ' Saves the setting, reloads it by book, template and
                                         ' name, then saves again with Notes renamed Note.
                                         cnf.saveConf()
                                         byBook = New CLS_FILE_VIRTUAL_CNF(5, 704, "Sales's")
                                         byBook.ColumnName(1) = "Note"
                                         byBook.saveConf()
                                         byTemplate = New CLS_FILE_VIRTUAL_CNF(704)
                                         ' Drops the middle column and renames the third one Total
                                         ' before replacing the template's rows.
                                         grid = CLS_FILE_VIRTUAL_CNF.getConfigInfo(704)
                                         grid.Rows.RemoveAt(1)
                                         grid.Rows(1)("colNAme") = "Total"
                                         Assert.Equal(0, CLS_FILE_VIRTUAL_CNF.replaceConfigInfo(704, grid))
                                         replaced = New CLS_FILE_VIRTUAL_CNF(704)
                                     End Sub)
        Assert.Empty(msgs)
        For Each loaded In {byBook, byTemplate}
            ' Both load paths agree. ColumnCode lists the indexes flagged "S": with S, N, S that
            ' is 0,2.
            Assert.Equal({"5", "704", "Sheet1", "Sales's", "sales.xlsx", "S,N,S", "Account,Note,Amount", "int,text,money", "0,2", "S,N,N", "Cuenta,Nota,Importe"},
                         {loaded.bookCode.ToString, loaded.templateCode.ToString, loaded.WorkSheetName, loaded.BookName, loaded.lastFileImported,
                          String.Join(",", loaded.IncludeColumn), String.Join(",", loaded.ColumnName), String.Join(",", loaded.ColumnType), String.Join(",", loaded.ColumnCode),
                          String.Join(",", loaded.KeyColumn), String.Join(",", loaded.OriginalName)})
            ' saveConf stamps the import date, so it must be recent.
            Assert.True(loaded.lastImportDate > Now.AddMinutes(-5))
        Next
        For Each loaded In {fresh, freshByBook}
            ' The single column flagged S gives ColumnCode 0. With no file stored,
            ' lastFileImported is empty.
            Assert.Equal({"3", "Id", "0", ""}, {loaded.bookCode.ToString, String.Join(",", loaded.ColumnName), String.Join(",", loaded.ColumnCode), loaded.lastFileImported})
        Next
        ' The replace keeps the included flags but leaves origCol empty, so the Cuenta and Importe
        ' names are gone.
        Assert.Equal({"Account|S|", "Total|S|"}, Rows(CLS_FILE_VIRTUAL_CNF.getConfigInfo(704), "colNAme", "incCol", "origCol"))
        ' One bookCode for all the rows of a replace: loading by template gives them all back.
        Assert.Equal("Account,Total", String.Join(",", replaced.ColumnName))
    End Sub

    <Fact>
    Public Sub ExcelImportSettingsAndTemplateListsWork()
        ' Template 705 has commonTemplate -1 and 706 has 1. Its columns are inserted with idx 2
        ' before idx 1. Book 8 has two column rows, with IncludeColumn empty and "X", and book 9
        ' has no file.
        db.Query("insert into m_bk_books (code, description) values (1, 'Ledger'); insert into m_bk_books (code, description) values (2, 'Payroll'); " &
                 "insert into m_bk_topics (code, description) values (9, 'Sales'); " &
                 "insert into m_bk_tp_templates (code, description, topicCode, commonTemplate) values (705, 'Own', 9, -1); " &
                 "insert into m_bk_tp_templates (code, description, topicCode, commonTemplate) values (706, 'Common', 9, 1); " &
                 "insert into m_bk_tp_columns (templateCode, topicCode, code, description, idx) values (705, 9, 'B', 'Amount', 2); " &
                 "insert into m_bk_tp_columns (templateCode, topicCode, code, description, idx) values (705, 9, 'A', 'Account', 1); " &
                 "insert into bookImportintestation (templateCode, templateHeader, headergidx) values (705, 3, 0); " &
                 "insert into BookImportConfig (bookCode, templateCode, SheetName, bookname, lastfileimported, IncludeColumn, ColumnName, ColumnType, templateHeader, headergidx) values (8, 705, 'Hoja', 'Imported', 'in.xlsx', '', 'Id', 'int', 3, 2); " &
                 "insert into BookImportConfig (bookCode, templateCode, SheetName, bookname, lastfileimported, IncludeColumn, ColumnName, ColumnType, templateHeader, headergidx) values (8, 705, 'Hoja', 'Imported', 'in.xlsx', 'X', 'Name', 'text', 3, 1); " &
                 "insert into BookImportConfig (bookCode, templateCode, SheetName, bookname, IncludeColumn, ColumnName, ColumnType) values (9, 705, 'Hoja', 'Fresh', 'X', 'Id', 'int'); select 1")
        ' The include marker here is "X", so columns 0 and 2 are included.
        Dim cnf As New CLS_EXCEL_IMPORT_CNF With {.bookCode = 7, .templateCode = 705, .WorkSheetName = "Sheet1", .BookName = "Q1's", .lastFileImported = "q1.xlsx",
            .IncludeColumn = {"X", "", "X"}, .ColumnName = {"Account", "Note", "Amount"}, .ColumnType = {"int", "text", "money"}}
        Dim cols As New DataTable
        For Each c In {"description", "code", "type", "idx", "ColumnType"} : cols.Columns.Add(c) : Next
        cols.Rows.Add("Account", "A", "int", "1", "N")
        Dim byBook As CLS_EXCEL_IMPORT_CNF = Nothing, byTemplate As CLS_EXCEL_IMPORT_CNF = Nothing, all As CLS_EXCEL_IMPORT_LIST = Nothing, layout As DataTable = Nothing, replaced As DataTable = Nothing
        Dim fresh As CLS_EXCEL_IMPORT_CNF = Nothing
        Dim msgs = Dialogs.Answering(Sub()
                                         fresh = New CLS_EXCEL_IMPORT_CNF(9, 705, "Fresh")
                                         cnf.saveConf()
                                         ' Saving twice must not duplicate rows, because the list
                                         ' below still counts three columns for book 7.
                                         cnf.saveConf()
                                         byBook = New CLS_EXCEL_IMPORT_CNF(7, 705, "Q1's")
                                         ' Loading by template alone gives book 8. Its rows come
                                         ' back as Name, Id, and only Name, at index 0, carries
                                         ' "X".
                                         byTemplate = New CLS_EXCEL_IMPORT_CNF(705)
                                         ' Each saved setting is listed with its column count:
                                         ' book 7 has 3, book 8 has 2 and book 9 has 1.
                                         all = New CLS_EXCEL_IMPORT_LIST
                                         layout = CLS_EXCEL_IMPORT_CNF.getConfigInfo(705)
                                         Assert.Equal(0, CLS_EXCEL_IMPORT_CNF.replaceConfigInfo(705, cols))
                                         replaced = CLS_EXCEL_IMPORT_CNF.getConfigInfo(705)
                                     End Sub)
        Assert.Empty(msgs)
        Assert.Equal({"7", "Sheet1", "Q1's", "q1.xlsx", "X,,X", "Account,Note,Amount", "int,text,money", "0,2"},
                     {byBook.bookCode.ToString, byBook.WorkSheetName, byBook.BookName, byBook.lastFileImported, String.Join(",", byBook.IncludeColumn),
                      String.Join(",", byBook.ColumnName), String.Join(",", byBook.ColumnType), String.Join(",", byBook.ColumnCode)})
        Assert.True(byBook.lastImportDate > Now.AddMinutes(-5))
        ' A setting never imported (no file) loads whole.
        Assert.Equal({"9", "Id", "0", ""}, {fresh.bookCode.ToString, String.Join(",", fresh.ColumnName), String.Join(",", fresh.ColumnCode), fresh.lastFileImported})
        Assert.Equal({"8", "705", "Imported", "Name,Id", "0"},
                     {byTemplate.bookCode.ToString, byTemplate.templateCode.ToString, byTemplate.BookName, String.Join(",", byTemplate.ColumnName), String.Join(",", byTemplate.ColumnCode)})
        Assert.Equal({"7|Q1's|3", "8|Imported|2", "9|Fresh|1"}, all.list.Select(Function(c) c.bookCode & "|" & c.BookName & "|" & c.ColumnName.Length).OrderBy(Function(s) s).ToArray())
        ' The layout joins topic 9 and orders by idx, so A comes before B.
        Assert.Equal({"9|Sales|A|Account|1", "9|Sales|B|Amount|2"}, Rows(layout, "topicCode", "topicDescription", "column_code", "column_description", "idx"))
        ' replaceConfigInfo rewrote template 705's columns into the single row from cols, type and
        ' ColumnType included.
        Assert.Equal({"A|Account|int|1|N"}, Rows(db.Query("select * from m_bk_tp_columns where templateCode = 705"), "code", "description", "type", "idx", "ColumnType"))
        Assert.Equal({"9|Sales|A|Account|1"}, Rows(replaced, "topicCode", "topicDescription", "column_code", "column_description", "idx"))
        ' Both books are listed, code 2 first.
        Assert.Equal({"2", "1"}, Rows(CLS_EXCEL_IMPORT_LIST.getAllBookList(), "code"))
        ' commonTemplate -1 counts as an own template and 1 as a common one.
        Assert.Equal({"705|Own"}, Rows(CLS_EXCEL_IMPORT_LIST.getAllTemplatesList(), "code", "description"))
        Assert.Equal({"706|Common"}, Rows(CLS_EXCEL_IMPORT_LIST.getAllCommonTemplatesList(), "code", "description"))
    End Sub
End Class
