Imports System.Reflection
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports NPOI.XSSF.UserModel

' CLS_TABLEROCONTROL keeps its SQL, table and column names hidden (n.a tokens): each job runs until the
' stand-in refuses the first token, and the tests check that point and what was done before it.
<Collection("db")>
Public Class DashboardTests
    ''' <summary>
    ''' Database fixture shared by every class in the "db" collection; its Server.Log is what Logged
    ''' switches on and off.
    ''' </summary>
    Private ReadOnly db As DatabaseFixture

    ''' <summary>
    ''' xUnit passes in the collection fixture, so all tests here talk to the same server.
    ''' </summary>
    Public Sub New(fixture As DatabaseFixture)
        db = fixture
    End Sub

    ' Runs work with the stand-in's log on; gives back the message boxes and sets sql to the requests sent.
    Private Function Logged(work As Action, ByRef sql As String, Optional answer As Action(Of Form) = Nothing) As List(Of String)
        ' The log is wrapped with TextWriter.Synchronized so each write to it is thread-safe.
        Dim log As New IO.StringWriter
        db.Server.Log = IO.TextWriter.Synchronized(log)
        Try
            Return Dialogs.Answering(work, answer)
        Finally
            db.Server.Log = Nothing
            sql = log.ToString()
        End Try
    End Function

    <Fact>
    Public Sub EveryEntryPointRunsUntilItsHiddenText()
        ' Declared outside the lambdas so values set inside Dialogs.Answering can be checked
        ' afterwards; r is Object so one variable can take a DataTable, Boolean or Integer result.
        Dim t As CLS_TABLEROCONTROL = Nothing
        Dim r As Object = Nothing
        ' The two-argument constructor shows two error boxes yet still returns an object, which
        ' stays empty: Id is 0 and GetNiveles has no rows.
        Dim m = Dialogs.Answering(Sub() t = New CLS_TABLEROCONTROL(7, True))
        Assert.Equal(2, m.Count)
        Assert.Matches("^396775006: 396818763\w+396774992Incorrect syntax near '3968191397'", m(0))
        Assert.Matches("^396775006: 396818467\w+396774992Incorrect syntax near '3968185777'", m(1))
        Assert.Equal(0, t.Id)
        Assert.Equal(0, t.GetNiveles.Rows.Count)
        ' Each of the four table getters fails the same way: it returns Nothing after one "Cannot
        ' find column" message.
        For Each list In New Func(Of DataTable)() {AddressOf t.getTablaNiveles, AddressOf t.getTablaDeptos, AddressOf t.getTablaDatos, AddressOf t.getTablaFormulas}
            m = Dialogs.Answering(Sub() r = list())
            Assert.Null(r)
            Assert.Contains("Cannot find column 396781138", Assert.Single(m))
        Next
        m = Dialogs.Answering(Sub() r = t.GetAyudaTableros())
        Assert.Null(r) : Assert.Contains("near '396820239'", Assert.Single(m))
        ' deletelogic reports its failure as False rather than throwing.
        m = Dialogs.Answering(Sub() r = t.deletelogic())
        Assert.False(r) : Assert.StartsWith("396786573: 396819883Incorrect syntax near '3968201053968202237", Assert.Single(m))
        m = Dialogs.Answering(Sub() r = t.getDashBoardPresentation())
        Assert.Null(r) : Assert.StartsWith("396784139: 396819690", Assert.Single(m))
        ' With a configuration file name set, the three-argument overload does one more step
        ' first, so two messages appear and the second matches the parameterless overload's.
        t.ARCHIVOCONFIGURACION = "CFG_VENTAS"
        m = Dialogs.Answering(Sub() r = t.getDashBoardPresentation(New DataSet, New DataSet, New DataTable))
        Assert.Null(r) : Assert.Equal(2, m.Count) : Assert.Contains("near '396755453'", m(0)) : Assert.StartsWith("396784139: 396819690", m(1))
        ' Null tables and empty tables both make the shared builder return -1, with different
        ' messages: empty tables get as far as a column lookup.
        m = Dialogs.Answering(Sub() r = CLS_TABLEROCONTROL.CreateDashBoardBaseSP(Nothing, Nothing, Nothing, "TAB_ENC_X", "CFG_VENTAS", "SP_VENTAS"))
        Assert.Equal(-1, r) : Assert.StartsWith("396784139: 396795385", Assert.Single(m))
        m = Dialogs.Answering(Sub() r = CLS_TABLEROCONTROL.CreateDashBoardBaseSP(New DataTable, New DataTable, New DataTable, "TAB_ENC_X", "CFG_VENTAS", "SP_VENTAS"))
        Assert.Equal(-1, r) : Assert.Contains("Cannot find column 396781138", Assert.Single(m))
        ' generateExcelFile shows three messages, the last being the same presentation failure,
        ' and returns False.
        m = Dialogs.Answering(Sub() r = CLS_TABLEROCONTROL.generateExcelFile(7))
        Assert.False(r) : Assert.Equal(3, m.Count) : Assert.StartsWith("396784139: 396819690", m(2))
        Dim sql As String = Nothing
        ' The spaces around " Ventas " are trimmed before the name goes into the batch, as the
        ' captured SQL shows.
        m = Logged(Sub() r = CLS_TABLEROCONTROL.validateDashBoardName(" Ventas "), sql)
        Assert.False(r) : Assert.Contains("396796737", Assert.Single(m)) : Assert.Contains("[batch] 396796903Ventas396796708", sql)
        m = Logged(Sub() r = CLS_TABLEROCONTROL.validateDashBoardConfigFileName("CFG_VENTAS"), sql)
        ' The one configuration name appears three times in a single batch.
        Assert.False(r) : Assert.Contains("396796354", Assert.Single(m)) : Assert.Contains("[batch] 396796549CFG_VENTAS396796618CFG_VENTAS396796490CFG_VENTAS396796317", sql)
        ' A new object with no name: Insert gives 0 with one message, while t with NOMBRE set
        ' gives 0 with none.
        Dim blank As New CLS_TABLEROCONTROL(7)
        m = Dialogs.Answering(Sub() r = blank.Insert())
        Assert.Equal(0, r) : Assert.StartsWith("396784139: 396811307", Assert.Single(m))
        t.NOMBRE = "Ventas"
        m = Dialogs.Answering(Sub() r = t.Insert())
        Assert.Equal(0, r) : Assert.Empty(m)
    End Sub

    <Fact>
    Public Sub StoredProcedureRowsOrNothingWhenMissing()
        ' The procedure returns two rows in a fixed order, so the check below can compare an
        ' array.
        db.Server.Execute("CREATE PROCEDURE test_two_rows AS SELECT 1 AS N, 'uno' AS T UNION ALL SELECT 2, 'dos'")
        Dim dt As DataTable = Nothing
        Assert.Empty(Dialogs.Answering(Sub() dt = CLS_TABLEROCONTROL.GetTablefromStoredProcedure("test_two_rows")))
        Assert.Equal({"1 uno", "2 dos"}, dt.Rows.Cast(Of DataRow).Select(Function(x) x("N") & " " & x("T")).ToArray())
        ' A missing procedure gives Nothing and one message that carries the server's own error
        ' text.
        Dim m = Dialogs.Answering(Sub() dt = CLS_TABLEROCONTROL.GetTablefromStoredProcedure("test_missing_procedure"))
        Assert.Null(dt)
        Assert.Contains("396791602Could not find stored procedure 'test_missing_procedure'", Assert.Single(m))
    End Sub

    <Fact>
    Public Sub CopyDialogFromSaveaCopy()
        ' NOMBRE feeds the proposed table name shown in the dialog.
        Dim t As New CLS_TABLEROCONTROL(7) With {.NOMBRE = "Ventas", .CVEAREATRABAJO = 3}
        Dim dlg As frmCopiarTablero = Nothing
        ' filled gathers what the dialog showed, in order, so one array compare after the call
        ' covers it all.
        Dim filled As New List(Of String), sql As String = Nothing
        ' The answer callback runs when frmCopiarTablero opens; sql captures every request
        ' SaveaCopy sends.
        Dim m = Logged(Sub() t.SaveaCopy(), sql,
            Sub(f)
                dlg = CType(f, frmCopiarTablero)
                Dim cfg = Dialogs.Find(Of TextBox)(f, "TxtNombreConfiguracionTablero"), nom = Dialogs.Find(Of TextBox)(f, "TxtNombreTablero")
                ' Records the two initial texts and the MaxLength pair: 20 for the configuration
                ' name and 50 for the table name.
                filled.AddRange({cfg.Text, nom.Text, cfg.MaxLength & "/" & nom.MaxLength})
                For Each lbl In {Dialogs.Find(Of Label)(f, "LblNombreConfiguracionTablero"), Dialogs.Find(Of Label)(f, "LblNombreTablero")}
                    ' Each label is paired with the text boxes on its row and to its right, so the
                    ' check proves exactly one box sits beside each label.
                    filled.Add(lbl.Text & " > " & String.Join(",", {cfg, nom}.Where(Function(b) b.Top = lbl.Top AndAlso b.Left >= lbl.Right).Select(Function(b) b.Name)))
                Next
                ' Posted, so that the message boxes the clicks open are closed by Dialogs.
                f.BeginInvoke(New Action(
                    Sub()
                        Try
                            ' First click with an empty configuration name; it sends no request,
                            ' since the log holds only the later name check.
                            cfg.Text = ""
                            Dialogs.Find(Of Button)(f, "BtnCopiarTablero").PerformClick()
                            ' Second click with padded names; only the name check reaches the
                            ' database, with "Tablero Ventas" trimmed.
                            cfg.Text = "CFG_VENTAS " : nom.Text = " Tablero Ventas "
                            Dialogs.Find(Of Button)(f, "BtnCopiarTablero").PerformClick()
                            ' Still visible with SELECCIONOK False: neither click accepted the
                            ' copy.
                            filled.Add(f.Visible & "/" & dlg.SELECCIONOK)
                        Finally
                            ' Cancel in Finally closes the modal dialog even if a lookup above
                            ' fails; otherwise SaveaCopy would never return.
                            Dialogs.Find(Of Button)(f, "btnCancelar").PerformClick()
                        End Try
                    End Sub))
            End Sub)
        ' The Yes/No question is closed unanswered, so SaveaCopy proposes a new config name with a random suffix.
        Dim suffix = filled(0).Substring("3967892063".Length)
        Assert.StartsWith("3967892063", filled(0))
        Assert.Equal({"Ventas396815417" & suffix, "20/50", "Archivo de Configuración > TxtNombreConfiguracionTablero",
                      "Nombre Tablero > TxtNombreTablero", "True/False"}, filled.Skip(1).ToArray())
        ' Four messages: the unanswered question first, then the ones raised by the two clicks.
        Assert.Equal(4, m.Count)
        Assert.StartsWith("396789221: 396789171", m(0))
        Assert.Contains("Nombre del Archivo de Configuración del Nuevo Tablero", m(1))
        Assert.Contains("396796737", m(2))
        Assert.Contains("El Nombre de la Configuración del tablero debe tener", m(3))
        Assert.False(dlg.SELECCIONOK)
        ' Exactly one batch line in the whole log, so no other request was sent during the copy
        ' attempt.
        Assert.Equal({"[batch] 396796903Tablero Ventas396796708"}, sql.Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries).Where(Function(l) l.StartsWith("[batch]")).ToArray())
    End Sub

    <Fact>
    Public Sub ExcelFileHoldsTheTableRows()
        ' The table name becomes the sheet name read back below.
        Dim table As New DataTable("Tablero")
        table.Columns.Add("Concepto", GetType(String))
        table.Columns.Add("Importe", GetType(Double))
        table.Rows.Add("Ventas", 1500.5)
        table.Rows.Add("Costos", -320.0)
        ' Given without an extension; Save2ExcelFile writes path & ".xlsx", which is the file
        ' opened below.
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "dashboard_excel_" & Guid.NewGuid.ToString("N"))
        Assert.Equal(2, CLS_Excel.Save2ExcelFile(table, path))
        Using fs = IO.File.OpenRead(path & ".xlsx")
            Dim sheet = New XSSFWorkbook(fs).GetSheet("Tablero")
            Assert.Equal({"Concepto", "Importe"}, {sheet.GetRow(0).GetCell(0).StringCellValue, sheet.GetRow(0).GetCell(1).StringCellValue})
            ' Amounts are numeric cells, not text; invariant formatting turns -320.0 into "-320".
            Assert.Equal({"Ventas 1500.5", "Costos -320"}, {1, 2}.Select(Function(i) sheet.GetRow(i).GetCell(0).StringCellValue & " " & sheet.GetRow(i).GetCell(1).NumericCellValue.ToString(Globalization.CultureInfo.InvariantCulture)).ToArray())
            ' LastRowNum is zero-based, so 2 means the header plus the two data rows and nothing
            ' else.
            Assert.Equal(2, sheet.LastRowNum)
        End Using
        IO.File.Delete(path & ".xlsx")
    End Sub

    ' Calls a private step of the dashboard computation.
    Private Shared Function Run(t As CLS_TABLEROCONTROL, name As String, ParamArray args As Object()) As Object
        ' The overload is picked from the runtime types of args, so every argument must be
        ' non-Nothing and of its exact parameter type (1 is Int32, "" is String); Invoke returns
        ' Nothing for a Sub.
        Return GetType(CLS_TABLEROCONTROL).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, args.Select(Function(a) a.GetType()).ToArray(), Nothing).Invoke(t, args)
    End Function

    ' The computation steps only run after the hidden config query, so they are driven here directly.
    <Fact>
    Public Sub MultiplyDivideSeedWithTheOperandAndTheStackKeepsTheLatestSource()
        Dim t As New CLS_TABLEROCONTROL(7)
        ' Reads private instance fields, which the setup below fills in place of what the query
        ' would load.
        Dim field = Function(name As String) GetType(CLS_TABLEROCONTROL).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic)
        ' One-row table with a Double column "V", the operand shape the steps take.
        Dim value = Function(v As Double)
                        Dim x As New DataTable : x.Columns.Add("V", GetType(Double)) : x.Rows.Add(v) : Return x
                    End Function
        ' Clone copies only the schema, so the accumulator starts with column V and no rows.
        field("_STRUCTACUMULATOR").SetValue(t, value(0).Clone())
        field("_DTBASESTATEMENT").SetValue(t, New DataSet)
        field("_DTBASETOTALS").SetValue(t, New DataSet)
        ' generateDashboard builds _DTDETALLETEMP, whose first table the arithmetic steps write
        ' into.
        Run(t, "generateDashboard")
        Dim acc = CType(field("_DTDETALLETEMP").GetValue(t), DataSet).Tables(0)
        ' The first multiplication on the empty table seeds it with 3; the second gives 3 × 4 =
        ' 12.
        Run(t, "getMultiplication", 1, value(3)) : Run(t, "getMultiplication", 1, value(4))
        Assert.Equal(12.0, acc.Rows(0)("V"))
        ' Emptied so the division seeds again: 12, then 12 / 4 = 3.
        Run(t, "clearTable", 1)
        Run(t, "getDivision", 1, value(12)) : Run(t, "getDivision", 1, value(4))
        Assert.Equal(3.0, acc.Rows(0)("V"))
        ' Two results are saved under "B7"; getFilaSup returns the later one, 9, not 5.
        Run(t, "saveNeedResultInStack", value(5), "B7") : Run(t, "saveNeedResultInStack", value(9), "B7")
        Assert.Equal(9.0, CType(Run(t, "getFilaSup", "B7", ""), DataTable).Rows(0)("V"))
        ' A row's ratio to its base: a base under one, or past Integer range, still divides.
        Dim dash As New DataTable : dash.Columns.Add("V", GetType(Double)) : dash.Columns.Add("V396788452", GetType(Double))
        Dim row = dash.NewRow()
        ' The ratio column gets V divided by the base: 5 / 0.4 = 12.5.
        Run(t, "fillInfodashBoard", row, value(5), value(0.4))
        Assert.Equal({5.0, 12.5}, {row("V"), row("V396788452")})
        ' 3,000,000,000 / 6,000,000,000 = 0.5, both beyond Int32's 2,147,483,647.
        Run(t, "fillInfodashBoard", row, value(3000000000.0), value(6000000000.0))
        Assert.Equal({3000000000.0, 0.5}, {row("V"), row("V396788452")})
    End Sub
End Class
