' Builds three in-memory schema descriptions: one for attachments, one for eBook entries and one
' for parts. Each builder creates a new DatabaseSchemaDataTable, names it, and appends one row per
' column in a fixed order. Each row holds the column's field name, SQL type text, default value,
' nullability, identity flag and an optional initialization query. The builders share no state and
' may be called in any order. If any step throws, the builder shows a message box prefixed with
' the table name and returns Nothing, so callers must check for Nothing before using the result.
Imports System.Windows.Forms

Namespace eBook
Partial Public Class CLS_EBOOKSTRUCT

    ''' <summary>
    ''' Class-level table shared across the partial class. None of the builders below assigns it;
    ''' each returns its own new table instead of storing it here.
    ''' </summary>
    Private m_DataTable As DataTable

    ''' <summary>
    ''' Describes the seven attachment columns. ATTACH_ID comes first and is the only non-null
    ''' identity column. ATTACH_DATE is the only column with a non-empty default, and no column here
    ''' has an initialization query.
    ''' </summary>
    Private Function GetAttachSchemaTable() As LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable
        ' Starts as Nothing so that the path through the Catch block returns Nothing instead of a
        ' half-built table.
        Dim result As LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable = Nothing
        Try
            ' A fresh instance on every call, so a caller that edits the returned rows cannot
            ' affect what a later call returns.
            Dim databaseSchemaDataTable As New LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable()
            databaseSchemaDataTable.TableName = "AttachDataTable"
            ' Viewed as a plain DataTable to reach NewRow and Rows. NewRow builds a row with this
            ' table's columns but leaves it detached; it becomes part of the table only at
            ' Rows.Add.
            Dim dataTable As DataTable = databaseSchemaDataTable
            ' The cast to DatabaseSchemaRow gives typed access to FieldName, SQLTypeName and the
            ' other properties instead of indexing columns by name.
            Dim newRow As LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "ATTACH_ID"
            newRow.SQLTypeName = "varchar(50)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = False
            ' The identity flag pairs with AllowNull False. This is the same pattern each builder
            ' uses for its first, key column.
            newRow.IsIdentity = True
            newRow.InitializeQuery = String.Empty
            ' The order of the Rows.Add calls is the column order of the schema, so inserting a
            ' new column between two Add calls changes the position of every later column.
            dataTable.Rows.Add(newRow)
            ' Reusing the variable is harmless because the previous row is already added; each
            ' NewRow call returns a new, separate row object.
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "ATTACH_FILE_NAME"
            newRow.SQLTypeName = "varchar(50)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "ATTACH_EDITION"
            ' decimal(16,2) allows 16 digits in total with 2 after the point, so the largest value
            ' is 99999999999999.99.
            newRow.SQLTypeName = "decimal(16,2)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "ATTACH_DATE"
            newRow.SQLTypeName = "datetime"
            ' The default is stored as the text getdate(), a SQL Server function name. It only
            ' takes effect if the consumer writes it into SQL rather than using it as a literal
            ' value.
            newRow.DefaultValue = "getdate()"
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "NODE_ID"
            newRow.SQLTypeName = "varchar(50)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "ATTACH_OWNER"
            ' Owner names get 80 characters, wider than the 50 used for the ID columns.
            newRow.SQLTypeName = "varchar(80)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "ATTACH_ORIGINAL_NAME"
            ' The original file name gets 100 characters, while ATTACH_FILE_NAME above is limited
            ' to 50.
            newRow.SQLTypeName = "varchar(100)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            result = databaseSchemaDataTable
            ' The success path returns from inside the Try, so the Return after End Try is reached
            ' only when an exception was caught.
            Return result
        Catch ex As System.Exception
            ' The table name prefix tells which builder failed. MessageBox.Show is modal, so the
            ' calling thread waits until the user dismisses it before Nothing is returned.
            MessageBox.Show("AttachDataTable " & ex.Message)

        End Try
        ' Reached only after the Catch block, when result still holds Nothing.
        Return result
    End Function
    ''' <summary>
    ''' Describes 34 eBook columns keyed by EBOOK_ID. Twelve of the columns carry an
    ''' InitializeQuery, a parameterized SQL query whose @ names match other field names in this
    ''' schema, so those values can be looked up from related tables.
    ''' </summary>
    Private Function GetEBookSchemaTable() As LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable
        ' Nothing is the failure result, as in the attachment builder.
        Dim result As LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable = Nothing
        Try
            Dim databaseSchemaDataTable As New LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable()
            ' The TableName also appears in the error message below, which keeps failures
            ' traceable to this builder.
            databaseSchemaDataTable.TableName = "eBookDataTable"
            Dim dataTable As DataTable = databaseSchemaDataTable
            Dim newRow As LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "EBOOK_ID"
            newRow.SQLTypeName = "varchar(50)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = False
            newRow.IsIdentity = True
            newRow.InitializeQuery = String.Empty
            ' EBOOK_ID is the identity key; every later column allows null.
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "BOOK_ID"
            newRow.SQLTypeName = "varchar(100)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "EBOOK_ORDER"
            newRow.SQLTypeName = "int"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            ' Computes the next order within one book. For example, if the rows for @BOOK_ID have
            ' EBOOK_ORDER 3, NULL and 5, ISNULL turns NULL into 0, the inner max is 5, and the
            ' result is 6. If no row matches, the inner MAX yields NULL and NULL+1 stays NULL, so
            ' the first entry of a book gets NULL rather than 1.
            newRow.InitializeQuery = "SELECT max(b.ORD)+1 ORD FROM (SELECT max(ISNULL(EBOOK_ORDER,0)) ORD FROM eBOOK a WHERE a.BOOK_ID = @BOOK_ID) b"
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "PART_ID"
            newRow.SQLTypeName = "varchar(50)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "BOOK_TITLE"
            newRow.SQLTypeName = "varchar(50)"
            ' The type is varchar(50) and the default is stored as the text given here. Whether
            ' the default is evaluated depends on how the consumer emits it.
            newRow.DefaultValue = "getdate()"
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "TITLE_SUFFIX"
            newRow.SQLTypeName = "varchar(50)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "SECTION_TITLE"
            newRow.SQLTypeName = "varchar(30)"
            ' [NONE] is a literal placeholder string used as the default in several columns, in
            ' place of the empty string most other columns use.
            newRow.DefaultValue = "[NONE]"
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "PAGE_TITLE"
            newRow.SQLTypeName = "varchar(30)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "PAGE_NUMBER"
            newRow.SQLTypeName = "varchar(30)"
            newRow.DefaultValue = "[NONE]"
            newRow.AllowNull = True
            newRow.IsIdentity = False
            ' The lookup matches all eight key columns with equality. Under SQL comparison rules,
            ' a parameter that is NULL makes its condition unknown and excludes every row, so a
            ' page number is found only when every key has a value.
            newRow.InitializeQuery = "SELECT PAGE_NUMBER FROM eBOOK_PAGE WHERE PAGE_ID = @PAGE_ID AND EBOOK_ID = @EBOOK_ID AND BOOK_ID = @BOOK_ID AND BOOKLET_ID = @BOOKLET_ID AND PART_ID = @PART_ID AND ORDER_PART_ID = @ORDER_PART_ID AND SECTION_ID = @SECTION_ID AND ORDER_SECTION_ID = @ORDER_SECTION_ID"
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "BOOKLET_ID"
            newRow.SQLTypeName = "varchar(50)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "ORDER_PART_ID"
            newRow.SQLTypeName = "varchar(50)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "PAGE_COLOR"
            newRow.SQLTypeName = "varchar(100)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "SECTION_ID"
            newRow.SQLTypeName = "varchar(50)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "ORDER_SECTION_ID"
            newRow.SQLTypeName = "varchar(50)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "PAGE_ID"
            newRow.SQLTypeName = "varchar(100)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "EDITION_ID"
            newRow.SQLTypeName = "varchar(50)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "EDITION_DESCRIPTION"
            ' Type names are written in mixed case, for example VARCHAR and varchar. SQL Server
            ' treats type names case-insensitively, so both spellings name the same type there.
            newRow.SQLTypeName = "VARCHAR(500)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "VOLUME_ID"
            newRow.SQLTypeName = "varchar(50)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "VOLUME_DESCRIPTION"
            newRow.SQLTypeName = "VARCHAR(500)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "PAGE_IMAGE_NAME"
            newRow.SQLTypeName = "varchar(30)"
            newRow.DefaultValue = "[NONE]"
            newRow.AllowNull = True
            newRow.IsIdentity = False
            ' Uses the same eight-key match as PAGE_NUMBER, so the same rule holds: any NULL key
            ' parameter returns no row.
            newRow.InitializeQuery = "SELECT PAGE_IMAGE_NAME FROM eBOOK_PAGE WHERE PAGE_ID = @PAGE_ID AND EBOOK_ID = @EBOOK_ID AND BOOK_ID = @BOOK_ID AND BOOKLET_ID = @BOOKLET_ID AND PART_ID = @PART_ID AND ORDER_PART_ID = @ORDER_PART_ID AND SECTION_ID = @SECTION_ID AND ORDER_SECTION_ID = @ORDER_SECTION_ID"
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "FRONTMATTER_ID"
            newRow.SQLTypeName = "VARCHAR(50)"
            newRow.DefaultValue = "[NONE]"
            newRow.AllowNull = True
            newRow.IsIdentity = False
            ' Filters on fifteen equality conditions, including @FRONTMATTER_ORDER, which is not a
            ' field name defined in this table. A value for that parameter must therefore come
            ' from outside this schema for the lookup to match.
            newRow.InitializeQuery = "SELECT FRONTMATTER_ID FROM eBOOK_FRONTMATTER WHERE EBOOK_ID = @EBOOK_ID AND BOOK_ID = @BOOK_ID AND BOOKLET_ID = @BOOKLET_ID AND PART_ID = @PART_ID AND ORDER_PART_ID = @ORDER_PART_ID AND SECTION_ID = @SECTION_ID AND ORDER_SECTION_ID = @ORDER_SECTION_ID AND PAGE_ID = @PAGE_ID AND IMAGE_ID = @IMAGE_ID AND FIGURE_ID = @FIGURE_ID AND SERIES_ID = @SERIES_ID AND EDITION_ID = @EDITION_ID AND REVISION_ID = @REVISION_ID AND VOLUME_ID = @VOLUME_ID AND FRONTMATTER_ORDER = @FRONTMATTER_ORDER"
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "MATTER_ID"
            newRow.SQLTypeName = "VARCHAR(50)"
            newRow.DefaultValue = "[NONE]"
            newRow.AllowNull = True
            newRow.IsIdentity = False
            ' Mirrors the front-matter lookup against eBOOK_MATTER, with MATTER_ORDER as the last
            ' condition. Any of its fifteen parameters being NULL yields no row.
            newRow.InitializeQuery = "SELECT MATTER_ID FROM eBOOK_MATTER WHERE EBOOK_ID = @EBOOK_ID AND BOOK_ID = @BOOK_ID AND BOOKLET_ID = @BOOKLET_ID AND PART_ID = @PART_ID AND ORDER_PART_ID = @ORDER_PART_ID AND SECTION_ID = @SECTION_ID AND ORDER_SECTION_ID = @ORDER_SECTION_ID AND PAGE_ID = @PAGE_ID AND IMAGE_ID = @IMAGE_ID AND FIGURE_ID = @FIGURE_ID AND SERIES_ID = @SERIES_ID AND EDITION_ID = @EDITION_ID AND REVISION_ID = @REVISION_ID AND VOLUME_ID = @VOLUME_ID AND MATTER_ORDER = @MATTER_ORDER"
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "AFTERMATTER_ID"
            newRow.SQLTypeName = "VARCHAR(50)"
            newRow.DefaultValue = "[NONE]"
            newRow.AllowNull = True
            newRow.IsIdentity = False
            ' The same fifteen-condition shape, against eBOOK_AFTERMATTER with AFTERMATTER_ORDER
            ' last.
            newRow.InitializeQuery = "SELECT AFTERMATTER_ID FROM eBOOK_AFTERMATTER WHERE EBOOK_ID = @EBOOK_ID AND BOOK_ID = @BOOK_ID AND BOOKLET_ID = @BOOKLET_ID AND PART_ID = @PART_ID AND ORDER_PART_ID = @ORDER_PART_ID AND SECTION_ID = @SECTION_ID AND ORDER_SECTION_ID = @ORDER_SECTION_ID AND PAGE_ID = @PAGE_ID AND IMAGE_ID = @IMAGE_ID AND FIGURE_ID = @FIGURE_ID AND SERIES_ID = @SERIES_ID AND EDITION_ID = @EDITION_ID AND REVISION_ID = @REVISION_ID AND VOLUME_ID = @VOLUME_ID AND AFTERMATTER_ORDER = @AFTERMATTER_ORDER"
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "IMAGE_ID"
            newRow.SQLTypeName = "varchar(50)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            ' IMAGE_ID and FIGURE_ID are plain columns with no query. Their values are inputs to
            ' the IMAGE_ORIGINAL_NAME and FIGURE_ORIGINAL_NAME lookups further down.
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "FIGURE_ID"
            newRow.SQLTypeName = "varchar(50)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "SERIES_ID"
            newRow.SQLTypeName = "varchar(50)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "REVISION_ID"
            newRow.SQLTypeName = "varchar(50)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "ORDER_PAGE_ID"
            newRow.SQLTypeName = "varchar(50)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "PAGE_DESCRIPTION"
            newRow.SQLTypeName = "varchar(30)"
            newRow.DefaultValue = "[NONE]"
            newRow.AllowNull = True
            newRow.IsIdentity = False
            ' Unlike PAGE_NUMBER, this lookup needs only @PAGE_ID, so it still finds the page when
            ' other key values are NULL.
            newRow.InitializeQuery = "SELECT PAGE_DESCRIPTION FROM eBOOK_PAGE WHERE PAGE_ID = @PAGE_ID"
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "PAGE_ARCHIVE_INDEX"
            newRow.SQLTypeName = "varchar(30)"
            newRow.DefaultValue = "[NONE]"
            newRow.AllowNull = True
            newRow.IsIdentity = False
            ' Uses the same single-key lookup on PAGE_ID as PAGE_DESCRIPTION, with a varchar(30)
            ' target.
            newRow.InitializeQuery = "SELECT PAGE_ARCHIVE_INDEX FROM eBOOK_PAGE WHERE PAGE_ID = @PAGE_ID"
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "PAGE_ORIGINAL_NAME"
            newRow.SQLTypeName = "varchar(200)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            ' The target is varchar(200), but the default is the empty string rather than [NONE],
            ' unlike the neighbouring page columns.
            newRow.InitializeQuery = "SELECT PAGE_ORIGINAL_NAME FROM eBOOK_PAGE WHERE PAGE_ID = @PAGE_ID"
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "IMAGE_ORIGINAL_NAME"
            newRow.SQLTypeName = "VARCHAR(50)"
            newRow.DefaultValue = "[NONE]"
            newRow.AllowNull = True
            newRow.IsIdentity = False
            ' Keyed only by @IMAGE_ID against eBOOK_PAGE_IMAGE; the value comes from the IMAGE_ID
            ' column defined above.
            newRow.InitializeQuery = "SELECT IMAGE_ORIGINAL_NAME FROM eBOOK_PAGE_IMAGE WHERE IMAGE_ID = @IMAGE_ID"
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "FIGURE_ORIGINAL_NAME"
            newRow.SQLTypeName = "varchar(100)"
            newRow.DefaultValue = "[NONE]"
            newRow.AllowNull = True
            newRow.IsIdentity = False
            ' Keyed only by @FIGURE_ID against eBOOK_FIGURE, following the same pattern as the
            ' image lookup.
            newRow.InitializeQuery = "SELECT FIGURE_ORIGINAL_NAME FROM eBOOK_FIGURE WHERE FIGURE_ID = @FIGURE_ID"
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "EBOOK_RELEVANT_ID"
            newRow.SQLTypeName = "varchar(30)"
            newRow.DefaultValue = "[NONE]"
            newRow.AllowNull = True
            newRow.IsIdentity = False
            ' Reads a value from the eBOOK table itself by @EBOOK_ID, so it resolves only for an
            ' entry whose EBOOK_ID already exists there.
            newRow.InitializeQuery = "SELECT EBOOK_RELEVANT_ID FROM eBOOK WHERE EBOOK_ID = @EBOOK_ID"
            dataTable.Rows.Add(newRow)
            result = databaseSchemaDataTable
            ' Success returns here; the Return after End Try serves only the exception path.
            Return result
        Catch ex As System.Exception
            ' Shows the failure with the eBookDataTable prefix and then falls through to return
            ' Nothing.
            MessageBox.Show("eBookDataTable " & ex.Message)

        End Try
        Return result
    End Function
    Private Function GetPartsSchemaTable() As LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable
        Dim result As LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable = Nothing
        Try
            Dim databaseSchemaDataTable As New LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable()
            databaseSchemaDataTable.TableName = "PartsDataTable"
            Dim dataTable As DataTable = databaseSchemaDataTable
            Dim newRow As LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "PART_ID"
            newRow.SQLTypeName = "varchar(50)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = False
            newRow.IsIdentity = True
            newRow.InitializeQuery = String.Empty
            ' PART_ID is the non-null identity key here, while in the eBook schema the same name
            ' is an ordinary nullable column.
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "EBOOK_ID"
            ' Typed int here, while the eBook schema gives EBOOK_ID varchar(50). Values moved
            ' between the two descriptions cross different SQL types.
            newRow.SQLTypeName = "int"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "EBOOK_ORDER"
            ' EBOOK_ORDER is varchar(100) here, but int in the eBook schema, where it is computed
            ' by the max-plus-one query.
            newRow.SQLTypeName = "varchar(100)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "BOOKLET_ID"
            newRow.SQLTypeName = "varchar(50)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "ORDER_PART_ID"
            newRow.SQLTypeName = "varchar(50)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "PART_TITLE"
            newRow.SQLTypeName = "varchar(50)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "PAGE_COLOR"
            newRow.SQLTypeName = "varchar(100)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "PART_DESCRIPTION"
            newRow.SQLTypeName = "varchar(30)"
            newRow.DefaultValue = "[NONE]"
            newRow.AllowNull = True
            newRow.IsIdentity = False
            ' Looks up the description by PART_ID alone; the text is limited to 30 characters by
            ' the varchar(30) type.
            newRow.InitializeQuery = "SELECT PART_DESCRIPTION FROM eBOOK_PART WHERE PART_ID = @PART_ID"
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "PAGE_NUMBER"
            newRow.SQLTypeName = "varchar(30)"
            newRow.DefaultValue = "[NONE]"
            newRow.AllowNull = True
            newRow.IsIdentity = False
            ' Filters eBOOK_PAGE only by PART_ID. A part with several pages makes this query
            ' return one row per page, so which page number is used depends on how the consumer
            ' reads the result.
            newRow.InitializeQuery = "SELECT PAGE_NUMBER FROM eBOOK_PAGE WHERE PART_ID = @PART_ID"
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "PART_EDITION"
            newRow.SQLTypeName = "varchar(30)"
            newRow.DefaultValue = "[NONE]"
            newRow.AllowNull = True
            newRow.IsIdentity = False
            ' PART_EDITION defaults to [NONE] but has no lookup query, so that placeholder stands
            ' unless a caller supplies a value.
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            newRow = CType(dataTable.NewRow(), LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            newRow.FieldName = "PART_ORDER"
            ' PART_ORDER is stored as varchar(50), so if orders are compared as text, "10" sorts
            ' before "9".
            newRow.SQLTypeName = "varchar(50)"
            newRow.DefaultValue = String.Empty
            newRow.AllowNull = True
            newRow.IsIdentity = False
            newRow.InitializeQuery = String.Empty
            dataTable.Rows.Add(newRow)
            result = databaseSchemaDataTable
            ' Returned from inside the Try, as in the other builders.
            Return result
        Catch ex As System.Exception
            ' Builds the same "name message" text with String.Format instead of concatenation; the
            ' result matches the other builders' format.
            MessageBox.Show(String.Format("PartsDataTable {0}", ex.Message))

        End Try
        ' Reached only after an exception, returning the initial Nothing.
        Return result
    End Function
End Class
End Namespace
