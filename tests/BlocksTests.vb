Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects
Imports LORVAVEX.PROCNASA

''' <summary>
''' The xUnit collection name puts this class with the other "db" classes, so they share one
''' DatabaseFixture instance and their tests do not run in parallel against the same database.
''' </summary>
<Collection("db")>
Public Class BlocksTests
    Private ReadOnly db As DatabaseFixture

    Public Sub New(fixture As DatabaseFixture)
        db = fixture
    End Sub

    ''' <summary>Inserts a block through insert() and gives back its id.</summary>
    Private Shared Function NewBlock(name As String, template As Integer, Optional partialName1 As String = "", Optional partialName3 As String = "") As Integer
        ' The optional partial names default to empty strings, so a block made here without them
        ' has no partial names for getDetailDescription to resolve.
        Return New CLS_BLOQUE With {.DES_BLOQ = name, .CVE_DOC = template, .partialName1 = partialName1, .partialName3 = partialName3}.insert()
    End Function

    Private Function Rows(sql As String) As String
        ' Flattens a result: columns are joined with commas and rows with semicolons, so two
        ' ESTATUS rows of B give "B;B" and no rows give "". DBNull values print as empty text.
        Return String.Join(";", db.Query(sql).Rows.Cast(Of DataRow).Select(Function(r) String.Join(",", r.ItemArray)))
    End Function

    <Fact>
    Public Sub BlockIsLoadedWithItsAreaMissionLinkAndType()
        ' Seeds area 51 and a link row for template 510, then inserts a block with every column
        ' set. The same batch reads the new CVE_BLOQ back through @@identity.
        Dim id = CInt(db.Query("insert into BLOQUES_AREAS values (51, 'ENC_51', 'DET_51'); insert into BOOK_MISSION_LINK values ('TRK-9', 510, 'A');" &
            "insert into BLOQUES (DES_BLOQ, CVE_DOC, AREA, FHA_CREA, FHA_CIERR, FOL_INIT, FOL_ACT, PUESTO, ESTATUS, ULT_PASW, REPORTE, BLQXMES, REPBLQ," &
            " PROOPC, PAROPC, PROOBG, PAROBG, BOOKVIRTUAL, AREATRABAJO, INTERNO, EXCEL, PareNames1, PareNames3, List_Id1, List_Id2, folder) values" &
            " ('Ventas', 510, 51, '2024-01-02', '2024-12-31', 3, 9, 4, 'A', 'ana', 'R1', 'NO', 'RB', 'PO', 'PA', 'PB', 'PC', 0, 1, 0, 1, 'MX', '7', 11, 12, 'libros');" &
            " select @@identity").Rows(0)(0))
        Dim b As CLS_BLOQUE = Nothing
        ' Dialogs.Answering returns the messages the action raised, so an empty result means the
        ' load reported nothing.
        Assert.Empty(Dialogs.Answering(Sub() b = New CLS_BLOQUE(id)))
        ' Read the expected row against the insert. BOOKVIRTUAL 0, AREATRABAJO 1, INTERNO 0 and
        ' EXCEL 1 come back as 0|True|False|True. PareNames1 'MX' and PareNames3 '7' land in
        ' partialName1 and partialName3, while partialName2, 4 and 5 stay empty. TAB_ENC and
        ' TAB_DET come from area 51 and RELATED_FILE from the 510 link. With AREATRABAJO set,
        ' BookType is "AREA DE TRABAJO", es_AreaTrabajo is True and es_Virtual is False.
        Assert.Equal("Ventas|510|2024-01-02|2024-12-31|3|9|4|A|ana|R1|NO|RB|PO|PA|PB|PC|0|True|False|True|MX||7|||11|12|libros|TRK-9|ENC_51|DET_51|AREA DE TRABAJO|True|False",
            String.Join("|", b.DES_BLOQ, b.CVE_DOC, b.FHA_CREA.ToString("yyyy-MM-dd"), b.FHA_CIERR.ToString("yyyy-MM-dd"), b.FOL_INIT, b.FOL_ACT, b.PUESTO, b.ESTATUS,
                        b.ULT_PASW, b.REPORTE, b.BLQXMES, b.REPBLQ, b.PROOPC, b.PAROPC, b.PROOBG, b.PAROBG, b.BOOKVIRTUAL, b.AREATRABAJO, b.INTERNO, b.EXCEL,
                        b.partialName1, b.partialName2, b.partialName3, b.partialName4, b.partialName5, b.List_id1, b.List_id2, b.folder, b.RELATED_FILE,
                        b.TAB_ENC, b.TAB_DET, b.BookType, b.es_AreaTrabajo, b.es_Virtual))
        Dim reloaded As New CLS_BLOQUE
        ' GetDatosBloque fills an existing instance and reaches the same area join as the
        ' constructor.
        reloaded.GetDatosBloque(id)
        Assert.Equal("Ventas|ENC_51", reloaded.DES_BLOQ & "|" & reloaded.TAB_ENC)
        Dim virtualBook = False
        ' An id with no row raises two messages naming block 99999, and es_Virtual stays False.
        Dim msgs = Dialogs.Answering(Sub() virtualBook = New CLS_BLOQUE(99999).es_Virtual)
        Assert.False(virtualBook)
        Assert.Equal(2, msgs.Count)
        Assert.Contains("No se encontro información del Bloque 99999.", msgs(0))
        Assert.Contains("No se encontro información del Bloque 99999", msgs(1))
    End Sub

    <Fact>
    Public Sub BlockIsInsertedDeletedLogicallyAndDeleted()
        Dim id = 0, b As CLS_BLOQUE = Nothing
        Assert.Empty(Dialogs.Answering(Sub()
                                           ' insert stamps ULT_PASW with the current login,
                                           ' "tester", and EXCEL = True makes BookType "LIBRO
                                           ' EXCEL".
                                           id = New CLS_BLOQUE With {.DES_BLOQ = "Libro nuevo", .CVE_DOC = 520, .EXCEL = True}.insert()
                                           b = New CLS_BLOQUE(id)
                                       End Sub))
        Assert.Equal("Libro nuevo|520|tester|LIBRO EXCEL", String.Join("|", b.DES_BLOQ, b.CVE_DOC, b.ULT_PASW, b.BookType))
        ' insert returns 0 instead of an id when either the name or the template is missing.
        Assert.Equal(0, New CLS_BLOQUE With {.CVE_DOC = 520}.insert())
        Assert.Equal(0, New CLS_BLOQUE With {.DES_BLOQ = "Sin plantilla"}.insert())
        ' Gives the block an import table named IMPORT_L1_ plus its id, holding one row in state
        ' A, so deleteLogico has a second table to mark.
        db.Query("create table IMPORT_L1_" & id & " (cve_bloq int, ESTATUS char(1)); insert into IMPORT_L1_" & id & " values (" & id & ", 'A'); select 1")
        Assert.Empty(Dialogs.Answering(Sub() b.deleteLogico()))
        ' deleteLogico set ESTATUS to B both on the BLOQUES row and on the import table row.
        Assert.Equal("B;B", Rows("select ESTATUS from BLOQUES where CVE_BLOQ = " & id & " union all select ESTATUS from IMPORT_L1_" & id))
        Assert.Empty(Dialogs.Answering(Sub() b.delete()))
        ' delete removes the BLOQUES row itself, so the query returns nothing.
        Assert.Equal("", Rows("select * from BLOQUES where CVE_BLOQ = " & id))
    End Sub

    <Fact>
    Public Sub BlocksAreFoundByNameTemplateAndImportTable()
        Dim a = NewBlock("Libro A 530", 530), b = NewBlock("Libro B 530", 530)
        ' Block b is marked B and only block a gets an import table, so the lookups below can be
        ' told apart.
        db.Query("update BLOQUES set ESTATUS = 'B' where CVE_BLOQ = " & b & "; create table IMPORT_L1_" & a & " (cve_bloq int); select 1")
        Dim finder As New CLS_BLOQUE
        Assert.Empty(Dialogs.Answering(
            Sub()
                ' Traced: GetBloquebyNombre gives a's id for a known name and 0 for an unknown
                ' one, while getInternalBookId gives -1 for the same unknown name.
                ' GetPlantillabyNombre and getBookIdFromName still find the B-status block b.
                ' getTemplateFromBook gives 530 for a but -1 for b.
                Assert.Equal({a, 0, 530, b, -1, 530, -1},
                             {finder.GetBloquebyNombre("Libro A 530"), finder.GetBloquebyNombre("Libro C 530"), finder.GetPlantillabyNombre("Libro B 530"),
                              CLS_BLOQUE.getBookIdFromName("Libro B 530"), CLS_BLOQUE.getInternalBookId("Libro C 530"),
                              CLS_BLOQUE.getTemplateFromBook(a), CLS_BLOQUE.getTemplateFromBook(b)})
                ' Only a is listed for template 530, so b's B status or its missing table keeps it
                ' out.
                Assert.Equal({a}, CLS_BLOQUE.getBooksInfo_from_CveDoc(530).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("CVE_BLOQ"))))
                Assert.Equal(a, CLS_BLOQUE.getCveBloqfromTableName("IMPORT_L1_" & a))
                ' b's table name maps to 0 because that table was never created.
                Assert.Equal(0, CLS_BLOQUE.getCveBloqfromTableName("IMPORT_L1_" & b))
                ' GetAllDescBloques keeps B-status blocks, so both names match.
                Assert.Equal(2, CLS_BLOQUE.GetAllDescBloques().Select("DES_BLOQ in ('Libro A 530', 'Libro B 530')").Length)
            End Sub))
    End Sub

    <Fact>
    Public Sub BlockQueriesGiveTheirConnectionBack()
        Dim id = NewBlock("Libro 560", 560)
        db.Query("create table IMPORT_L1_" & id & " (cve_bloq int); select 1")
        Dim found As New List(Of Object)
        ' Each query method below runs inside OnOnePooledConnection, one after another. Its empty
        ' result is what the test checks for connections being given back.
        Assert.Empty(db.OnOnePooledConnection(
            Sub()
                Dim b As New CLS_BLOQUE(id)
                found.AddRange({b.GetDescVistas().Rows.Count, b.GetCamposPlantilla().Rows.Count, b.GetBloquebyNombre("Libro 560"), b.GetPlantillabyNombre("Libro 560"),
                                CLS_BLOQUE.GetAllDescBloques().Select("CVE_BLOQ = " & id).Length, CLS_BLOQUE.getInternalBookId("Libro 560"), CLS_BLOQUE.getTemplateFromBook(id),
                                CLS_BLOQUE.getBooksInfo_from_CveDoc(560).Rows.Count, CLS_BLOQUE.getCveBloqfromTableName("IMPORT_L1_" & id), New CLS_BLOQUE(id).DES_BLOQ})
            End Sub))
        ' Expected in call order: no views and no fields for template 560, the id from the name,
        ' template 560, one description row, the id again, one book, the id from the table name,
        ' and a second full load.
        Assert.Equal(New Object() {0, 0, id, 560, 1, id, 560, 1, id, "Libro 560"}, found.ToArray())
    End Sub

    <Fact>
    Public Sub TemplateFieldsAreDescribedBySection()
        Dim id = NewBlock("Libro 540", 540)
        ' @@identity gives the id of the last row, VIEJO, so f - 2 is CLIENTE and f - 1 is
        ' IMPORTE. VIEJO is inactive.
        Dim f = CInt(db.Query("insert into Campos (nom_tabla, nom_campo, descripcion, tipo_dato, campo_obligatorio, campo_plantilla, activo) values" &
            " ('T540', 'CLIENTE', 'Cliente', 0, '0', 1, 1), ('T540', 'IMPORTE', 'Importe', 1, '1', 1, 1), ('T540', 'VIEJO', 'Viejo', 0, '0', 1, 0);" &
            " select @@identity").Rows(0)(0))
        ' Links the three fields to template 540 in order 1 to 3. Only CLIENTE has 1 in the last
        ' column.
        db.Query("insert into book_camposbloque values (540, " & f - 2 & ", 1, 1), (540, " & f - 1 & ", 2, 0), (540, " & f & ", 3, 0);" &
                 " insert into DOCFS values (540, 'V540', 'Vista 540'); select 1")
        Dim b As CLS_BLOQUE = Nothing
        Dim all, fields, en, dt, views As DataTable
        Assert.Empty(Dialogs.Answering(
            Sub()
                b = New CLS_BLOQUE(id)
                all = b.GetAllTemplateFields() : fields = b.GetCamposPlantilla() : views = b.GetDescVistas()
                en = b.getSectionFields("EN") : dt = b.getSectionFields("DT")
            End Sub))
        Dim Desc = Function(t As DataTable) String.Join(";", t.Rows.Cast(Of DataRow).Select(Function(r) String.Join(",", r("nom_campo"), r("descripcion"), r("tipo_dato"), r("campo_obligatorio"), r("tipo_seccion"))))
        ' GetAllTemplateFields gives 14 rows beginning with FILENAME, far more than the two active
        ' fields.
        Assert.Equal(14, all.Rows.Count)
        Assert.Equal("FILENAME", all.Rows(0)("nom_campo"))
        ' Each active field appears three times: as DESCRIPCION, in its section, and as
        ' AREA_TRABAJO. Inactive VIEJO is absent. CLIENTE falls in EN and IMPORTE in DT, and only
        ' the section rows keep IMPORTE's campo_obligatorio of 1.
        Assert.Equal("CLIENTE,Cliente,DESCRIPCION,0,NO;IMPORTE,Importe,DESCRIPCION,0,NO;CLIENTE,Cliente,TX,0,EN;IMPORTE,Importe,F,1,DT;" &
                     "CLIENTE,Cliente,AREA_TRABAJO,0,NO;IMPORTE,Importe,AREA_TRABAJO,0,NO", Desc(fields))
        Assert.Equal("CLIENTE,Cliente,TX,0,EN", Desc(en))
        Assert.Equal("IMPORTE,Importe,F,1,DT", Desc(dt))
        ' GetDescVistas returns the single DOCFS view for template 540.
        Assert.Equal("V540", views.Rows.Cast(Of DataRow).Single()("NOM_VISTA"))
    End Sub

    <Fact>
    Public Sub DetailDescriptionComesFromThePartialNamesHelpTables()
        ' The prompt table's name is read from the tabla_config setting, and the prompt insert
        ' below goes into that table.
        Dim prompts = Rows("select ConfigValue from Config where ConfigName = 'tabla_config'")
        ' HLP_550 is registered twice, first with columns CLAVE and NOMBRE and then with ID, CLAVE
        ' and NOMBRE. @@identity gives the second registration, h, so h - 1 is the first.
        Dim h = CInt(db.Query("create table HLP_550 (ID int, CLAVE varchar(10), NOMBRE varchar(50)); insert into HLP_550 values (7, 'MX', 'Mexico'), (8, 'AR', 'Argentina');" &
            " insert into TAB_EST (TabNom, Descrip, Campo1, Campo2, Campo3) values ('HLP_550', 'Paises', 'CLAVE', 'NOMBRE', ''), ('HLP_550', 'Paises', 'ID', 'CLAVE', 'NOMBRE');" &
            " select @@identity").Rows(0)(0))
        ' Template 550 gets three prompts: order 1 uses help h - 1, order 2 uses HelpId 0, and
        ' order 3 uses help h.
        db.Query("insert into " & prompts & " (templateId, HelpId, prompt, ListOrder) values (550, " & h - 1 & ", 'Pais', 1), (550, 0, 'Nada', 2), (550, " & h & ", 'Id', 3); select 1")
        Dim detail = "", plain = ""
        Assert.Empty(Dialogs.Answering(Sub()
                                           detail = New CLS_BLOQUE(NewBlock("Detalle 550", 550, "MX", "8")).getDetailDescription()
                                           plain = New CLS_BLOQUE(NewBlock("Detalle simple 550", 550)).getDetailDescription()
                                       End Sub))
        ' Traced: partialName1 "MX" is looked up through the first help and gives "MX, Mexico".
        ' partialName3 "8" is looked up through the three-column help and gives "8, AR,
        ' Argentina". The parts are joined with ". ".
        Assert.Equal("MX, Mexico. 8, AR, Argentina", detail)
        ' With no partial names, the description falls back to the block's DES_BLOQ.
        Assert.Equal("Detalle simple 550", plain)
    End Sub

    <Fact>
    Public Sub HelpersAndPasswordTablesOfABook()
        ' Key filter: a digit passes as its code (53 for "5") and a letter gives 0. Code 46, the
        ' dot, passes only while the text has no dot yet. Backspace (8) and Enter (13) pass.
        Assert.Equal({53, 0, 46, 0, 8, 13}, {SoloNumeros(Asc("5"), ""), SoloNumeros(Asc("a"), ""), SoloNumeros(46, "12"), SoloNumeros(46, "1.2"), SoloNumeros(8, ""), SoloNumeros(13, "")})
        ' The input is trimmed, "-" and "!" are dropped, and letters such as ñ, digits and inner
        ' spaces are kept.
        Assert.Equal("Año2024 ok", CaracteresPermitidos(" Año-2024 ok! "))
        Assert.Equal("O''Brien ''x''", ModFunciones.sqlEscape("O'Brien 'x'"))
        ' sqlEscape doubles each single quote and gives back Nothing for Nothing.
        Assert.Null(ModFunciones.sqlEscape(Nothing))
        ' Book 60 starts with Modules 0, and the final assertion reads its flags after the
        ' inserts.
        db.Query("insert into Books_In (Book, Modules) values (60, 0); select 1")
        Dim pass As New DataTable
        For Each c In {"Groupid", "Accid", "Accuser", "Accname", "Initial", "ldescprc", "Fldname", "Set_Type", "Usercode", "FireFunct"}
            pass.Columns.Add(c)
        Next
        pass.Rows.Add("G1", "A1", "ana", "Ana", "AN", "Desc", "F1", "R", "U1", "N")
        pass.Rows.Add("G2", "A2", "luis", "Luis", "LU", "Desc", "F2", "W", "U2", "S")
        Dim fields As New DataTable
        For Each c In {"Groupid", "Ldescprc", "hasFunc", "Usercode"}
            fields.Columns.Add(c)
        Next
        fields.Rows.Add("C1", "Campo", "N", "U1")
        Assert.Empty(Dialogs.Answering(
            Sub()
                insertTabPassBook(pass, "TabPassBook", 60)
                insertTabPuessBook(fields, "TabPuessBook", 60)
                insertGroupsBook(fields, "TabGroupsBook", 60)
                pass.Rows(0)("Accname") = "Ana M" : pass.Rows(1)("Groupid") = "G3"
                updateTabPassBook(pass, "TabPassBook", 60)
                ' Clone keeps the columns, so the loaded row puts "G2" in Groupid. By now that
                ' group has been renamed G3.
                DeleteTabPassBook(pass.Clone().LoadDataRow({"G2"}, True).Table, "TabPassBook")
                fields.Rows(0)("Ldescprc") = "Campo 2"
                updateTabPuessBook(fields, "TabPuessBook", 60)
                fields.Rows(0)("Groupid") = "C2"
                ' Changing Groupid before updateGroupsBook leaves the C1 row and adds a C2 row, as
                ' the group assertion below expects.
                updateGroupsBook(fields, "TabGroupsBook", 60)
            End Sub))
        ' Each stored row is prefixed with its template name, book 60 and the current user's
        ' initials, TST.
        Assert.Equal("Password Protect Book,60,TST,G1,A1,ana,Ana M,AN,Desc,F1,R,U1,N;Password Protect Book,60,TST,G3,A2,luis,Luis,LU,Desc,F2,W,U2,S", Rows("select * from TabPassBook"))
        Assert.Equal("Password Protect Fields,60,TST,C1,Campo 2,N,U1", Rows("select * from TabPuessBook"))
        Assert.Equal("C1,Campo;C2,Campo 2", Rows("select Groupid, Ldescprc from TabGroupsBook where Template = 'Password Protect Field Groups'"))
        ' Modules ends at 3, and each table's flag is 1 once that table has rows.
        Assert.Equal("3,1,1,1", Rows("select Modules, TabPassBook, TabPuessBook, TabGroupsBook from Books_In where Book = 60"))
    End Sub

    <Fact>
    Public Sub EnvironmentVariablesByIndexIncludeTheSubordinates()
        Dim user = [GLOBAL].gUsuario
        user.Subordinados.Add(New CLS_USUARIO With {.Login = "sub1", .Iniciales = "SB1"})
        Try
            ' Traced by index: 0 is Nothing, 1 is the login, 2 is the password, and 3 is the
            ' current time. Then come the name, the initials, the quoted initials and logins that
            ' include the subordinates, and two Nothing values.
            Dim values = Enumerable.Range(0, 10).Select(Function(i) CLS_EnvironmentVariables.GetEnvironmentVariableValue(i)).ToArray()
            Assert.Equal(New Object() {Nothing, "tester", "pw"}, values.Take(3))
            Assert.True(Math.Abs((CDate(values(3)) - Now).TotalSeconds) < 5)
            Assert.Equal(New Object() {"Test User", "TST", "'TST','SB1'", "'tester','sub1'", Nothing, Nothing}, values.Skip(4))
        Finally
            ' gUsuario is global, so the subordinate list is cleared even when an assertion fails,
            ' to keep it out of other tests.
            user.Subordinados.Clear()
        End Try
    End Sub
End Class
