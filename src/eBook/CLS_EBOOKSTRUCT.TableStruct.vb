' Assembles the in-memory schema for the e-book data. getTableStruct creates one CLS_EBOOKSTRUCT
' instance, asks it for a series of schema DataTables, and collects them in call order into a
' DataSet named by cstEBOOK. tableEBOOKComplemento is one of those sources. It describes the
' EBOOK_COMPLEMENTO table as rows of a DatabaseSchemaDataTable, one row per column, each holding
' the column's name, SQL type name, default, nullability, identity flag and initialization query.
' Both methods report failures through a MessageBox instead of throwing, so callers receive
' Nothing rather than an exception and must test for it.
Namespace eBook
Partial Public Class CLS_EBOOKSTRUCT
    ''' <summary>
    ''' Returns a new schema table whose rows describe the EBOOK_COMPLEMENTO columns in the order
    ''' they are added. CAMPO_01 to CAMPO_05 and CAMPO_24 to CAMPO_28 are Int, CAMPO_06 to CAMPO_20
    ''' are NVarChar, CAMPO_21 to CAMPO_23 are TIPO_DATO_1 and CAMPO_29 is TIPO_DATO_2. Every column
    ''' is nullable, is not an identity, and has an empty default and initialization query. A fresh
    ''' table is built on each call, so getTableStruct can add it to its DataSet without a
    ''' table-ownership conflict.
    ''' </summary>
    Private Function tableEBOOKComplemento() As LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable
        Dim rowDbSchema As LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow
        Dim tbEBOOK As LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable = Nothing

        Try
            ' A DataSet identifies its tables by TableName and rejects a second table with the
            ' same name. This name must therefore stay distinct from the names of every other
            ' schema table that getTableStruct collects.
            tbEBOOK = New LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable : tbEBOOK.TableName = "EBOOK_COMPLEMENTO"
            With tbEBOOK
                ' NewRow gives a detached row that carries this table's columns, and it only
                ' becomes part of the schema at Rows.Add. Reassigning rowDbSchema for the next
                ' field leaves the row already added in place. Each block sets all six properties
                ' shown, so no field depends on whatever the schema table's own column defaults
                ' are.
                rowDbSchema = .NewRow
                ' SqlDbType.Int.ToString stores the enum member's name, so SQLTypeName holds the
                ' text "Int" rather than a numeric code.
                rowDbSchema.FieldName = "CAMPO_01" : rowDbSchema.SQLTypeName = SqlDbType.Int.ToString : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                rowDbSchema.FieldName = "CAMPO_02" : rowDbSchema.SQLTypeName = SqlDbType.Int.ToString : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                rowDbSchema.FieldName = "CAMPO_03" : rowDbSchema.SQLTypeName = SqlDbType.Int.ToString : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                rowDbSchema.FieldName = "CAMPO_04" : rowDbSchema.SQLTypeName = SqlDbType.Int.ToString : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                rowDbSchema.FieldName = "CAMPO_05" : rowDbSchema.SQLTypeName = SqlDbType.Int.ToString : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                ' From CAMPO_06 to CAMPO_20 the type is SqlDbType.NVarChar, stored as the text
                ' "NVarChar". No length is set in these rows, so any size has to come from
                ' whatever reads SQLTypeName.
                rowDbSchema.FieldName = "CAMPO_06" : rowDbSchema.SQLTypeName = SqlDbType.NVarChar.ToString : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                rowDbSchema.FieldName = "CAMPO_07" : rowDbSchema.SQLTypeName = SqlDbType.NVarChar.ToString : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                rowDbSchema.FieldName = "CAMPO_08" : rowDbSchema.SQLTypeName = SqlDbType.NVarChar.ToString : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                rowDbSchema.FieldName = "CAMPO_09" : rowDbSchema.SQLTypeName = SqlDbType.NVarChar.ToString : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                rowDbSchema.FieldName = "CAMPO_10" : rowDbSchema.SQLTypeName = SqlDbType.NVarChar.ToString : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                rowDbSchema.FieldName = "CAMPO_11" : rowDbSchema.SQLTypeName = SqlDbType.NVarChar.ToString : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                rowDbSchema.FieldName = "CAMPO_12" : rowDbSchema.SQLTypeName = SqlDbType.NVarChar.ToString : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                rowDbSchema.FieldName = "CAMPO_13" : rowDbSchema.SQLTypeName = SqlDbType.NVarChar.ToString : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                rowDbSchema.FieldName = "CAMPO_14" : rowDbSchema.SQLTypeName = SqlDbType.NVarChar.ToString : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                rowDbSchema.FieldName = "CAMPO_15" : rowDbSchema.SQLTypeName = SqlDbType.NVarChar.ToString : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                rowDbSchema.FieldName = "CAMPO_16" : rowDbSchema.SQLTypeName = SqlDbType.NVarChar.ToString : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                rowDbSchema.FieldName = "CAMPO_17" : rowDbSchema.SQLTypeName = SqlDbType.NVarChar.ToString : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                rowDbSchema.FieldName = "CAMPO_18" : rowDbSchema.SQLTypeName = SqlDbType.NVarChar.ToString : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                rowDbSchema.FieldName = "CAMPO_19" : rowDbSchema.SQLTypeName = SqlDbType.NVarChar.ToString : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                rowDbSchema.FieldName = "CAMPO_20" : rowDbSchema.SQLTypeName = SqlDbType.NVarChar.ToString : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                ' CAMPO_21 to CAMPO_23 carry the literal type name TIPO_DATO_1 instead of a
                ' SqlDbType member name. Whatever turns SQLTypeName into a column type must accept
                ' this text as well as enum names.
                rowDbSchema.FieldName = "CAMPO_21" : rowDbSchema.SQLTypeName = "TIPO_DATO_1" : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                rowDbSchema.FieldName = "CAMPO_22" : rowDbSchema.SQLTypeName = "TIPO_DATO_1" : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                rowDbSchema.FieldName = "CAMPO_23" : rowDbSchema.SQLTypeName = "TIPO_DATO_1" : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                ' CAMPO_24 to CAMPO_28 return to Int, so the Int columns are not contiguous. A
                ' consumer reading by position finds them as the 1st to 5th and the 24th to 28th
                ' rows.
                rowDbSchema.FieldName = "CAMPO_24" : rowDbSchema.SQLTypeName = SqlDbType.Int.ToString : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                rowDbSchema.FieldName = "CAMPO_25" : rowDbSchema.SQLTypeName = SqlDbType.Int.ToString : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                rowDbSchema.FieldName = "CAMPO_26" : rowDbSchema.SQLTypeName = SqlDbType.Int.ToString : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                rowDbSchema.FieldName = "CAMPO_27" : rowDbSchema.SQLTypeName = SqlDbType.Int.ToString : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                rowDbSchema.FieldName = "CAMPO_28" : rowDbSchema.SQLTypeName = SqlDbType.Int.ToString : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)

                rowDbSchema = .NewRow
                ' CAMPO_29 is the last row and the only one typed TIPO_DATO_2.
                rowDbSchema.FieldName = "CAMPO_29" : rowDbSchema.SQLTypeName = "TIPO_DATO_2" : rowDbSchema.DefaultValue = String.Empty : rowDbSchema.AllowNull = True : rowDbSchema.IsIdentity = False : rowDbSchema.InitializeQuery = String.Empty
                .Rows.Add(rowDbSchema)
            End With
            ' Reached only once all 29 rows have been added; the Return Nothing below runs only
            ' after the Catch has handled an exception.
            Return tbEBOOK
        Catch ex As Exception
            ' Any exception while building the rows is shown to the user and swallowed, and the
            ' method then returns Nothing. getTableStruct passes this result straight to
            ' Tables.Add, so a Nothing here makes that Add throw. The user then also sees
            ' getTableStruct's own error message, and its DataSet is discarded.
            MessageBox.Show("No se pudo obtener estructura de tabla bases de  EBOOK " & ex.Message)
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Builds and returns the complete schema DataSet, or Nothing if any table source or any Add
    ''' throws. The method is Shared but the table sources are instance members, so it creates its
    ''' own CLS_EBOOKSTRUCT and takes every table from that one instance.
    ''' </summary>
    Public Shared Function getTableStruct() As DataSet
        Dim obj As New CLS_EBOOKSTRUCT

        ' Assigning to the function name sets the value returned at End Function. It stays Nothing
        ' unless the final assignment after the last Add is reached.
        getTableStruct = Nothing
        Try
            ' The DataSet is named with cstEBOOK, the same constant used as the caption of the
            ' error dialog below.
            Dim dsEBOOK As New DataSet(cstEBOOK)
            ' Tables are added in this order, which becomes their index order in dsEBOOK.Tables.
            ' DataTableCollection.Add throws if a source returns Nothing, returns a table already
            ' owned by another DataSet, or uses a name already present. Each source must therefore
            ' hand back a new, uniquely named table.
            Dim tbEBOOK As DataTable = obj.PHSCHEMA_TABLEEBOOK
            dsEBOOK.Tables.Add(tbEBOOK)
            Dim tbEBOOKTAUTH As DataTable = obj.TABLA_TBL_USERS_EBOOKS
            dsEBOOK.Tables.Add(tbEBOOKTAUTH)

            Dim tbLINK As DataTable = obj.m_GetDatabaseSchema_EBOOK_MULTIMEDIAS
            dsEBOOK.Tables.Add(tbLINK)

            Dim tbGROUPS As DataTable = obj.TABLA_TBL_GROUPS_OF_USERS
            dsEBOOK.Tables.Add(tbGROUPS)

            ' From here tbEBOOK is reused for every table. Reassigning the variable does not
            ' remove the previously added table, because the DataSet's collection keeps its own
            ' reference to it.
            tbEBOOK = obj.GetPartsSchemaTable : dsEBOOK.Tables.Add(tbEBOOK)

            tbEBOOK = obj.DefinePDFTableSchema : dsEBOOK.Tables.Add(tbEBOOK)

            tbEBOOK = obj.DefineAudioTableSchema : dsEBOOK.Tables.Add(tbEBOOK)

            tbEBOOK = obj.DefineVideoTableSchema : dsEBOOK.Tables.Add(tbEBOOK)

            tbEBOOK = obj.eBooksSchema : dsEBOOK.Tables.Add(tbEBOOK)
            tbEBOOK = obj.detGenDocStruct : dsEBOOK.Tables.Add(tbEBOOK)

            tbEBOOK = obj.detGenChapterStruct : dsEBOOK.Tables.Add(tbEBOOK)
            tbEBOOK = obj.detGenDocTableStruct : dsEBOOK.Tables.Add(tbEBOOK)

            tbEBOOK = obj.m_GetDatabaseSchema_EBOOK_MODEL : dsEBOOK.Tables.Add(tbEBOOK)
            tbEBOOK = obj.m_GetDatabaseSchema_EBOOK_OBJECTS : dsEBOOK.Tables.Add(tbEBOOK)

            tbEBOOK = obj.PHSCHEMA_TABLEEBADMINI : dsEBOOK.Tables.Add(tbEBOOK)
            tbEBOOK = obj.PHSCHEMA_TABLEEBADQUIRIDO : dsEBOOK.Tables.Add(tbEBOOK)


            tbEBOOK = obj.TABLA_TBL_CHAPTER_REVISIONS : dsEBOOK.Tables.Add(tbEBOOK)
            tbEBOOK = obj.TABLA_TBL_EBOOKS_CHAPTERS : dsEBOOK.Tables.Add(tbEBOOK)

            tbEBOOK = obj.MISC_SCHEMA : dsEBOOK.Tables.Add(tbEBOOK)

            tbEBOOK = obj.SESSION_SCHEMA : dsEBOOK.Tables.Add(tbEBOOK)
            tbEBOOK = obj.ROUTES_SCHEMA : dsEBOOK.Tables.Add(tbEBOOK)
            tbEBOOK = obj.GetEBookSchemaTable : dsEBOOK.Tables.Add(tbEBOOK)
            tbEBOOK = obj.GetDatabaseSchema : dsEBOOK.Tables.Add(tbEBOOK)
            tbEBOOK = obj.USERS_SCHEMA : dsEBOOK.Tables.Add(tbEBOOK)

            tbEBOOK = obj.USERLOG_SCHEMA : dsEBOOK.Tables.Add(tbEBOOK)

            tbEBOOK = obj.GetAttachSchemaTable : dsEBOOK.Tables.Add(tbEBOOK)

            ' The EBOOK_COMPLEMENTO schema from tableEBOOKComplemento is added last. If that
            ' method failed and returned Nothing, this Add throws and the whole DataSet is
            ' discarded.
            tbEBOOK = obj.tableEBOOKComplemento : dsEBOOK.Tables.Add(tbEBOOK)

            ' Reached only if every source and every Add succeeded. Callers therefore get either
            ' the full set of tables or Nothing, never a partial DataSet.
            getTableStruct = dsEBOOK
        Catch ex As Exception
            ' Errors are reported rather than rethrown, leaving the return value as Nothing.
            ' ex.TargetSite.Name gives the method in which the exception arose, which helps tell a
            ' failing schema source apart from a failing Tables.Add.
            MessageBox.Show(String.Format("Se presentó un error estableciendo la estructura electrónica del libro. {0} Detalle: {1}", ex.TargetSite.Name, ex.Message), cstEBOOK, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

End Class
End Namespace
