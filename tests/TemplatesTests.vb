Imports LORVAVEX.MINETRA.CoreFoundation.eBook

<Collection("db")>
Public Class TemplatesTests
    Private ReadOnly db As DatabaseFixture

    Public Sub New(fixture As DatabaseFixture)
        db = fixture
    End Sub

    ''' <summary>
    ''' Gives the first cell of the query's first row; it throws if the query returns no rows.
    ''' </summary>
    Private Function Scalar(sql As String) As Object
        Return db.Query(sql).Rows(0)(0)
    End Function

    Private Shared Function NewTemplate(name As String, Optional parent As Integer = 0) As Integer
        ' A parent of 0 gives a plain template. A non-zero parent makes a view of that template,
        ' which GetAllPlantillas leaves out.
        Return New CLS_PLANTILLA With {.DESC_DOC = name, .PLANTILLAPADRE = parent}.Save()
    End Function

    <Fact>
    Public Sub TemplateIsSavedWithItsTabsUpdatedLoadedListedAndDeleted()
        ' The pages book structure is checked first, so the template's tabs have a table to be
        ' saved into. Its messages are not checked.
        Dialogs.Answering(Sub() Call New CLS_TEMPLATEENCPAGES().checkBookStruct())
        Dim tpl As New CLS_PLANTILLA With {.DESC_DOC = "Ventas", .ALTO_PNLENC = 300,
            .TEMPLATEPAGESCOLLECTION = {New CLS_TEMPLATEENCPAGES With {.PAGENAME = "General", .PAGEORDER = 1}}}
        ' Saving a new template returns its id and also sets CVE_DOC to it.
        Dim id = tpl.Save()
        Assert.True(id > 0)
        Assert.Equal(id, tpl.CVE_DOC)
        tpl.DESC_DOC = "Notas de crédito"
        tpl.ALTO_PNLENC = 320
        ' Saving an existing template returns 0 while updating it, and the tab is not saved twice,
        ' as the count of 1 shows.
        Assert.Equal(0, tpl.Save())
        Assert.Equal("General", CStr(Scalar("select PageName from TEMPLATEPAGES where TemplateId = " & id)))
        Assert.Equal(1, CInt(Scalar("select count(*) from TEMPLATEPAGES where TemplateId = " & id)))

        Dim loaded As New CLS_PLANTILLA(id)
        ' ESTATUS and ULT_PASW are never set by the test; they come back as "A" and "tester".
        Assert.Equal({"Notas de crédito", "320", "A", "tester"}, {loaded.DESC_DOC, CStr(loaded.ALTO_PNLENC), CStr(loaded.ESTATUS), loaded.ULT_PASW})
        Assert.Equal(1, CLS_PLANTILLA.getTemplateConf(id).Rows.Count)
        Assert.Contains("Notas de crédito", CLS_PLANTILLA.GetAllPlantillas().Rows.Cast(Of DataRow).Select(Function(r) CStr(r("template_desc"))))
        Assert.Contains("Notas de crédito", CLS_PLANTILLA.GetAllDescPlantillas().Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        ' The name is matched whole and without regard to case, so a prefix such as "NOTAS" is not
        ' found.
        Assert.True(CLS_PLANTILLA.chkIfTemplateExists("NOTAS DE CRÉDITO"))
        Assert.False(CLS_PLANTILLA.chkIfTemplateExists("NOTAS"))

        Dim deleted As Integer
        Dialogs.Answering(Sub() deleted = loaded.deletelog())
        Assert.Equal(1, deleted)
        Assert.False(CLS_PLANTILLA.chkIfTemplateExists("NOTAS DE CRÉDITO"))
    End Sub

    <Fact>
    Public Sub TabsOfATemplateThatFailedToInsertAreNotSaved()
        ' A template without DESC_DOC fails with one message and returns 0, and its tab is not
        ' written either.
        Dim tpl As New CLS_PLANTILLA With {.TEMPLATEPAGESCOLLECTION = {New CLS_TEMPLATEENCPAGES With {.PAGENAME = "Huerfana"}}}
        Dim result As Integer = -1
        Dim msgs = Dialogs.Answering(Sub() result = tpl.Save())
        Assert.Equal(0, result)
        Assert.Single(msgs)
        Assert.Contains("Tiene que capturar el nombre de la plantilla.", msgs(0))
        Assert.Equal(0, CInt(Scalar("select count(*) from TEMPLATEPAGES where PageName = 'Huerfana'")))
    End Sub

    <Fact>
    Public Sub TemplateFieldsComeBackByKindWithAndWithoutTheFixedFields()
        Dim id = NewTemplate("Campos")
        ' One field of each kind: a plain INTEGER, a DATAFIELD with a web service, and a FORMULAE
        ' with a letter and a formula.
        Dim fields = {New CLS_ControlBase With {.TipoCampo = "INTEGER", .Nombre = "IMPORTE", .Descripcion = "Importe", .ID_Plantilla = id},
                      New CLS_ControlBase With {.TipoCampo = "DATAFIELD", .Nombre = "FOTO", .Descripcion = "Foto", .ID_Plantilla = id, .WebService = "ws1"},
                      New CLS_ControlBase With {.TipoCampo = "FORMULAE", .Nombre = "TOTAL", .Descripcion = "Total", .ID_Plantilla = id, .Letra = "A", .Formula = "IMPORTE*2"}}
        Dim ids = fields.Select(Function(f) f.Insert()).ToArray()
        Assert.All(ids, Sub(i) Assert.True(i > 0))
        ' With or without "ENCABEZADO", each kind lands in its own table: INTEGER in
        ' CAMPOSCAPTURA, DATAFIELD in IMAGENES, FORMULAE in TEXTOS. CLAVE holds the field name.
        For Each ds In {CLS_PLANTILLA.getTemplateFieldsInfo(id), CLS_PLANTILLA.getTemplateFieldsInfo(id, "ENCABEZADO")}
            Assert.Equal({"CAMPOSCAPTURA:IMPORTE", "IMAGENES:FOTO", "TEXTOS:TOTAL"}, ds.Tables.Cast(Of DataTable).Select(Function(t) t.TableName & ":" & CStr(t.Rows(0)("CLAVE"))).ToArray())
        Next
        Dim ctrls = CLS_PLANTILLA.getControlCollection(id, False)
        ' TipoCampo comes back as the table name rather than the kind that was inserted, e.g.
        ' INTEGER reads as CAMPOSCAPTURA.
        Assert.Equal({"CAMPOSCAPTURA:IMPORTE", "IMAGENES:FOTO:ws1", "TEXTOS:TOTAL:A:IMPORTE*2"},
                     {ctrls(0).TipoCampo & ":" & ctrls(0).Nombre, ctrls(1).TipoCampo & ":" & ctrls(1).Nombre & ":" & ctrls(1).WebService,
                      ctrls(2).TipoCampo & ":" & ctrls(2).Nombre & ":" & ctrls(2).Letra & ":" & ctrls(2).Formula})
        ' Controls come back in insertion order, each carrying the id Insert returned.
        Assert.Equal(ids, ctrls.Select(Function(c) c.ID_Datos))
        Dim fixedNames = CLS_PLANTILLA.getEncFixedFields().Select(Function(c) c.Nombre).ToArray()
        ' The fixed header fields, nine of them, are compared in this order. Asking for them with
        ' the collection puts them before the template's own fields.
        Assert.Equal({"DESC_DOC", "ESTATUS_DOC", "TIPO_DOC", "PARENTTID", "ESTA_BLOQ", "ALTO_PNLENC", "VERSION", "FCH_INIDES", "FCH_FINDES"}, fixedNames)
        Assert.Equal(fixedNames.Concat({"IMPORTE", "FOTO", "TOTAL"}), CLS_PLANTILLA.getControlCollection(id, True).Select(Function(c) c.Nombre))

        Dim view = NewTemplate("Campos vista", id)
        ' The view appears in the parent's list of views and is absent from the list of templates.
        Assert.Equal(view, CInt(CLS_PLANTILLA.getAllVistasfromTemplate(id).Rows.Cast(Of DataRow).Single()("template_id")))
        Assert.DoesNotContain("Campos vista", CLS_PLANTILLA.GetAllPlantillas().Rows.Cast(Of DataRow).Select(Function(r) CStr(r("template_desc"))))
    End Sub

    <Fact>
    Public Sub FieldHelpIsSavedReadAndLookedUpInItsTable()
        db.Query("CREATE TABLE TEST_COLORES (CODIGO VARCHAR(10)); INSERT INTO TEST_COLORES (CODIGO) VALUES ('ROJO')")
        ' The help table points at TEST_COLORES and its CODIGO column, whose only value is ROJO.
        Dim tabId = CInt(Scalar("INSERT INTO TAB_EST (Descrip, TabNom, Campo1) VALUES ('Colores', 'TEST_COLORES', 'CODIGO'); SELECT SCOPE_IDENTITY()"))
        Assert.True(CLS_PLANTILLA.SaveHelpConf(5, "COLOR", tabId + 100))
        ' Saving help for the same template and field again replaces the earlier table id, as the
        ' lookup below shows.
        Assert.True(CLS_PLANTILLA.SaveHelpConf(5, "COLOR", tabId))
        Dim foundTab As Integer
        ' getHelpConf returns the help table's Descrip and sets the table id; an unknown field
        ' gives an empty string and 0.
        Assert.Equal("Colores", CLS_PLANTILLA.getHelpConf(5, "COLOR", foundTab))
        Assert.Equal(tabId, foundTab)
        Assert.Equal("", CLS_PLANTILLA.getHelpConf(5, "TALLA", foundTab))
        Assert.Equal(0, foundTab)
        ' isInHelpTable looks the value up in the column named by Campo1 of the given help table.
        Assert.True(CLS_PLANTILLA.isInHelpTable("ROJO", tabId))
        Assert.False(CLS_PLANTILLA.isInHelpTable("AZUL", tabId))
    End Sub

    <Fact>
    Public Sub TemplateReadsAndHelpCallsGiveTheirConnectionBack()
        Dim id = NewTemplate("Conexiones")
        db.Query("CREATE TABLE TEST_TALLAS (CODIGO VARCHAR(10)); INSERT INTO TEST_TALLAS (CODIGO) VALUES ('CH')")
        Dim tabId = CInt(Scalar("INSERT INTO TAB_EST (Descrip, TabNom, Campo1) VALUES ('Tallas', 'TEST_TALLAS', 'CODIGO'); SELECT SCOPE_IDENTITY()"))
        Dim found As New List(Of Object)
        ' On one pooled connection, each call must hand the connection back for the next call to
        ' get it. No messages, and every result present, show that none kept it.
        Dim msgs = db.OnOnePooledConnection(
            Sub()
                found.Add(CLS_PLANTILLA.getTemplateConf(id)?.Rows.Count)
                found.Add(CLS_PLANTILLA.getTemplateFieldsInfo(id)?.Tables.Count)
                found.Add(CLS_PLANTILLA.getTemplateFieldsInfo(id, "ENCABEZADO")?.Tables.Count)
                found.Add(CLS_PLANTILLA.GetAllPlantillas()?.Select("template_desc = 'Conexiones'").Length)
                found.Add(CLS_PLANTILLA.GetAllDescPlantillas()?.Select("template_desc = 'Conexiones'").Length)
                found.Add(CLS_PLANTILLA.SaveHelpConf(id, "TALLA", tabId))
                found.Add(CLS_PLANTILLA.getHelpConf(id, "TALLA", 0))
                found.Add(CLS_PLANTILLA.isInHelpTable("CH", tabId))
                found.Add(CLS_PLANTILLA.getAllVistasfromTemplate(id)?.Rows.Count)
                found.Add(CLS_PLANTILLA.chkIfTemplateExists("CONEXIONES"))
            End Sub)
        Assert.Empty(msgs)
        ' The expected values are one conf row, three field tables each time, one match in each
        ' list, the saved help and its lookup, and no views.
        Assert.Equal({1, 3, 3, 1, 1, True, "Tallas", True, 0, True}, found)
    End Sub

    <Fact>
    Public Sub HeaderTabsAreCreatedReadUpdatedAndDeleted()
        Dialogs.Answering(Sub() Call New CLS_TEMPLATEENCPAGES().checkBookStruct())
        Dim second As New CLS_TEMPLATEENCPAGES With {.TEMPLATEID = 77, .PAGENAME = "Detalle", .PAGEDESCRIPTION = "Datos de detalle", .PAGEORDER = 2}
        Dim first As New CLS_TEMPLATEENCPAGES With {.TEMPLATEID = 77, .PAGENAME = "General", .PAGEORDER = 1}
        ' The second tab is saved first, so the collection's order below comes from PAGEORDER, not
        ' from the order of insertion.
        Dim id = second.save()
        Assert.True(id > 0)
        first.save()
        Assert.Equal({"General", "Detalle"}, CLS_TEMPLATEENCPAGES.getPageCollection(77).Select(Function(p) p.PAGENAME))

        Dim page As New CLS_TEMPLATEENCPAGES(id)
        Assert.Equal({"77", "Detalle", "Datos de detalle", "2"}, {CStr(page.TEMPLATEID), page.PAGENAME, page.PAGEDESCRIPTION, CStr(page.PAGEORDER)})
        page.PAGENAME = "Lineas"
        ' Saving a tab that already exists updates it and returns 0.
        Assert.Equal(0, page.save())
        Assert.Equal("Lineas", CLS_TEMPLATEENCPAGES.getPageCollection(77)(1).PAGENAME)

        ' deletelogic returns 2 and keeps the row, marking MOD as -4 and AUTHOR_INPUT as tester.
        Assert.Equal(2, CLS_TEMPLATEENCPAGES.deletelogic(id))
        Assert.Equal("-4|tester", String.Join("|", db.Query("select MOD, AUTHOR_INPUT from TEMPLATEPAGES where ID = " & id).Rows(0).ItemArray))
    End Sub

    <Fact>
    Public Sub FieldSettingsAreInsertedAndUpdatedForEveryFieldType()
        ' A new control with no settings gives an empty ActualizaChecka.
        Assert.Equal("", New CLS_ControlBase().ActualizaChecka)
        For Each tipo In {"DATETIME", "INTEGER", "DECIMAL", "STRING", "DATAFIELD", "FORMULAE"}
            Dim c As New CLS_ControlBase With {.TipoCampo = tipo, .Nombre = "F_" & tipo, .Descripcion = tipo, .ID_Plantilla = 900, .Letra = "B", .Configuracion = 2}
            c.ID_Datos = c.Insert()
            Assert.True(c.ID_Datos > 0, tipo)
            ' The template-side row is added by hand with the same composite_ID, so Update_ finds
            ' a row in both tables.
            db.Query("INSERT INTO baseNG_ControlesEbookPlantilla (composite_ID, nombre, configuracion) VALUES (" & c.ID_Datos & ", 'F_" & tipo & "', 2)")
            c.Descripcion = tipo & " nuevo"
            c.Update_()
            ' Update_ writes the new description to the field row and to its template row alike.
            Assert.Equal(tipo & " nuevo|" & tipo & " nuevo", CStr(Scalar("select e.descripcion + '|' + p.descripcion from baseNG_ControlesEbook e join baseNG_ControlesEbookPlantilla p on p.composite_ID = e.composite_ID where e.composite_ID = " & c.ID_Datos)))
        Next
        ' cmdtype follows the type, in insertion order: N for DATETIME, 1 for INTEGER, DECIMAL and
        ' STRING, and empty for DATAFIELD and FORMULAE.
        Assert.Equal("N,1,1,1,,", String.Join(",", db.Query("select cmdtype from baseNG_ControlesEbook where idPlantilla = 900 order by composite_ID").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString)))

        For Each tipo In {"TEXTO", "CHOICE", "LOOKUP", "LINK", "CHECK", "FN"}
            Dim g As New CLS_GridColumnBase With {.TipoCampo = tipo, .Nombre = "G_" & tipo, .Descripcion = tipo, .ID_Plantilla = 901, .Letra = "C", .WebService = "ws"}
            g.ID_Datos = g.Insert_()
            Assert.True(g.ID_Datos > 0, tipo)
            g.Descripcion = tipo & " nuevo"
            g.Update_()
        Next
        ' Mid strips the "G_" prefix. TEXTO is stored with type 0, LINK as FILE, and CHOICE and
        ' LOOKUP under their own names; CHECK and FN get no type. Only CHECK keeps its web
        ' service.
        Assert.Equal({"TEXTO|0|TEXTO nuevo|", "CHOICE|CHOICE|CHOICE nuevo|", "LOOKUP|LOOKUP|LOOKUP nuevo|", "LINK|FILE|LINK nuevo|", "CHECK||CHECK nuevo|ws", "FN||FN nuevo|"},
                     db.Query("select NOMBRE, TIPO, DESCRIPCION, WS from TPLANTILLACAMPOS where ID_PLANTILLA = 901 order by ID_DATOS").Rows.Cast(Of DataRow).
                        Select(Function(r) Mid(CStr(r(0)), 3) & "|" & String.Join("|", r.ItemArray.Skip(1))).ToArray())
    End Sub

    <Fact>
    Public Sub InternalBookIsCreatedOnceWithItsFieldsAndTablesThenCompleted()
        ' The first check creates the CONSECUTIVOS internal book: its template, its block, and no
        ' messages.
        Assert.Empty(Dialogs.Answering(Sub() CLS_INTERNALBOOKSTRUCT.checkBookStruct("CONSECUTIVOS")))
        Dim id = CLS_INTERNALBOOKSTRUCT.getInternalBookId("CONSECUTIVOS")
        Assert.True(id > 0)
        Dim blk = CInt(Scalar("select CVE_BLOQ from BLOQUES where CVE_DOC = " & id))
        ' The four fields come back in the order they were created.
        Assert.Equal("ID_TIPO_DOC,ID_REALIZADO,IDJURIS,IDCENTRO", String.Join(",", db.Query("select nombre from baseNG_ControlesEbook where idPlantilla = " & id & " order by composite_ID").Rows.Cast(Of DataRow).Select(Function(r) r(0))))
        Assert.True(ModFunciones.chkifTableExists("INTERNAL_BOOK_DOC_" & blk))
        Assert.True(ModFunciones.chkifTableExists("INTERNAL_BOOK_DET_" & blk))
        Dim fieldsSql = "select count(*) from INTERNAL_BOOK_BLOQUE where COD_BLOQ in (" & id & ", " & blk & ")"
        ' Both the document and detail tables exist, named after the block id, and 13 field rows
        ' are listed between the template and the block.
        Assert.Equal(13, CInt(Scalar(fieldsSql)))

        ' Two field rows are removed so that a second check has to put them back.
        db.Query("DELETE FROM INTERNAL_BOOK_BLOQUE WHERE NOMBRE_CAMPO IN ('IDCENTRO', 'STATUS')")
        Assert.Empty(Dialogs.Answering(Sub() CLS_INTERNALBOOKSTRUCT.checkBookStruct("CONSECUTIVOS")))
        Assert.Equal(13, CInt(Scalar(fieldsSql)))
        ' The rebuilt IDCENTRO row has its stored text and varchar type, the count is 13 again,
        ' and the DOCUMENTO row is not duplicated.
        Assert.Equal("Funcionalidad aún no implementada|varchar", String.Join("|", db.Query("select NOMBRE_CLAVE, TIPO_DATO from INTERNAL_BOOK_BLOQUE where NOMBRE_CAMPO = 'IDCENTRO'").Rows(0).ItemArray))
        Assert.Equal(1, CInt(Scalar("select count(*) from DOCUMENTO where DESC_DOC = 'CONSECUTIVOS'")))

        Assert.Empty(Dialogs.Answering(Sub()
                                           ' Checking the pages book twice creates its document
                                           ' once, and its internal id is the one found through
                                           ' bookName_.
                                           Call New CLS_TEMPLATEENCPAGES().checkBookStruct()
                                           Call New CLS_TEMPLATEENCPAGES().checkBookStruct()
                                       End Sub))
        Assert.Equal(CLS_INTERNALBOOKSTRUCT.getInternalBookId(CLS_TEMPLATEENCPAGES.bookName_), CLS_TEMPLATEENCPAGES.getInternalBookId())
        Assert.Equal("TEMPLATEPAGES", CLS_TEMPLATEENCPAGES.getEncTableName())
        Assert.Equal(1, CInt(Scalar("select count(*) from DOCUMENTO where DESC_DOC = 'TemplatePages_Sist'")))
    End Sub
End Class
