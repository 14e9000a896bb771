Imports LORVAVEX.MINETRA.CoreFoundation.eBook

''' <summary>
''' The "db" collection shares one DatabaseFixture, so these tests use one database and run one
''' after another rather than alongside the other classes in the collection.
''' </summary>
<Collection("db")>
Public Class ReportsWorkspaceTests
    Private ReadOnly db As DatabaseFixture

    Public Sub New(fixture As DatabaseFixture)
        db = fixture
    End Sub

    ''' <summary>An area whose header table is tabEnc and a workspace block in it (template 7); gives back the block's id.</summary>
    Private Function NewBlock(des As String, tabEnc As String, Optional cols As String = "", Optional vals As String = "") As Integer
        ' The new area's key is one above the highest CVE_AREA_BLOQUE. On an empty BLOQUES_AREAS,
        ' MAX gives NULL and so does the key.
        db.Query("INSERT INTO BLOQUES_AREAS (CVE_AREA_BLOQUE, TAB_ENC, TAB_DET) SELECT MAX(CVE_AREA_BLOQUE) + 1, '" & tabEnc & "', '' FROM BLOQUES_AREAS")
        ' cols and vals are pasted into the SQL as they are. cols must start with ", " and vals
        ' must give one value per name in cols, in the same order, e.g. ", TAB_ENC" with ",
        ' 'SRC_2025'". MAX picks the area inserted just before. The second statement of the batch
        ' returns the block's identity.
        Return CInt(db.Query("INSERT INTO BLOQUES (DES_BLOQ, CVE_DOC, AREATRABAJO, AREA" & cols & ") SELECT '" & des & "', 7, 1, MAX(CVE_AREA_BLOQUE)" & vals &
                             " FROM BLOQUES_AREAS SELECT CAST(SCOPE_IDENTITY() AS INT)").Rows(0)(0))
    End Function

    ''' <summary>A workspace report of the block with one question; gives back its id.</summary>
    Private Function NewReport(block As Integer, query As String, chain As String, question As String) As Integer
        ' The chain is stored in SQL_CONSULTA1 and the query in reporte1: note the order differs
        ' from the parameters. The description is "WS" plus the block id, and IDTABLERO is the
        ' block.
        Dim id = CInt(db.Query("INSERT INTO CONSULTAS (Descripcion, SQL_CONSULTA1, reporte1, IDTABLERO) VALUES ('WS" & block & "', '" & chain & "', '" & query & "', " & block & ") SELECT CAST(SCOPE_IDENTITY() AS INT)").Rows(0)(0))
        ' question supplies the last seven values as raw, already quoted SQL, in column order,
        ' e.g. "'@X', 'X', '=', 'TX', '', 'X', ''".
        db.Query("INSERT INTO CONSULTAS_PREGUNTAS (ID_CONF, VARIABLE, DESCRIPCION, COMPARATIVO, TIPO_DATO, TABLADATO, CAMPO, DEFVALUE) VALUES (" & id & ", " & question & ")")
        Return id
    End Function

    ''' <summary>The filter rows a dialog shows.</summary>
    Private Shared Function Rows(form As Control) As List(Of CTRL_SELFILTRO)
        ' The True argument searches nested controls for every panel named pnlAreaTrabajo. Only
        ' their direct CTRL_SELFILTRO children are taken, in control order.
        Return form.Controls.Find("pnlAreaTrabajo", True).SelectMany(Function(p) p.Controls.OfType(Of CTRL_SELFILTRO)).ToList()
    End Function

    ''' <summary>Types each value into its row and accepts the dialog.</summary>
    Private Shared Sub Answer(form As Form, ParamArray values As String())
        Dim r = Rows(form)
        For i = 0 To values.Length - 1
            ' Values go to rows by position, so giving more values than there are rows throws. A
            ' row showing its date picker gets the value parsed with the invariant culture, which
            ' reads "06/30/2023" month first; any other row gets it as text.
            If r(i).dtpFiltro.Visible Then r(i).dtpFiltro.Value = Date.Parse(values(i), Globalization.CultureInfo.InvariantCulture) Else Dialogs.Find(Of TextBox)(r(i), "txtFiltro").Text = values(i)
        Next
        Dialogs.Find(Of Button)(form, "btnAceptar").PerformClick()
    End Sub

    <Fact>
    Public Sub ReportIsSavedLoadedAskedRunAsProcedureFoundAndDeleted()
        db.Query("CREATE TABLE RPT_VENTAS (Zona VARCHAR(10), Importe INT) INSERT INTO RPT_VENTAS VALUES ('N', 5), ('S', 7), ('N', 1)")
        Dim rep As New CLS_Reportes With {.Nombre = "VENTAS_ZONA", .Cadena = "LIBR 3", .Tablero = 9101, .SentenciaSql = "SELECT Zona FROM RPT_VENTAS WHERE Zona <> 'X'"}
        ' A new report is inserted and its id returned. The second Save of the same object updates
        ' that row, as the unchanged id and the count of 1 show.
        Dim id = rep.Save()
        Assert.True(id > 0)
        rep.SentenciaSql = "SELECT Zona, SUM(Importe) AS Total FROM RPT_VENTAS WHERE Zona IN (SELECT Zona FROM RPT_VENTAS WHERE Importe > 6) GROUP BY Zona"
        Assert.Equal(id, rep.Save())
        Assert.Equal(1, CInt(db.Query("SELECT COUNT(*) FROM CONSULTAS WHERE Descripcion = 'VENTAS_ZONA'").Rows(0)(0)))
        ' The question is added by hand after saving, so that dtVariables can be checked against a
        ' known row.
        db.Query("INSERT INTO CONSULTAS_PREGUNTAS (ID_CONF, VARIABLE, DESCRIPCION, COMPARATIVO, TIPO_DATO, TABLADATO, CAMPO, DEFVALUE) VALUES (" & id & ", '@ZONA', 'Zona', '=', 'TX', 'RPT_VENTAS', 'Zona', 'N')")

        Dim loaded As New CLS_Reportes(id)
        ' Estatus is never set here; its "A" comes from the stored row.
        Assert.Equal({"VENTAS_ZONA", rep.SentenciaSql, "LIBR 3", "A"}, {loaded.Nombre, loaded.SentenciaSql, loaded.Cadena, loaded.Estatus})
        Assert.Equal(9101, loaded.Tablero)
        Assert.False(loaded.Basico)
        ' Each call gives its connection back: on one pooled connection the next call still gets it.
        Dim conf As DataTable = Nothing, all As DataTable = Nothing, vars As DataTable = Nothing
        Assert.Empty(db.OnOnePooledConnection(Sub()
                                                  conf = CLS_Reportes.getReportConf(id)
                                                  all = CLS_Reportes.getAllReports()
                                                  vars = loaded.dtVariables()
                                              End Sub))
        Assert.Equal(1, conf.Rows.Count)
        Assert.Contains(id, all.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("id"))))
        Assert.Equal("@ZONA", vars.Rows.Cast(Of DataRow).Single()("VARIABLE"))

        Dim sp = ""
        For i = 1 To 2   ' created, then dropped and created again
            ' Answering returns the texts of messages shown while the code runs. An empty result
            ' means neither the first creation nor the second drop-and-create raised one.
            Assert.Empty(Dialogs.Answering(Sub() sp = CLS_Reportes.createStoredProcedure(loaded.Nombre, loaded.SentenciaSql, "TST")))
        Next
        ' The procedure name is "usp_" plus the report name, "_" and the third argument.
        Assert.Equal("usp_RPT_VENTAS_ZONA_TST", sp)
        Dim ran = db.Query("EXEC " & sp)
        ' Only zone S has a row with Importe above 6 (7), so the subquery keeps S alone. The N
        ' rows (5 and 1) are left out, giving one row S with a total of 7.
        Assert.Equal("S", ran.Rows.Cast(Of DataRow).Single()("Zona"))
        Assert.Equal(7, CInt(ran.Rows(0)("Total")))

        ' For the same stored name, the flag alone turns the answer from True to False.
        Assert.True(CLS_Reportes.validateExistingReport("VENTAS_ZONA", True))
        Assert.False(CLS_Reportes.validateExistingReport("VENTAS_ZONA", False))
        Assert.Equal(id, CLS_Reportes.findByWS(9101).Id)
        ' deletelog returns the 1 row it removed. After that, findByWS finds nothing and loading
        ' by id shows the message below.
        Assert.Equal(1, loaded.deletelog())
        Assert.Null(CLS_Reportes.findByWS(9101))
        Assert.Equal({"Sistema: No existe la consulta del reporte."}, Dialogs.Answering(Sub() rep = New CLS_Reportes(id)).Select(Function(m) m.Trim))
        ' An object with an Id of 9999 but no matching row is not inserted: Save gives 0.
        Assert.Equal(0, New CLS_Reportes With {.Id = 9999, .Nombre = "NO_ESTA", .Cadena = "LIBR 3", .SentenciaSql = "SELECT 1"}.Save())
    End Sub

    <Fact>
    Public Sub WorkspaceOpensOnItsHeaderTableThenOnThePerUserOne()
        ' On the first opening there is neither a WSA_TST table nor a saved run, so the workspace
        ' stays on its header table WSA and objSessWS is Nothing.
        Dim block = NewBlock("WS_ABRIR", "WSA")
        Dim rep = NewReport(block, "SELECT Account FROM WSA", "", "'@X', 'X', '=', 'TX', '', 'X', ''")
        db.Query("CREATE TABLE WSA (Account VARCHAR(20), Saldo INT)")
        Dim ws As CLS_WORKSPACE = Nothing
        Assert.Empty(Dialogs.Answering(Sub() ws = New CLS_WORKSPACE(block)))
        Assert.Equal({"WS_ABRIR", "WSA"}, {ws.Book.DES_BLOQ, ws.TableName})
        Assert.Equal(rep, ws.objReport.Id)
        Assert.Null(ws.objSessWS)

        ' Once the table named header plus "_" plus the user (TST) exists and a run is saved for
        ' the report, a new CLS_WORKSPACE opens on that table and carries the run.
        db.Query("CREATE TABLE WSA_TST (Account VARCHAR(20), Saldo INT, Encrip INT)")
        Dim run = New CLS_SESS_WS With {.WSReport_Id = rep, .Chain = "LIBR 1", .SqlStatement = "SELECT 1"}.Save()
        Dim struct As DataTable = Nothing
        Assert.Empty(Dialogs.Answering(Sub()
                                           ws = New CLS_WORKSPACE(block)
                                           struct = ws.getTableStruct()
                                       End Sub))
        Assert.Equal("WSA_TST", ws.TableName)
        Assert.Equal(run, ws.objSessWS.Id)
        ' getTableStruct gives the per-user table's columns, Encrip included, with no rows.
        Assert.Equal({"Account", "Saldo", "Encrip"}, struct.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        Assert.Empty(struct.Rows)
    End Sub

    <Fact>
    Public Sub WorkspaceReportRerunsWithFilterValuesAndWithRenamedDetailBooks()
        ' Of the two MOVS rows, only account 4000 has Anio 2026, so answering 2026 leaves one row
        ' to show.
        db.Query("CREATE TABLE MOVS (Account VARCHAR(20), Descripcion VARCHAR(50), Saldo INT, Anio INT) INSERT INTO MOVS VALUES ('4000', 'Caja', 5, 2026), ('4100', 'Bancos', 9, 2025)")
        For Each t In {"WSR", "WSR_TST"}
            ' The header table and the per-user table share the workspace columns, so the check
            ' below can see the refresh stamp both.
            db.Query("CREATE TABLE " & t & " (Account VARCHAR(20), Descripcion VARCHAR(50), Saldo INT, CVE_DOC INT, Encrip INT, [User] VARCHAR(10)) INSERT INTO " & t & " (Account, Descripcion) VALUES ('4000', 'Caja'), ('4100', 'Bancos')")
        Next
        db.Query("CREATE TABLE DET_OLD_A (Account VARCHAR(20)) CREATE TABLE DET_NEW_A (Account VARCHAR(20)) CREATE TABLE SCHA_MAP (LINEA INT, TABLA VARCHAR(20)) INSERT INTO SCHA_MAP VALUES (1, 'NEW')")
        Dim block = NewBlock("WS_REFRESH", "WSR")
        NewBlock("SCH_A", "SCHA_MAP")
        ' The linked block's id goes into the chain's Links, and its header table DET_OLD_A is the
        ' one named in the report query.
        Dim linked = NewBlock("D1A_OLD_0001", "DET_OLD_A")
        ' After ModifyTables with "MX" and "1", the query names DET_NEW_A, the header table of
        ' this block, in place of DET_OLD_A.
        Dim target = NewBlock("NEWARPTMX1", "DET_NEW_A")
        NewBlock("NEWBRPTMX1", "DET_NEW_B")
        NewBlock("NEWCRPTMX1", "DET_NEW_C")
        Dim chain = "<InfoXML><Book><Field2>WS</Field2></Book><Links><Field5>" & linked & "</Field5></Links></InfoXML>"
        Dim rep = NewReport(block, "SELECT Account, Descripcion, Saldo FROM MOVS WHERE Anio = @ANIO AND Account NOT IN (SELECT Account FROM DET_OLD_A)", chain,
                            "'@ANIO', 'Año', '=', 'INTEGER', '', 'Anio', '2025'")
        Dim ws As CLS_WORKSPACE = Nothing
        Assert.Empty(Dialogs.Answering(Sub() ws = New CLS_WORKSPACE(block)))
        Dim ok = False
        ' refresh asks the report's question in a filter dialog, and the handler answers 2026 to
        ' its one row.
        Assert.Empty(Dialogs.Answering(Sub() ok = ws.refresh(), Sub(f) Answer(f, "2026")))
        Assert.True(ok)
        Dim saved = CLS_SESS_WS.Find(rep)
        ' @ANIO is replaced by the answer in quotes, '2026', although the question's type is
        ' INTEGER.
        Assert.Equal("SELECT Account, Descripcion, Saldo FROM MOVS WHERE Anio = '2026' AND Account NOT IN (SELECT Account FROM DET_OLD_A)", saved.SqlStatement)
        Assert.Equal("==Año=2026", saved.FilterSelection)
        For Each t In {"WSR", "WSR_TST"}
            ' Every row of both tables gets Encrip set to the block id, User to TST and CVE_DOC to
            ' 7, the template NewBlock gives the block.
            Assert.All(db.Query("SELECT Encrip, [User], CVE_DOC FROM " & t).Rows.Cast(Of DataRow), Sub(r) Assert.Equal({CObj(block), "TST", 7}, r.ItemArray))
        Next

        ' A session row for TST is needed so the answer can be kept as a session variable and read
        ' back below.
        Dim session = CInt(db.Query("INSERT INTO user_sessions ([user]) VALUES ('TST') SELECT CAST(SCOPE_IDENTITY() AS INT)").Rows(0)(0))
        Dim books As New CTRL_REPORTBOOKSINFO("LIBR " & target, New Panel)
        books.addControl()
        Dim shown As Control = Nothing
        ' ModifyTables shows the very books control passed in (Assert.Same below) inside a dialog,
        ' and its questions are answered with 2026 again.
        Assert.Empty(Dialogs.Answering(Sub() ok = ws.ModifyTables(books, CStr(session), "MX", "1"),
                                       Sub(f)
                                           shown = Dialogs.Find(Of CTRL_REPORTBOOKSINFO)(f, "CTRL_REPORTBOOKSINFO")
                                           Answer(f, "2026")
                                       End Sub))
        Assert.True(ok)
        Assert.Same(books, shown)
        saved = CLS_SESS_WS.Find(rep)
        ' Only the detail book changes: DET_OLD_A becomes DET_NEW_A, and the answered filter stays
        ' in place.
        Assert.Equal("SELECT Account, Descripcion, Saldo FROM MOVS WHERE Anio = '2026' AND Account NOT IN (SELECT Account FROM DET_NEW_A)", saved.SqlStatement)
        ' ActualPrompts joins the two last arguments with a space.
        Assert.Equal("MX 1", saved.ActualPrompts)
        Dim found As Boolean
        Assert.Equal("2026", New CLS_SESS_VARS(CStr(session)).getVar("@ANIO", found))

        ' A scheme line with no row in the scheme book has no detail book: that is said, and nothing is rebuilt.
        Dim msgs = Dialogs.Answering(Sub() ok = ws.ModifyTables(books, CStr(session), "MX", "2"), Sub(f) Answer(f, "2026"))
        Assert.False(ok)
        ' The message is compared after trimming, and only the first one is checked.
        Assert.Equal(": No se definió el bloque de detalle para el workspace en cuestión", msgs(0).Trim)
    End Sub

    <Fact>
    Public Sub BlockWorkspaceTableIsRebuiltFromItsQueryWithFiltersAndReplacedBooks()
        ' Both source tables hold the same three rows. The first row's Importe is the year taken
        ' from the table name, 2025 or 2026. The second is zone s with CONS 4, and the third is
        ' zone n dated 2030.
        For Each t In {"SRC_2025", "SRC_2026"}
            db.Query("CREATE TABLE " & t & " (CVE_DOC INT, CONS INT, BG INT, CVE_BLOQ INT, FOL_ACT INT, BG_IMPORT INT, ULT_PASW INT, ULT_ACC DATETIME, AUTHOR_UPDATE VARCHAR(10), Zona VARCHAR(10), Importe INT)")
            db.Query("INSERT INTO " & t & " (CVE_DOC, CONS, CVE_BLOQ, Zona, Importe, ULT_ACC) VALUES (2, 50003, 4, 'n', " & t.Substring(4) & ", '2023-06-01'), (2, 4, 4, 's', 1, '2023-06-01'), (2, 50004, 4, 'n', 100, '2030-01-01')")
        Next
        db.Query("CREATE TABLE ELB_WSL (CVE_DOC INT, CONS INT, BG INT, CVE_BLOQ INT, FOL_ACT INT, BG_IMPORT INT, ULT_PASW INT, ULT_ACC DATETIME, AUTHOR_UPDATE VARCHAR(10), Zona VARCHAR(10), Importe INT)")
        ' The 77 in the name is the cve_campo value the block receives below. Its two rows are the
        ' questions asked: a zone and a date upper bound on ULT_ACC.
        db.Query("CREATE PROCEDURE eBookmisProcess77 AS SELECT '@ZONA' AS VARIABLE, 'Zona' AS DESCRIPCION, '=' AS COMPARATIVO, 'TX' AS TIPO_DATO, '' AS TABLADATO, 'Zona' AS CAMPO, 'S' AS DEFVALUE UNION ALL SELECT '@HASTA', 'Hasta', '<=', 'F', '', 'ULT_ACC', ''")
        ' BLOQUES.TAB_ENC is set to the source table SRC_2025, while the area's header table stays
        ' WSL. The query uses @ZONA bare and wraps the date placeholder in %%%.
        Dim id = NewBlock("WS_LIBRO", "WSL", ", TAB_ENC, AREA_TRABAJO, cve_campo, ReportEncrypt", ", 'SRC_2025', 'SELECT * FROM SRC_2025 WHERE Zona = @ZONA AND ULT_ACC <= %%%@HASTA%%%', 77, 1")
        ' The report table is read through a view named after the block id, which sums ELB_WSL by
        ' zone.
        db.Query("CREATE VIEW eLbMisProcess" & id & " AS SELECT Zona, SUM(Importe) AS Total, MAX(CONS) AS Cons, MAX(ULT_PASW) AS Libro, MAX(CVE_DOC) AS Doc, MAX(AUTHOR_UPDATE) AS Autor FROM ELB_WSL GROUP BY Zona")
        Dim block As New CLS_BLOQUE(id)

        Assert.Empty(Dialogs.Answering(Sub() block.refreshWorkSpace(True),
                                       Sub(f)
                                           ' Passing True also shows the book replacement dialog:
                                           ' answering SRC_2026 swaps the source table. The
                                           ' question dialog gets zone n and a date.
                                           If TypeOf f Is frmRemplaceBooksinWS Then Answer(f, "SRC_2026") Else Answer(f, "n", "06/30/2023")
                                       End Sub))
        Dim report = block.getWorkSpaceReportTable()
        ' One n row remains, since the 2030 one lies past 06/30/2023. Its total is 2026, taken
        ' from SRC_2026. The copied row holds block id, 7 and TST in place of the source's
        ' ULT_PASW, CVE_DOC and AUTHOR_UPDATE, and its Cons is pinned at 3 where the source row
        ' holds 50003.
        Assert.Equal({"n", 2026, 3, id, 7, "TST"}, report.Rows.Cast(Of DataRow).Single().ItemArray.Select(Function(v) If(TypeOf v Is String, v, CInt(v))))

        ' The date answered is written month first ('06/30/2023') and compared with the datetime column: the 2030 row stays out.
        Assert.Empty(Dialogs.Answering(Sub() block.refreshWorkSpace(), Sub(f) Answer(f, "n", "06/30/2023")))
        ' Without True no book dialog appears, and the stored query still reads SRC_2025, so the
        ' total is 2025.
        Assert.Equal(2025, CInt(block.getWorkSpaceReportTable().Rows.Cast(Of DataRow).Single()("Total")))

        ' A query that names its columns, AUTHOR_UPDATE among them, runs as written.
        db.Query("UPDATE BLOQUES SET AREA_TRABAJO = 'SELECT CVE_DOC, CONS, BG, CVE_BLOQ, FOL_ACT, BG_IMPORT, ULT_PASW, ULT_ACC, AUTHOR_UPDATE, Zona, Importe FROM SRC_2025 WHERE Zona = @ZONA' WHERE CVE_BLOQ = " & id)
        Assert.Empty(Dialogs.Answering(Sub() block.refreshWorkSpace(), Sub(f) Answer(f, "s", "06/30/2023")))
        ' Zone s has one row, Importe 1, so Zona and Total read "s|1".
        Assert.Equal("s|1", String.Join("|", block.getWorkSpaceReportTable().Rows.Cast(Of DataRow).Single().ItemArray.Take(2)))
    End Sub

    <Fact>
    Public Sub ReportBooksShowThePrintedBookAndEveryNumberedOne()
        Dim printed = NewBlock("LIBRO IMPRESO", "X")
        Dim first = NewBlock("NUMERADO UNO", "X")
        Dim second = NewBlock("NUMERADO DOS", "X")
        Dim panel As New Panel
        ' The chain names one printed book after LIBR and the numbered ones after NUMERADO EN,
        ' joined by OR.
        Dim ctrl As New CTRL_REPORTBOOKSINFO("LIBR " & printed & " AND NUMERADO EN " & first & " OR " & second, panel)
        Assert.Empty(Dialogs.Answering(Sub() ctrl.addControl()))
        Assert.Same(panel, ctrl.Parent)
        Assert.Equal("LIBRO IMPRESO", Dialogs.Find(Of Label)(ctrl, "Label5").Text)
        Assert.Equal({"NUMERADO UNO", "NUMERADO DOS", ""}, Dialogs.Find(Of TextBox)(ctrl, "TextBox2").Lines)
        ' The printed book's ForDeleted is True and each numbered book's is False.
        Assert.Equal({printed & "True", first & "False", second & "False"}, ctrl.BOOKS.Rows.Cast(Of DataRow).Select(Function(r) r("Cod_Libr") & r("ForDeleted")))
    End Sub

    <Fact>
    Public Sub UnsavedReportIsNeitherSavedWithoutItsTextsNorDeleted()
        Dim rep As New CLS_Reportes With {.Nombre = "SIN_TEXTO"}
        ' A report with a name but no chain or query is not saved: Save gives 0 and, as checked
        ' below, no row is written.
        Assert.Equal(0, rep.Save())
        Dim deleted = -1
        ' Deleting a report that was never saved shows this message and returns 0.
        Assert.Equal({"Eliminaciones: No se pueden eliminar reportes que no se han guardado."}, Dialogs.Answering(Sub() deleted = rep.deletelog()).Select(Function(m) m.Trim))
        Assert.Equal(0, deleted)
        Assert.Empty(db.Query("SELECT id FROM CONSULTAS WHERE Descripcion = 'SIN_TEXTO'").Rows)
    End Sub

    <Fact>
    Public Sub ModifyTablesWithTheBooksAloneGivesTheAnswerOfTheQuestionsDialog()
        Dim bare = NewBlock("WS_SIN_REPORTE", "WSN")
        Dim block = NewBlock("WS_CORTO", "WSC")
        NewReport(block, "SELECT Account FROM WSC WHERE Account <> ?@CTA?", "LIBR 1", "'@CTA', 'Cuenta', '<>', 'TX', '', 'Account', '0'")
        db.Query("CREATE TABLE WSC (Account VARCHAR(20)) CREATE TABLE WSC_TST (Account VARCHAR(20), CVE_DOC INT, Encrip INT, [User] VARCHAR(10))")
        Dim results As New List(Of Boolean)
        Dim msgs = Dialogs.Answering(Sub()
                                         ' results.Count tells which call a dialog belongs to. The
                                         ' block with no report only shows the notice. During the
                                         ' second call the count is 1, so its dialog is cancelled;
                                         ' during the third it is 2, so 9 is answered.
                                         For Each id In {bare, block, block}
                                             results.Add(New CLS_WORKSPACE(id).ModifyTables(New CTRL_REPORTBOOKSINFO("", New Panel)))
                                         Next
                                     End Sub,
                                     Sub(f)
                                         If results.Count = 1 Then f.CancelButton.PerformClick() Else Answer(f, "9")
                                     End Sub)
        Assert.Equal({"Aviso: El workspace no tiene reporte asignado, solicitálo al administrador."}, msgs.Select(Function(m) m.Trim))
        ' With the empty chain, the result is the outcome of the questions dialog: False when
        ' cancelled, True when accepted.
        Assert.Equal({False, False, True}, results)
    End Sub

    <Fact>
    Public Sub DialogsShowOneRowPerQuestionAndCancelLeavesEverythingAsItWas()
        Dim questions As New DataTable
        For Each c In {"VARIABLE", "DESCRIPCION", "COMPARATIVO", "TIPO_DATO", "TABLADATO", "CAMPO", "DEFVALUE"}
            questions.Columns.Add(c)
        Next
        questions.Rows.Add("@DESDE", "Desde", ">=", "DATE", "", "Fecha", "")
        questions.Rows.Add("@ZONA", "Zona", "=", "TX", "", "Zona", "N")
        Dim seen As New List(Of String)
        ' Each row is read as field name, operator, then the typed value, or "[fecha]" where a
        ' date picker is shown. The dialog is then cancelled.
        Dim look = Sub(f As Form)
                       seen.AddRange(Rows(f).Select(Function(r) Dialogs.Find(Of TextBox)(r, "txtNomCampo").Text & Dialogs.Find(Of ComboBox)(r, "txtOperador").Text &
                                                        If(Dialogs.Find(Of DateTimePicker)(r, "dtpFiltro").Visible, "[fecha]", Dialogs.Find(Of TextBox)(r, "txtFiltro").Text)))
                       f.CancelButton.PerformClick()
                   End Sub

        Dim filters As New frmFiltros(questions)
        ' The expected rows show only LIBRO_A and LIBRO_B, the names the query uses. LIBRO_C and
        ' the empty detail name get none.
        Dim books As New frmRemplaceBooksinWS("SELECT * FROM LIBRO_A JOIN LIBRO_B ON 1 = 1", "cadena", db.Query("SELECT 'LIBRO_A' AS TAB_ENC, 'LIBRO_B' AS TAB_DET UNION ALL SELECT 'LIBRO_C', ''"))
        Dim asked As New frmInputReportQuestions(New CLS_Reportes With {.Nombre = "R", .SentenciaSql = "SELECT 1 WHERE ?@ZONA? = 'N'"}, questions)
        Assert.Empty(Dialogs.Answering(Sub()
                                           filters.ShowDialog()
                                           books.ShowDialog()
                                           asked.ShowDialog()
                                       End Sub, look))
        ' The DATE question shows a picker and the TX question its default N, in both frmFiltros
        ' and frmInputReportQuestions.
        Assert.Equal({"Desde>=[fecha]", "Zona=N", "LIBRO_A=LIBRO_A", "LIBRO_B=LIBRO_B", "Desde>=[fecha]", "Zona=N"}, seen)
        ' Cancelling leaves every selection flag False, the books result empty, and the report
        ' query with its ?@ZONA? placeholder unreplaced.
        Assert.False(filters.SeleccionOK)
        Assert.False(books.SeleccionOk)
        Assert.Equal("", books.QueryResult)
        Assert.False(asked.SELECCIONOK)
        Assert.Equal("SELECT 1 WHERE ?@ZONA? = 'N'", asked.REPORTQUERY)
    End Sub
End Class
