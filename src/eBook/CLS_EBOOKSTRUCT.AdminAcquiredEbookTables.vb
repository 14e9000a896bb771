Imports LORVAVEX.PROCNASA.Data.GeneralTables

Namespace eBook
Partial Public Class CLS_EBOOKSTRUCT
        ''' <summary>
        ''' Builds the column list for TABLEEBADMINI as one DatabaseSchemaRow per column, in the
        ''' order the rows are added. Nothing here touches a database. The returned table only
        ''' describes the columns.
        ''' </summary>
        Private Function PHSCHEMA_TABLEEBADMINI() As DatabaseSchemaDataTable
            ' dbtResult is declared before Try so that the Return inside Try can reach it. The
            ' Catch never reads it, so its starting value of Nothing has no bearing on what the
            ' function hands back.
            Dim dbtResult As DatabaseSchemaDataTable = Nothing
            Try
                ' The table is constructed inside Try, so a failure here is caught like any other.
                ' The user sees it in a message, and the function ends with a Nothing result.
                dbtResult = New DatabaseSchemaDataTable
                ' TableName is the only place this list records which table it describes. The rows
                ' below are tied to that name only by belonging to this DataTable, so renaming the
                ' table needs no change to any row.
                dbtResult.TableName = "TABLEEBADMINI"
                ' One row variable is reused for every column. Each row must be passed to Rows.Add
                ' before the next NewRow replaces the variable's reference, or that row never
                ' joins the list.
                Dim Schema As DatabaseSchemaRow
                ' NewRow only creates a row shaped like this table, and the cast gives typed
                ' access to its fields. The row becomes part of the list only when Rows.Add runs.
                ' The trailing number is the row's position in the table, so adding or removing a
                ' row shifts every later number.
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow)            '0
                ' The key column is added first, so it sits at index 0 of Rows. All three builders
                ' in this class put their key at that position.
                Schema.FieldName = "IDEBADMINI"
                ' Each type name is a type constant followed by a size in parentheses. Types given
                ' no length still get "(0)", while varchar rows carry a real length such as
                ' "(50)".
                Schema.SQLTypeName = SQLTypeBigint & "(0)"
                ' An empty DefaultValue means the row names no default. Only a non-empty string,
                ' such as the "-1" or the getdate() expressions further down, carries one.
                Schema.DefaultValue = String.Empty
                ' In every table here, the first row is the only one marked as identity, and it
                ' never accepts nulls.
                Schema.AllowNull = False
                Schema.IsIdentity = True
                ' No row in any of the three tables carries an initialization query.
                Schema.InitializeQuery = String.Empty
                ' After this Add, Rows.Count is 1. Each later Add appends at the end, so the order
                ' of these blocks is the column order of the list.
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '1
                ' ORIENTACION uses the same bigint type constant as the key, but it is neither
                ' identity nor required.
                Schema.FieldName = "ORIENTACION"
                Schema.SQLTypeName = SQLTypeBigint & "(0)"
                Schema.DefaultValue = String.Empty
                ' In this table, every column after the key accepts nulls, so none of the settings
                ' columns is required.
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '2
                Schema.FieldName = "FONDO"
                ' FONDO and the seven columns after it, through CONTENTINICIAL, share the
                ' SQLTypeFKImage type with a "(0)" size. A change to that constant therefore
                ' reaches all eight at once.
                Schema.SQLTypeName = SQLTypeFKImage & "(0)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '3
                Schema.FieldName = "FONDOVERSO"
                Schema.SQLTypeName = SQLTypeFKImage & "(0)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '4
                Schema.FieldName = "LOGO"
                Schema.SQLTypeName = SQLTypeFKImage & "(0)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '5
                Schema.FieldName = "IMAGENLOGO"
                Schema.SQLTypeName = SQLTypeFKImage & "(0)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '6
                Schema.FieldName = "IMAGENLOGOVERSO"
                Schema.SQLTypeName = SQLTypeFKImage & "(0)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '7
                Schema.FieldName = "IMAGENINSTITUCIONAL"
                Schema.SQLTypeName = SQLTypeFKImage & "(0)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '8
                Schema.FieldName = "IMAGENINSTITUCIONALVERSO"
                Schema.SQLTypeName = SQLTypeFKImage & "(0)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '9
                ' CONTENTINICIAL is the last column in the run that uses SQLTypeFKImage. The rows
                ' that follow switch to int and varchar types.
                Schema.FieldName = "CONTENTINICIAL"
                Schema.SQLTypeName = SQLTypeFKImage & "(0)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '10
                Schema.FieldName = "IMAGENINICIALH"
                ' IMAGENINICIALH switches to the SQLTypeInt constant. Like the other fixed-size
                ' types, it still gets the "(0)" suffix.
                Schema.SQLTypeName = SQLTypeInt & "(0)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '11
                Schema.FieldName = "IMAGENINICIALV"
                ' IMAGENINICIALV is the first varchar column here and the first with a real
                ' length. SQLTypeVarchar & "(50)" yields the varchar constant immediately followed
                ' by "(50)".
                Schema.SQLTypeName = SQLTypeVarchar & "(50)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '12
                Schema.FieldName = "CONTENTODIINICIALURL"
                ' CONTENTODIINICIALURL shares the 50-character limit. A varchar column declared
                ' with that size holds at most 50 characters.
                Schema.SQLTypeName = SQLTypeVarchar & "(50)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '13
                Schema.FieldName = "CONTENTODIINICIALTIPO"
                ' CONTENTODIINICIALTIPO is a nullable int with no default, the last named column
                ' in this list.
                Schema.SQLTypeName = SQLTypeInt & "(0)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '14
                ' Rows 14 through 18 leave FieldName empty but are still added. They count toward
                ' the table's 19 rows and hold their own index positions.
                Schema.FieldName = ""
                Schema.SQLTypeName = SQLTypeInt & "(0)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '15
                Schema.FieldName = ""
                ' With SQLTypeName empty, this row carries neither a type constant nor a "(size)"
                ' suffix, unlike every row that uses a constant.
                Schema.SQLTypeName = ""
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '16
                Schema.FieldName = ""
                ' Row 16 has a type but no name: a varchar with length 50, the same type string as
                ' IMAGENINICIALV.
                Schema.SQLTypeName = SQLTypeVarchar & "(50)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '17
                Schema.FieldName = ""
                ' Row 17 repeats row 15's shape, with both FieldName and SQLTypeName empty.
                Schema.SQLTypeName = ""
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '18
                Schema.FieldName = ""
                Schema.SQLTypeName = SQLTypeVarchar & "(50)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                ' This last Add brings Rows.Count to 19, with indexes 0 through 18 matching the
                ' trailing numbers on each NewRow line.
                dbtResult.Rows.Add(Schema)
                ' The Return sits inside Try, so reaching End Try means the Catch has already run.
                Return dbtResult
            Catch ex As Exception
                ' The exception is reported to the user and not rethrown. Execution then falls off
                ' End Function, which returns Nothing rather than the partly built dbtResult, so
                ' callers must check for Nothing.
                MessageBox.Show("Problemas carga esquema de la base de datos: " & ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Builds the column list for TABLEEBADQUIRIDO with the same shape as above: the identity
        ''' key first, then columns that all accept nulls.
        ''' </summary>
        Private Function PHSCHEMA_TABLEEBADQUIRIDO() As DatabaseSchemaDataTable
            ' The same scope pattern as the first builder applies: dbtResult is visible to the
            ' Return inside Try, while the Catch path still ends in Nothing.
            Dim dbtResult As DatabaseSchemaDataTable = Nothing
            Try
                dbtResult = New DatabaseSchemaDataTable
                ' This second list is named TABLEEBADQUIRIDO and holds nine rows in total.
                dbtResult.TableName = "TABLEEBADQUIRIDO"
                Dim Schema As DatabaseSchemaRow
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '0
                ' The IDEBADQUIRIDO row is built with exactly the same settings as IDEBADMINI and
                ' IDEBOOK: bigint with "(0)", no default, not null, identity and no initialization
                ' query. Only FieldName differs.
                Schema.FieldName = "IDEBADQUIRIDO"
                Schema.SQLTypeName = SQLTypeBigint & "(0)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = False
                Schema.IsIdentity = True
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '1
                Schema.FieldName = "FECHA"
                ' FECHA is declared with SQLTypeFKImage and "(0)", the same type string used for
                ' the image-named columns in TABLEEBADMINI.
                Schema.SQLTypeName = SQLTypeFKImage & "(0)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '2
                Schema.FieldName = "ESTADO"
                ' ESTADO is a nullable int with an empty DefaultValue.
                Schema.SQLTypeName = SQLTypeInt & "(0)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '3
                Schema.FieldName = "PRECIO"
                ' This PRECIO uses SQLTypeFKImage, while TABLEEBOOK declares its own PRECIO with
                ' SQLTypeMoney. The two rows are built separately, so changing one leaves the
                ' other as it is.
                Schema.SQLTypeName = SQLTypeFKImage & "(0)"
                ' DefaultValue is always text. "-1" is the only literal default in the three
                ' tables; the others are empty or a T-SQL expression.
                Schema.DefaultValue = "-1"
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '4
                Schema.FieldName = "NSHIPPING"
                ' NSHIPPING and the ENTREGA row after it are both nullable varchar columns of
                ' length 50 with no default.
                Schema.SQLTypeName = SQLTypeVarchar & "(50)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '5
                Schema.FieldName = "ENTREGA"
                Schema.SQLTypeName = SQLTypeVarchar & "(50)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '6
                Schema.FieldName = "URLDESCARGA"
                ' The 150-character length is three times the 50 used by the other varchar columns
                ' here. TABLEEBOOK declares URLDESCARGA with the same type and length.
                Schema.SQLTypeName = SQLTypeVarchar & "(150)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                ' The literal "" here and String.Empty elsewhere are the same value, so mixing the
                ' two spellings changes nothing in the row.
                Schema.InitializeQuery = ""
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '7
                ' Rows 7 and 8 leave FieldName empty. Both are declared as SQLTypeDateTime with a
                ' "(0)" suffix, and only row 8 has a default.
                Schema.FieldName = ""
                Schema.SQLTypeName = SQLTypeDateTime & "(0)"
                Schema.DefaultValue = ""
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = ""
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '8
                Schema.FieldName = ""
                Schema.SQLTypeName = SQLTypeDateTime & "(0)"
                ' This default is a T-SQL expression rather than a literal. getdate() returns the
                ' database server's current date and time, not the client machine's.
                Schema.DefaultValue = "CONVERT ( datetime, getdate())"
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = ""
                dbtResult.Rows.Add(Schema)
                ' Reaching this Return means all nine rows, indexes 0 through 8, were added
                ' without an exception.
                Return dbtResult
            Catch ex As Exception
                ' As in the other builders, the error is swallowed and the caller receives
                ' Nothing.
                MessageBox.Show("Problemas carga esquema de la base de datos: " & ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Builds the column list for TABLEEBOOK. Unlike the other two tables, it has columns
        ''' besides the key with AllowNull False, so those columns must hold a value in every book
        ''' row.
        ''' </summary>
        Private Function PHSCHEMA_TABLEEBOOK() As DatabaseSchemaDataTable
            ' The scope pattern is the same as in the other two builders: dbtResult is visible to
            ' the Return inside Try, and the Catch path yields Nothing.
            Dim dbtResult As DatabaseSchemaDataTable = Nothing
            Try
                dbtResult = New DatabaseSchemaDataTable
                ' The third list is named TABLEEBOOK and is the longest of the three, with 22
                ' rows.
                dbtResult.TableName = "TABLEEBOOK"
                Dim Schema As DatabaseSchemaRow
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '0
                ' IDEBOOK is the identity key at index 0, built with the same settings as the keys
                ' in the other two lists.
                Schema.FieldName = "IDEBOOK"
                Schema.SQLTypeName = SQLTypeBigint & "(0)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = False
                Schema.IsIdentity = True
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '1
                Schema.FieldName = "IMAGENPORTADA"
                ' IMAGENPORTADA is a nullable varchar of length 50.
                Schema.SQLTypeName = SQLTypeVarchar & "(50)"
                ' The "" written here means no default, exactly as String.Empty does in the
                ' neighbouring rows.
                Schema.DefaultValue = ""
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '2
                Schema.FieldName = "DIRECTORIO"
                ' DIRECTORIO shares the SQLTypeFKImage type and "(0)" size with the image-named
                ' columns of TABLEEBADMINI.
                Schema.SQLTypeName = SQLTypeFKImage & "(0)"
                Schema.DefaultValue = String.Empty
                ' DIRECTORIO is required, unlike the same-typed columns in the other tables.
                Schema.AllowNull = False
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '3
                Schema.FieldName = "PRECIO"
                ' PRECIO uses the money type here and is required.
                Schema.SQLTypeName = SQLTypeMoney & "(0)"
                Schema.DefaultValue = String.Empty
                ' This row gives PRECIO neither a default value nor permission to be null.
                Schema.AllowNull = False
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '4
                Schema.FieldName = "FECHACREACION"
                ' FECHACREACION's type string is varchar of length 50, while its default is a
                ' datetime expression. The two properties are set independently of each other.
                Schema.SQLTypeName = SQLTypeVarchar & "(50)"
                ' FECHACREACION and FECHAMODIFICACION carry the same getdate() expression as their
                ' default.
                Schema.DefaultValue = "CONVERT ( datetime, getdate())"
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '5
                Schema.FieldName = "FECHAMODIFICACION"
                Schema.SQLTypeName = SQLTypeVarchar & "(50)"
                Schema.DefaultValue = "CONVERT ( datetime, getdate())"
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '6
                ' Row 6 is the first of several rows in this table with an empty FieldName. As in
                ' the other lists, each one is still added and counted in Rows.
                Schema.FieldName = ""
                Schema.SQLTypeName = SQLTypeVarchar & "(50)"
                Schema.DefaultValue = ""
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '7
                Schema.FieldName = "URLDESCARGA"
                ' Keep this length in step with URLDESCARGA in TABLEEBADQUIRIDO, which is declared
                ' identically.
                Schema.SQLTypeName = SQLTypeVarchar & "(150)"
                Schema.DefaultValue = ""
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = ""
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '8
                Schema.FieldName = ""
                ' Row 8 leaves both FieldName and SQLTypeName empty. Rows 10, 11, 13, 18 and 19
                ' have the same shape.
                Schema.SQLTypeName = ""
                Schema.DefaultValue = ""
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '9
                Schema.FieldName = ""
                Schema.SQLTypeName = SQLTypeVarchar & "(50)"
                Schema.DefaultValue = String.Empty
                ' Row 9 is the only unnamed row in any of the three lists with AllowNull False.
                ' That gives this table four non-null rows, at indexes 0, 2, 3 and 9.
                Schema.AllowNull = False
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '10
                Schema.FieldName = ""
                Schema.SQLTypeName = ""
                Schema.DefaultValue = ""
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '11
                Schema.FieldName = ""
                Schema.SQLTypeName = ""
                Schema.DefaultValue = ""
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '12
                Schema.FieldName = ""
                ' Row 12 is a datetime row with an empty default, unlike row 17, which uses the
                ' getdate() expression.
                Schema.SQLTypeName = SQLTypeDateTime & "(0)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = ""
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '13
                Schema.FieldName = ""
                Schema.SQLTypeName = ""
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '14
                Schema.FieldName = ""
                ' Rows 14 and 15 are both nullable varchar rows of length 50 with no default.
                Schema.SQLTypeName = SQLTypeVarchar & "(50)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '15
                Schema.FieldName = ""
                Schema.SQLTypeName = SQLTypeVarchar & "(50)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '16
                Schema.FieldName = ""
                ' Row 16 uses SQLTypeFKImage like DIRECTORIO, but it accepts nulls where
                ' DIRECTORIO does not.
                Schema.SQLTypeName = SQLTypeFKImage & "(0)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '17
                Schema.FieldName = ""
                Schema.SQLTypeName = SQLTypeDateTime & "(0)"
                ' Row 17 is the third row in this table with the getdate() default, after
                ' FECHACREACION and FECHAMODIFICACION. Here the declared type is datetime.
                Schema.DefaultValue = "CONVERT ( datetime, getdate())"
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = ""
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '18
                Schema.FieldName = ""
                Schema.SQLTypeName = ""
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '19
                Schema.FieldName = ""
                Schema.SQLTypeName = ""
                Schema.DefaultValue = ""
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '20
                Schema.FieldName = ""
                ' Row 20 is another datetime row, with an empty default and AllowNull True.
                Schema.SQLTypeName = SQLTypeDateTime & "(0)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                dbtResult.Rows.Add(Schema)
                Schema = CType(dbtResult.NewRow, DatabaseSchemaRow) '21
                Schema.FieldName = ""
                Schema.SQLTypeName = SQLTypeVarchar & "(50)"
                Schema.DefaultValue = String.Empty
                Schema.AllowNull = True
                Schema.IsIdentity = False
                Schema.InitializeQuery = String.Empty
                ' After this final Add, Rows.Count is 22, with indexes 0 through 21.
                dbtResult.Rows.Add(Schema)
                ' Reached only when every row above was added without an exception.
                Return dbtResult
            Catch ex As Exception
                ' The error is shown and then dropped, so callers get Nothing and never a partial
                ' column list.
                MessageBox.Show("Problemas carga esquema de la base de datos: " & ex.Message)
            End Try
        End Function
    End Class
End Namespace
