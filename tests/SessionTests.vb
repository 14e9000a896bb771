Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.PROCNASA

''' <summary>
''' Shares the "db" collection's fixture, so this class uses the same database and does not run
''' alongside the other classes in the collection.
''' </summary>
<Collection("db")>
Public Class SessionTests
    Private ReadOnly db As DatabaseFixture

    Public Sub New(fixture As DatabaseFixture)
        db = fixture
    End Sub

    <Fact>
    Public Sub WorkspaceRunIsSavedUpdatedAndFoundWithLongTexts()
        ' More than 9000 characters, so the round trip proves the statement is stored and read
        ' back whole.
        Dim longSql = "select * from t where x = 1 " & New String("a"c, 9000) & " end"
        Dim run As New CLS_SESS_WS With {.WSReport_Id = 41, .Chain = "B1,B2", .SqlStatement = longSql, .ActualPrompts = "p=1", .FilterSelection = "f", .AditionalInfo1 = "i1"}
        Dim id = run.Save()
        Assert.True(id > 0)
        run.Chain = "B1,B3"
        ' The second Save updates the stored run, keeping its id and leaving one row for report
        ' 41.
        Assert.Equal(id, run.Save())
        Assert.Equal(1, CInt(db.Query("select count(*) from user_session_ws_config where ws_report_id = 41").Rows(0)(0)))
        Dim found = CLS_SESS_WS.Find(41)
        Assert.Equal(id, found.Id)
        Assert.Equal("B1,B3", found.Chain)
        Assert.Equal(longSql, found.SqlStatement)
        ' The constructor taking a report id loads the same row that Find returns.
        Assert.Equal("i1", New CLS_SESS_WS(41).AditionalInfo1)
        Assert.Null(CLS_SESS_WS.Find(42))
        db.Query("delete from user_session_ws_config where ws_report_id = 41; select 1")
        ' Once its row is deleted, Save on the object, which still holds its Id, gives 0 and does
        ' not insert.
        Assert.Equal(0, run.Save())
    End Sub

    <Fact>
    Public Sub SessionVariablesArePutReadAndTheSessionCloses()
        ' Another user's session opened first: the signed-in user (TST) gets, fills and closes only their own.
        Dim own = db.Query("insert into user_sessions ([user], Closed) values ('ZZ', 0); insert into user_sessions ([user], Closed) values ('TST', 0); select max(ID) from user_sessions").Rows(0)(0).ToString()
        Dim vars As CLS_SESS_VARS = Nothing
        Assert.Empty(Dialogs.Answering(Sub() vars = New CLS_SESS_VARS))
        Dim sessionId = vars.getSessionId()
        Assert.Equal(own, sessionId)
        ' The two names differ only in case. Reading "YEAR" gives the later value, so names match
        ' regardless of case and the second put replaces the first.
        Assert.True(vars.putVar("Year", "2026"))
        vars.putVar("year", "2027")
        Dim found As Boolean
        Assert.Equal("2027", vars.getVar("YEAR", found))
        Assert.True(found)
        ' An unknown name gives an empty string, with found set to False.
        Assert.Equal("", vars.getVar("missing", found))
        Assert.False(found)
        Assert.Empty(Dialogs.Answering(Sub() vars.closeSession()))
        ' Closing marks only the signed-in user's session; the other user's stays open.
        Assert.True(CBool(db.Query("select Closed from user_sessions where ID = " & sessionId).Rows(0)(0)))
        Assert.False(CBool(db.Query("select Closed from user_sessions where [user] = 'ZZ'").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub RelationalIdIsStoredAndUpdatedThroughTheProcedures()
        Dim msgs = Dialogs.Answering(Sub()
                                         ' GUARDAR_ stores the pair block 7 and document 100, and
                                         ' ACTUALIZAR_ then sets its CVE_ENC to 55. A single row
                                         ' must remain.
                                         CLS_IDRELACIONAL.GUARDAR_(7, 100)
                                         CLS_IDRELACIONAL.ACTUALIZAR_(7, 100, 55)
                                     End Sub)
        Assert.Empty(msgs)
        Dim rows = db.Query("select CVE_ENC from PCIDRELACIONAL where CVE_BLOQ = 7 and NUM_DOC = 100")
        Assert.Equal(55, CInt(rows.Rows.Cast(Of DataRow).Single()(0)))
    End Sub

    <Fact>
    Public Sub TablesAreFoundAndConfigComesFromTheSettings()
        Assert.True(ModFunciones.chkifTableExists("user_sessions"))
        Assert.False(ModFunciones.chkifTableExists("no_such_table"))
        ' The book connection string is the system connection string from the settings.
        Assert.Equal([GLOBAL].CONFIG.SystemConnectionString, [GLOBAL].CONFIG.CONN_STRING_BOOK)
    End Sub
End Class
