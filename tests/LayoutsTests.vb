Imports LORVAVEX.MINETRA.CoreFoundation

Public Class LayoutsTests
    ' One line per column: name|SQL type|default|allows null|identity|initialize query.
    Private Shared Function Cols(t As DataTable) As String()
        ' Joins six fields of each column row with "|". A column with no name, type, default or
        ' initialize query, that allows null and is no identity, therefore reads "|||True|False|".
        ' Blank rows in the expected arrays are spelled this way.
        Return t.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r("FieldName"), r("SQLTypeName"), r("DefaultValue"), r("AllowNull"), r("IsIdentity"), r("InitializeQuery"))).ToArray()
    End Function

    <Fact>
    Public Sub EBookStructGivesEveryLayoutInOrder()
        Dim ds = eBook.CLS_EBOOKSTRUCT.getTableStruct()
        Assert.Equal("EBOOK", ds.DataSetName)
        ' Assert.Equal compares the arrays position by position, so this pins both the order in
        ' which the builder adds its tables and the row count of each. For example, "Books:40"
        ' means the Books layout describes 40 columns.
        Assert.Equal({"TABLEEBOOK:22", "TBL_USERS_EBOOKS:7", "EBOOK_MULTIMEDIAS:11", "TBL_GROUPS_OF_USERS:10", "PartsDataTable:11",
                      "TBL_PDF:20", "TBL_Audio:15", "TBL_video:15", "Books:40", "gen_docs:41", "t_publication:5", "gen_docs_tables:4",
                      "EBOOK_MODEL:24", "EBOOK_OBJECTS:12", "TABLEEBADMINI:19", "TABLEEBADQUIRIDO:9", "TBL_CHAPTER_REVISIONS:15",
                      "TBL_EBOOKS_CHAPTERS:8", "396769746:12", "396769545:4", "396769434:3", "eBookDataTable:34", "DEFAULT_TABLE:37",
                      "396769500:14", "396771114:6", "AttachDataTable:7", "EBOOK_COMPLEMENTO:29"},
                     ds.Tables.Cast(Of DataTable).Select(Function(t) t.TableName & ":" & t.Rows.Count).ToArray())
        ' AttachDataTable is checked whole. ATTACH_ID is its only non-null identity column, and
        ' ATTACH_DATE is the only one with a default.
        Assert.Equal({"ATTACH_ID|varchar(50)||False|True|", "ATTACH_FILE_NAME|varchar(50)||True|False|", "ATTACH_EDITION|decimal(16,2)||True|False|",
                      "ATTACH_DATE|datetime|getdate()|True|False|", "NODE_ID|varchar(50)||True|False|", "ATTACH_OWNER|varchar(80)||True|False|",
                      "ATTACH_ORIGINAL_NAME|varchar(100)||True|False|"}, Cols(ds.Tables("AttachDataTable")))
        ' TBL_USERS_EBOOKS keeps two rows with neither name nor type, and one with only a STRING
        ' type. The test pins those blanks, so filling or dropping them makes it fail.
        Assert.Equal({"USERS_EBOOKS_ID|NUMBER||False|True|", "USER_ID|STRING||True|False|", "START_DATE|DATE||True|False|", "|||True|False|",
                      "|||True|False|", "|STRING||True|False|", "END_DATE|DATE||True|False|"}, Cols(ds.Tables("TBL_USERS_EBOOKS")))
        ' The Global.St* strings are hidden: gen_docs, t_publication and gen_docs_tables carry their tokens where those texts stand.
        Assert.Equal({"idpublication|int||False|True|", "type_doc|json||True|False|", "tb_json|int||True|False|", "datatable|boolean|St105|True|False|"},
                     Cols(ds.Tables("gen_docs_tables")))
        Assert.Equal("idpub|int||True|False|St98", Cols(ds.Tables("t_publication"))(1))
        ' Index 30 is the 31st of DEFAULT_TABLE's 37 rows. Its initialize query falls back to 1,
        ' the same value as its default.
        Assert.Equal("VERSION|int|1|True|False|isnull(VERSION, 1)", Cols(ds.Tables("DEFAULT_TABLE"))(30))
        ' The filter matches FieldName exactly, so a length of 1 proves EBOOK_ID is listed once
        ' and not repeated.
        Assert.Equal(1, ds.Tables("PartsDataTable").Select("FieldName = 'EBOOK_ID'").Length)
        Assert.Equal("varchar(100)", ds.Tables("Books").Select("FieldName = 'NameBook'")(0)("SQLTypeName"))
        Assert.Equal("string255", ds.Tables("EBOOK_MULTIMEDIAS").Select("FieldName = 'Url'")(0)("SQLTypeName"))
    End Sub

    <Fact>
    Public Sub EstuderTableStructGivesSixteenLayoutsWithAlterRows()
        Dim ds = Estuder.CLS_TableStruct.getTableStruct()
        Assert.Equal({"Materi_:7", "MateriProp_:28", "DictioElements_:4", "PhysicalDocument_:17", "GeneralInformation_:10", "SettingConnection_:4",
                      "Document_:9", "AppSettings_:10", "ThisElements_:4", "DictioElementProp_:4", "DictioPropPhysicalQuimica_:9", "Propit_:14",
                      "ElementsProeprties_:11", "Elements_:7", "Validation_:2", "ThisElementProperty_:7"},
                     ds.Tables.Cast(Of DataTable).Select(Function(t) t.TableName & ":" & t.Rows.Count).ToArray())
        ' In these layouts, a default that needs its own statement is added as a trailing row with
        ' no name or type, AllowNull False, and the ALTER TABLE text as its initialize query.
        ' Last() picks that row.
        Assert.Equal("|||False|False|ALTER TABLE Propit_ ADD DEFAULT((0)) FOR [Photosensitive]", Cols(ds.Tables("Propit_")).Last())
        Assert.Equal("|||False|False|ALTER TABLE ElementsProeprties_ ADD DEFAULT('No Editar') FOR SecurityLevel", Cols(ds.Tables("ElementsProeprties_")).Last())
        ' Elements_ keeps the default twice: the Security row carries it as DefaultValue, and the
        ' closing row adds it again by ALTER TABLE.
        Assert.Equal({"ID_elements|bigint||False|False|", "Code_element_|varchar||False|False|", "DescriptionElement|nvarchar||True|False|",
                      "IdGroup|bigint||True|False|", "Security|nvarchar|No Editar|True|False|", "DateElement|datetime||True|False|",
                      "|||False|False|ALTER TABLE Elements_ ADD DEFAULT('No Editar') FOR Security"}, Cols(ds.Tables("Elements_")))
    End Sub

    <Fact>
    Public Sub ReservedNamesListAndCheck()
        ' ReservedNames is compared as an ordered sequence, so adding, removing or moving a name
        ' breaks this check.
        Assert.Equal({"Type", "Field_Name", "Export_Format", "Is_Null", "Description", "Size", "Align", "STR", "Field_Alias",
                      "Calculated_Formula", "Default_Value", "Field_Show_Calculation", "Rule_Value", "Rule_Message"}, eBook.ReservedNames)
        ' The match ignores surrounding spaces and letter case: " field_name " counts as
        ' "Field_Name".
        Assert.True(eBook.ModFunciones.isReservedName(" field_name "))
        Assert.False(eBook.ModFunciones.isReservedName("Amount"))
    End Sub
End Class
