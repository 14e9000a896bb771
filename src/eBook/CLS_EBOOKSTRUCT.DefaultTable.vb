Imports LORVAVEX.PROCNASA.Data.GeneralTables

Namespace eBook
Partial Public Class CLS_EBOOKSTRUCT

#Region "Schema"

    ''' <summary>
    ''' Builds the column list for the table named ksTBL_DEFAULT_TABLE_NAME as 37 DatabaseSchemaRow
    ''' entries, one per column, added in the order written here. If any step throws, the Catch
    ''' shows the error in a message box and the method returns Nothing rather than a partly filled
    ''' table, so callers must check the result for Nothing before using it.
    ''' </summary>
    Private Function GetDatabaseSchema() As DatabaseSchemaDataTable
        Dim aRow As DatabaseSchemaRow
        ' Stays Nothing until the assignment after End With. That assignment is reached only when
        ' every Rows.Add has succeeded, so the failure path returns Nothing.
        Dim aTable As DatabaseSchemaDataTable = Nothing
        Try
            ' The table is built in its own local and handed to aTable only at the end, so a throw
            ' partway through never exposes a half-built schema.
            Dim aNewTable As New DatabaseSchemaDataTable With {.TableName = ksTBL_DEFAULT_TABLE_NAME}
            With aNewTable
                'PRIMARY KEY SECTION HERE
                aRow = .NewRow
                ' The key is the only column with IsIdentity True. It and ksFLD_NAME are the only
                ' two columns with AllowNull False; every other column accepts null.
                aRow.FieldName = ksSTRUCTKEY
                aRow.SQLTypeName = ksTYPE_LINK
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = False
                aRow.IsIdentity = True
                aRow.InitializeQuery = String.Empty
                ' Each block takes a fresh row from NewRow before adding it. Adding a row that
                ' already belongs to the table makes Rows.Add throw ArgumentException, which lands
                ' in the Catch and loses the whole schema.
                .Rows.Add(aRow)

                'NAME SECTION HERE
                aRow = .NewRow
                ' Second non-nullable column, so every stored record must carry a value here.
                aRow.FieldName = ksFLD_NAME
                aRow.SQLTypeName = ksTYPE_SMALL_TEXT
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = False
                aRow.IsIdentity = False
                aRow.InitializeQuery = String.Empty
                .Rows.Add(aRow)

                aRow = .NewRow
                ' Uses ksTYPE_TEXT, while the name column above uses ksTYPE_SMALL_TEXT.
                aRow.FieldName = ksFLD_DESCR
                aRow.SQLTypeName = ksTYPE_TEXT
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = String.Empty
                .Rows.Add(aRow)

                aRow = .NewRow
                ' The next three primary-module columns share the same shape: small text,
                ' nullable, no default and no initialization query.
                aRow.FieldName = ksFLD_PRIMARY_MODULE_CODE
                aRow.SQLTypeName = ksTYPE_SMALL_TEXT
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = String.Empty
                .Rows.Add(aRow)

                aRow = .NewRow
                aRow.FieldName = ksFLD_PRIMARY_MODULENAME
                aRow.SQLTypeName = ksTYPE_SMALL_TEXT
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = String.Empty
                .Rows.Add(aRow)

                aRow = .NewRow
                aRow.FieldName = ksFLD_PRIMARY_MODULENUMBER
                aRow.SQLTypeName = ksTYPE_SMALL_TEXT
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = String.Empty
                .Rows.Add(aRow)

                aRow = .NewRow
                aRow.FieldName = ksFLD_SERIAL
                aRow.SQLTypeName = ksTYPE_SMALL_TEXT
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = String.Empty
                .Rows.Add(aRow)

                aRow = .NewRow
                aRow.FieldName = ksFLD_DOCLABEL
                aRow.SQLTypeName = ksTYPE_SMALL_TEXT
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = String.Empty
                .Rows.Add(aRow)

                aRow = .NewRow
                ' First of the memo-typed columns. ksFLD_CUSTOMDATA, the three ksFLD_EBOOK
                ' columns, ksFLD_TRANSLATIONCHARACTERSET, ksFLD_TRANSLATIONINP and
                ' ksFLD_PRINTLOGIC use the same type.
                aRow.FieldName = ksFLD_RELATIVEPATH
                aRow.SQLTypeName = ksTYPE_MEMO
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = String.Empty
                .Rows.Add(aRow)

                aRow = .NewRow
                ' First column whose InitializeQuery is set from a constant instead of
                ' String.Empty. Every column above it keeps an empty query.
                aRow.FieldName = ksFLD_CHANGED
                aRow.SQLTypeName = ksTYPE_DATETIME
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = KqFieldInitialization
                .Rows.Add(aRow)

                aRow = .NewRow
                aRow.FieldName = ksFLD_USERNAME
                ' The only column typed ksTYPE_UNICODE_SMALL_TEXT; every other text column uses
                ' the non-unicode text types.
                aRow.SQLTypeName = ksTYPE_UNICODE_SMALL_TEXT
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = String.Empty
                .Rows.Add(aRow)

                aRow = .NewRow
                ' The seven columns from here through ksFLD_VALIDATED are all ksTYPE_NUMBER,
                ' nullable, with an empty default and no initialization query.
                aRow.FieldName = ksFLD_PRIVATE
                aRow.SQLTypeName = ksTYPE_NUMBER
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = String.Empty
                .Rows.Add(aRow)

                aRow = .NewRow
                aRow.FieldName = ksFLD_READED
                aRow.SQLTypeName = ksTYPE_NUMBER
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = String.Empty
                .Rows.Add(aRow)

                aRow = .NewRow
                aRow.FieldName = ksFLD_MODIFIABLE
                aRow.SQLTypeName = ksTYPE_NUMBER
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = String.Empty
                .Rows.Add(aRow)

                aRow = .NewRow
                aRow.FieldName = ksFLD_DELETABLE
                aRow.SQLTypeName = ksTYPE_NUMBER
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = String.Empty
                .Rows.Add(aRow)

                aRow = .NewRow
                aRow.FieldName = ksFLD_NUMPAGES
                aRow.SQLTypeName = ksTYPE_NUMBER
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = String.Empty
                .Rows.Add(aRow)

                aRow = .NewRow
                aRow.FieldName = ksFLD_PAGECOUNTER
                aRow.SQLTypeName = ksTYPE_NUMBER
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = String.Empty
                .Rows.Add(aRow)

                aRow = .NewRow
                aRow.FieldName = ksFLD_VALIDATED
                aRow.SQLTypeName = ksTYPE_NUMBER
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = String.Empty
                .Rows.Add(aRow)

                aRow = .NewRow
                aRow.FieldName = ksFLD_CUSTOMDATA
                aRow.SQLTypeName = ksTYPE_MEMO
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = String.Empty
                .Rows.Add(aRow)


                ' The three ksFLD_EBOOK columns are consecutive memo columns with identical
                ' settings apart from their names.
                aRow = .NewRow
                aRow.FieldName = ksFLD_EBOOK
                aRow.SQLTypeName = ksTYPE_MEMO
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = String.Empty
                .Rows.Add(aRow)

                aRow = .NewRow
                aRow.FieldName = ksFLD_EBOOKSTYLE
                aRow.SQLTypeName = ksTYPE_MEMO
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = String.Empty
                .Rows.Add(aRow)

                aRow = .NewRow
                aRow.FieldName = ksFLD_EBOOKLOGIC
                aRow.SQLTypeName = ksTYPE_MEMO
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = String.Empty
                .Rows.Add(aRow)

                aRow = .NewRow
                ' Last column before the block where initialization queries are common. It still
                ' uses an empty query.
                aRow.FieldName = ksFLD_SERIALIZER
                aRow.SQLTypeName = ksTYPE_SMALL_TEXT
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = String.Empty
                .Rows.Add(aRow)

                aRow = .NewRow
                ' Shares ksTYPE_LINK with the key column but is nullable and not an identity. From
                ' here to the end, every column except ksFLD_VALUEDATE is given a kq_
                ' initialization query.
                aRow.FieldName = ksFLD_SIGNASERVICEKEY
                aRow.SQLTypeName = ksTYPE_LINK
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = kq_FLD_SIGNASERVICEKEY
                .Rows.Add(aRow)

                aRow = .NewRow
                aRow.FieldName = ksFLD_SIGNATUREVALUE
                aRow.SQLTypeName = ksTYPE_SMALL_TEXT
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = kq_FLD_SIGNATUREVALUE
                .Rows.Add(aRow)

                aRow = .NewRow
                aRow.FieldName = ksFLD_ACCOUNTINGPOSTULATIONSTATUS
                aRow.SQLTypeName = ksTYPE_NUMBER
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = kq_FLD_ACCOUNTINGPOSTULATIONSTATUS
                .Rows.Add(aRow)

                aRow = .NewRow
                ' Uses ksTYPE_DATE with no initialization query. ksFLD_CHANGE below has the same
                ' type but carries kq_FLD_CHANGE, so only the latter is populated by a query.
                aRow.FieldName = ksFLD_VALUEDATE
                aRow.SQLTypeName = ksTYPE_DATE
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = String.Empty
                .Rows.Add(aRow)

                aRow = .NewRow
                ' Date column populated through kq_FLD_CHANGE. Compare ksFLD_CHANGED above, which
                ' is ksTYPE_DATETIME and uses KqFieldInitialization.
                aRow.FieldName = ksFLD_CHANGE
                aRow.SQLTypeName = ksTYPE_DATE
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = kq_FLD_CHANGE
                .Rows.Add(aRow)

                aRow = .NewRow
                aRow.FieldName = ksFLD_TRANSLATION
                aRow.SQLTypeName = ksTYPE_NUMBER
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = kq_FLD_TRANSLATION
                .Rows.Add(aRow)

                aRow = .NewRow
                aRow.FieldName = ksFLD_TRANSLATIONCHARACTERSET
                aRow.SQLTypeName = ksTYPE_MEMO
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = kq_TRANSLATIONCHARACTERSET
                .Rows.Add(aRow)

                aRow = .NewRow
                ' First column with a DefaultValue other than String.Empty. ksFLD_VERSION,
                ' ksFLD_LANGUAGECODE and ksFLD_LANGUAGENAME are the only three columns with a kv_
                ' default, and each of them also has a kq_ initialization query.
                aRow.FieldName = ksFLD_VERSION
                aRow.SQLTypeName = ksTYPE_NUMBER
                aRow.DefaultValue = kvFLD_VERSION
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = kq_FLD_VERSION
                .Rows.Add(aRow)

                aRow = .NewRow
                ' Language code and language name take their defaults and queries from matching
                ' kvFLD_ and kq_FLD_ constants. Changing one constant leaves the paired one as it
                ' is.
                aRow.FieldName = ksFLD_LANGUAGECODE
                aRow.SQLTypeName = ksTYPE_SMALL_TEXT
                aRow.DefaultValue = kvFLD_LANGUAGECODE
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = kq_FLD_LANGUAGECODE
                .Rows.Add(aRow)

                aRow = .NewRow
                ' Typed ksTYPE_TEXT, unlike the small-text language code before it.
                aRow.FieldName = ksFLD_LANGUAGENAME
                aRow.SQLTypeName = ksTYPE_TEXT
                aRow.DefaultValue = kvFLD_LANGUAGENAME
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = kq_FLD_LANGUAGENAME
                .Rows.Add(aRow)

                aRow = .NewRow
                aRow.FieldName = ksFLD_TRANSLATIONINP
                aRow.SQLTypeName = ksTYPE_MEMO
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = kq_FLD_TRANSLATIONINP
                .Rows.Add(aRow)

                aRow = .NewRow
                aRow.FieldName = ksFLD_PRINTLOGIC
                aRow.SQLTypeName = ksTYPE_MEMO
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = kq_FLD_PRINTLOGIC
                .Rows.Add(aRow)

                aRow = .NewRow
                ' ksFLD_IDENTIFICATIONCODE and ksFLD_HASHSTRING are the last two columns. Each is
                ' nullable and given its own kq_ initialization query.
                aRow.FieldName = ksFLD_IDENTIFICATIONCODE
                aRow.SQLTypeName = ksTYPE_SMALL_TEXT
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = kq_FLD_IDENTIFICATIONCODE
                .Rows.Add(aRow)

                aRow = .NewRow
                ' Final row. Because rows are appended in code order, a new column placed after
                ' this block becomes the last entry in the returned schema.
                aRow.FieldName = ksFLD_HASHSTRING
                aRow.SQLTypeName = ksTYPE_TEXT
                aRow.DefaultValue = String.Empty
                aRow.AllowNull = True
                aRow.IsIdentity = False
                aRow.InitializeQuery = kq_FLD_HASHSTRING
                .Rows.Add(aRow)
            End With
            ' Publishes the finished table only after all 37 rows were added without an exception.
            aTable = aNewTable
        Catch ex As Exception
            ' Shows ksERR_SCHEMA_ERROR followed by the exception text and does not rethrow. The
            ' only signal a caller receives is the Nothing returned below.
            MessageBox.Show(ksERR_SCHEMA_ERROR & ex.Message)
        End Try
        ' Returns either the complete table or Nothing. No partial result is possible because
        ' aTable is assigned only after the last row is added.
        Return aTable
    End Function

#End Region

End Class
End Namespace
