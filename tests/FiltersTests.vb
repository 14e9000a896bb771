Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook

<Collection("db")>
Public Class FiltersTests
    ''' <summary>
    ''' db.Query reads the filter tables directly to check what save wrote.
    ''' </summary>
    Private ReadOnly db As DatabaseFixture

    Public Sub New(fixture As DatabaseFixture)
        ' xUnit builds a new instance for each test, so checkBookStruct runs before every test;
        ' inside Answering, any message box it shows is caught instead of blocking.
        db = fixture
        ' The filters' internal book is made sure of, as a program does before using filters.
        Dialogs.Answering(Sub() Call New CLS_TEMPLATEFILTERS().checkBookStruct())
    End Sub

    ''' <summary>One filter row as the filter editor builds it in its panel.</summary>
    Private Shared Function Row(panel As Panel, field As String, type As String, op As String, value As Object, ask As Boolean, Optional concat As String = "AND") As CTRL_FILTRO
        ' The last argument is the row's index in the panel, so rows get 0, 1, … in the order they
        ' are made; it feeds NombreFiltro, e.g. "@rtf_user_0".
        Dim f As New CTRL_FILTRO(panel, field, field.ToLower, "1", type, 0, panel.Controls.Count)
        ' The concatenation is chosen by its text, the operator by its value.
        f.cboConcatena.SelectedIndex = f.cboConcatena.FindString(concat)
        f.cboOperador.SelectedValue = op
        ' Dates go to the date picker and everything else to the text box; Option Strict off lets
        ' the Object be assigned to Text.
        If TypeOf value Is Date Then f.dtpFiltro.Value = value Else f.txtFiltro.Text = value
        f.chkPreguntar.Checked = ask
        Return f
    End Function

    ''' <summary>
    ''' Each inner array holds field, type, operator, value, ask and an optional concatenation
    ''' (default "AND"); a fresh panel per call makes the indexes start at 0.
    ''' </summary>
    Private Function Save(templateId As Integer, ParamArray rows As Object()()) As Integer
        Dim panel As New Panel
        Dim f As New CLS_TEMPLATEFILTERS With {.TEMPLATEID = templateId, .FILTERSELECTION = "x", .FILTERDESCRIPTION = "filtro " & templateId,
            .FILTERCOLLECTION = rows.Select(Function(r) Row(panel, r(0), r(1), r(2), r(3), r(4), If(r.Length > 5, r(5), "AND"))).ToArray()}
        ' Save must show no message; FILTERID is read afterwards, once save has filled it.
        Assert.Empty(Dialogs.Answering(Sub() f.save()))
        Return f.FILTERID
    End Function

    <Fact>
    Public Sub SaveUpdateLoadListAndDeleteAFilter()
        Dim panel As New Panel
        ' MODIFIEDQUERY True is checked again after the reload and a second save.
        Dim f As New CLS_TEMPLATEFILTERS With {.TEMPLATEID = 40, .FILTERSELECTION = "NOMBRE = @NOMBRE_0", .FILTERDESCRIPTION = "Clientes viejos", .MODIFIEDQUERY = True,
            .FILTERCOLLECTION = {Row(panel, "NOMBRE", "System.String", "=", "Ana", True), Row(panel, "ALTA", "System.DateTime", ">=", #2/1/2024#, False, "OR")}}
        Dim first = 0, second = 0
        Dim loaded As CLS_TEMPLATEFILTERS = Nothing
        Assert.Empty(Dialogs.Answering(Sub()
                                           ' The first save inserts; the second, on the same
                                           ' object, updates that filter: same id, template moved
                                           ' from 40 to 41, and one header row for 41.
                                           first = f.save()
                                           f.FILTERSELECTION = "NOMBRE LIKE @NOMBRE_0"
                                           f.TEMPLATEID = 41
                                           f.FILTERDESCRIPTION = "Clientes"
                                           f.FILTERCOLLECTION(0).txtFiltro.Text = "An%"
                                           second = f.save()
                                           ' Loaded by id after the update, so it reflects the
                                           ' second save.
                                           loaded = New CLS_TEMPLATEFILTERS(first)
                                       End Sub))
        Assert.True(first > 0)
        Assert.Equal({first, first}, {f.FILTERID, second})
        Assert.Equal(1, db.Query("SELECT COUNT(*) FROM TemplateFilters_Enc WHERE tpl_id = 41").Rows(0)(0))
        ' Detail rows in creation order: field, concatenation, operator, value, ask as 1/0 and
        ' parameter name; the date is stored as its short date text, and the edited "An%" has
        ' replaced "Ana".
        Assert.Equal({"NOMBRE|AND|=|An%|1|@NOMBRE_0", "ALTA|OR|>=|" & #2/1/2024#.ToShortDateString & "|0|@ALTA_1"},
                     db.Query("SELECT * FROM TemplateFilters_Det WHERE rtf_id = " & first & " ORDER BY rtfd_id").Rows.Cast(Of DataRow).
                        Select(Function(r) String.Join("|", r("rtfd_field"), r("rtfd_concat"), r("rtfd_operator"), r("rtfd_value"), r("rtfd_ask"), r("rtfd_name"))).ToArray())
        Assert.Equal({"41", "NOMBRE LIKE @NOMBRE_0", "Clientes", "True"}, {loaded.TEMPLATEID.ToString, loaded.FILTERSELECTION, loaded.FILTERDESCRIPTION, loaded.MODIFIEDQUERY.ToString})
        ' Reloaded rows rebuild the controls: lowercase description, date shown in the picker, ask
        ' flag restored.
        Assert.Equal({"NOMBRE|nombre|AND|=|An%|True", "ALTA|alta|OR|>=|" & #2/1/2024#.ToShortDateString & "|False"},
                     loaded.FILTERCOLLECTION.Select(Function(c) String.Join("|", c.nomCampo, c.descCampos, c.cboConcatena.Text, c.cboOperador.SelectedValue,
                        If(c.dtpFiltro.Visible, c.dtpFiltro.Value.ToShortDateString, c.txtFiltro.Text), c.chkPreguntar.Checked)).ToArray())
        ' getAllFilters with a template id lists only that template's filters.
        Assert.Equal({first}, CLS_TEMPLATEFILTERS.getAllFilters(41).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("rtf_id"))).ToArray())
        ' The loaded filter saved as it is keeps its modified-query flag.
        Assert.Empty(Dialogs.Answering(Sub() loaded.save()))
        Assert.True(CBool(db.Query("SELECT rtf_modified_query FROM TemplateFilters_Enc WHERE rtf_id = " & first).Rows(0)(0)))

        ' Deletion is logical: the filter drops out of both listings, but its two detail rows
        ' stay, flagged rtfd_deleted = 1.
        Assert.Empty(Dialogs.Answering(Sub() CLS_TEMPLATEFILTERS.deletelogic(first)))
        Assert.Equal(0, CLS_TEMPLATEFILTERS.getAllFilters(41).Rows.Count)
        Assert.DoesNotContain(first, CLS_TEMPLATEFILTERS.getAllFilters().Rows.Cast(Of DataRow).Select(Function(r) CInt(r("rtf_id"))))
        Assert.Equal(2, db.Query("SELECT COUNT(*) FROM TemplateFilters_Det WHERE rtfd_deleted = 1 AND rtf_id = " & first).Rows(0)(0))
    End Sub

    <Fact>
    Public Sub AsksTheMarkedRowsAndBuildsTheWhere()
        ' Three rows are marked to ask; ESTADO is not, and it is joined with OR.
        Dim id = Save(42, {"NOMBRE", "System.String", "=", "", True}, {"EDAD", "System.Int16", "BETWEEN", "", True},
                      {"ALTA", "System.DateTime", ">=", Today, True}, {"ESTADO", "System.String", "=", "A", False, "OR"})
        Dim seen As String = Nothing
        Dim where As String = Nothing
        ' getTemplateFilterString opens one dialog with a CTRL_SELFILTRO for each asked row, in
        ' saved order.
        Assert.Empty(Dialogs.Answering(Sub() where = CLS_TEMPLATEFILTERS.getTemplateFilterString(id),
            Sub(form)
                Dim rows = Dialogs.Find(Of Panel)(form, "pnlPanel").Controls.Cast(Of CTRL_SELFILTRO)().ToList()
                ' Records each asked row's description, operator and whether it shows a date
                ' picker or a text box.
                seen = String.Join(" ", rows.Select(Function(r) r.Controls("txtNomCampo").Text & ":" & r.Controls("txtOperador").Text & ":" & If(r.dtpFiltro.Visible, "date", "text")))
                rows(0).txtFiltro.Text = "O'Neil"
                rows(1).txtFiltro.Text = "18 AND 30"
                rows(2).dtpFiltro.Value = #3/15/2024#
                Dialogs.Find(Of Button)(form, "btnAplicar").PerformClick()
            End Sub))
        Assert.Equal("nombre:=:text edad:BETWEEN:text alta:>=:date", seen)
        ' Trace: O'Neil becomes 'O''Neil'; the BETWEEN range stays bare and is followed by two
        ' spaces; the date is quoted as short date text; the unasked ESTADO row keeps its stored
        ' "A"; each row's concatenation joins it to the previous one, so the first row's AND is
        ' left out and ESTADO comes in with OR.
        Assert.Equal("NOMBRE ='O''Neil' AND EDAD BETWEEN 18 AND 30  AND ALTA >= '" & #3/15/2024#.ToShortDateString & "' OR ESTADO ='A'", where)
    End Sub

    <Fact>
    Public Sub WithNoRowToAskNoDialogOpens()
        ' Neither row is marked to ask.
        Dim id = Save(43, {"ESTADO", "System.String", "=", "A", False}, {"EDAD", "System.Int16", ">", "20", False})
        Dim where As String = Nothing, opened As String = Nothing
        Assert.Empty(Dialogs.Answering(Sub() where = CLS_TEMPLATEFILTERS.getTemplateFilterString(id),
                                       Sub(form)
                                           opened = form.Name
                                           form.Close()
                                       End Sub))
        ' opened stays Nothing, so the answer callback never ran and no form opened.
        Assert.Null(opened)
        ' Stored values are used as they are; even the Int16 value is quoted, as '20'.
        Assert.Equal("ESTADO ='A' AND EDAD >'20'", where)
    End Sub

    <Fact>
    Public Sub FilterRowAndAskedRowAsBuilt()
        Dim panel As New Panel
        ' A text row joined with OR and asked, and a date row not asked.
        Dim text = Row(panel, "rtf_user", "System.String", "LIKE", "", True, "OR")
        Dim fecha = Row(panel, "rtf_dateupd", "System.DateTime", "<=", #1/1/2020#, False)
        ' The operator list binds DataRowView items, eight operators in this order.
        Assert.Equal({"=", "<>", ">", ">=", "<", "<=", "LIKE", "BETWEEN"}, text.cboOperador.Items.Cast(Of DataRowView).Select(Function(r) r("Operador")).ToArray())
        Assert.Equal({"AND", "OR"}, text.cboConcatena.Items.Cast(Of String).ToArray())
        ' The text row shows the text box and the date row the picker; both start with environment
        ' variable "None"; parameter names follow the panel index, and the second row sits 38
        ' below the first.
        Assert.Equal({"OR|True|True|False|None|@rtf_user_0|0", "AND|False|False|True|None|@rtf_dateupd_1|38"},
                     {text, fecha}.Select(Function(c) String.Join("|", c.cboConcatena.Text, c.chkPreguntar.Checked, c.txtFiltro.Visible, c.dtpFiltro.Visible,
                                                                   c.EnvironmentVariablesComboBoxEdit.Text, c.NombreFiltro, c.Top)).ToArray())
        ' Tab_Enc is the table the F4 help reads its values from.
        text.Tab_Enc = "TemplateFilters_Enc"
        ' An environment variable fills the asked row: Usuario gives the current user, "tester"
        ' here, and FechaActual gives today's date.
        text.EnvironmentVariablesComboBoxEdit.SelectedIndex = Common.EntityObjects.CLS_EnvironmentVariables.eVariable.Usuario
        fecha.EnvironmentVariablesComboBoxEdit.SelectedIndex = Common.EntityObjects.CLS_EnvironmentVariables.eVariable.FechaActual
        Dim area As New Panel
        Dim bar As New StatusBar
        bar.Panels.AddRange({New StatusBarPanel, New StatusBarPanel})
        Dim asked = {New CTRL_SELFILTRO(area, text, bar), New CTRL_SELFILTRO(area, fecha, bar)}
        For Each a In asked
            ' addControl places each row in area at tops 20 and 60, with the operator box disabled
            ' and the field name copied from the filter row.
            a.addControl()
        Next
        Assert.Equal({"rtf_user|LIKE|False|tester|True|20", "rtf_dateupd|<=|False|" & Today.ToShortDateString & "|False|60"},
                     asked.Select(Function(a) String.Join("|", a.Controls("txtNomCampo").Text, a.Controls("txtOperador").Text, a.Controls("txtOperador").Enabled,
                                                          If(a.dtpFiltro.Visible, a.dtpFiltro.Value.ToShortDateString, a.txtFiltro.Text), a.txtFiltro.Visible, a.Top)).ToArray())
        ' A second user value, so the help list holds more than one entry.
        db.Query("INSERT INTO TemplateFilters_Enc (rtf_user, tpl_id, rtf_filter, rtf_querydesc) VALUES ('helga', 99, 'x', 'y')")
        Dim listed As String = Nothing
        ' OnKeyDown is protected, so it is reached by reflection; F4 in the value box opens the
        ' help form.
        Assert.Empty(Dialogs.Answering(Sub() GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                                                Invoke(asked(0).txtFiltro, {New KeyEventArgs(Keys.F4)}),
            Sub(form)
                Dim grid = form.Controls.OfType(Of DataGridView).First()
                ' Records the form title and the listed values, sorted here by the test, before
                ' one is chosen.
                listed = form.Text & ": " & String.Join(",", grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value).OrderBy(Function(v) v))
                ' Selecting "helga" and clicking the form's button copies it back into the asked
                ' row's text box.
                grid.CurrentCell = grid.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells(0).Value = "helga").Cells(0)
                form.Controls.OfType(Of Button).First().PerformClick()
            End Sub))
        Assert.Equal("Ayuda General: rtf_user: helga,tester", listed)
        Assert.Equal("helga", asked(0).txtFiltro.Text)
    End Sub

    <Fact>
    Public Sub CheckBookStructMakesTheFiltersBookOnce()
        ' A second run after the constructor's must not make the book again, so one DOCUMENTO row
        ' remains.
        Assert.Empty(Dialogs.Answering(Sub() Call New CLS_TEMPLATEFILTERS().checkBookStruct()))
        ' The book id looked up by name matches the class's own lookup, along with its two table
        ' names.
        Dim book = CLS_INTERNALBOOKSTRUCT.getInternalBookId(CLS_TEMPLATEFILTERS.bookName_)
        Assert.True(book > 0)
        Assert.Equal({book.ToString, "TemplateFilters_Enc", "TemplateFilters_Det"}, {CLS_TEMPLATEFILTERS.getInternalBookId().ToString, CLS_TEMPLATEFILTERS.getEncTableName(), CLS_TEMPLATEFILTERS.getDetTableName()})
        Assert.Equal(1, db.Query("SELECT COUNT(*) FROM DOCUMENTO WHERE DESC_DOC = 'TemplateFilters_Sist'").Rows(0)(0))
    End Sub
End Class
