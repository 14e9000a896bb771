' The names the CLS_EBOOKSTRUCT layouts read: column names, SQL type texts, defaults and
' initialize expressions. An initialize expression fills a column's NULLs with its default.
Namespace eBook
    ''' <summary>
    ''' Holds only constants, so every value is fixed at compile time. The kq_ expressions are built
    ''' by joining the ksFLD_ names and kv defaults, so renaming a column constant or changing a
    ''' default also changes the matching initialize expression.
    ''' </summary>
    Friend Module ModEBOOKSTRUCT
        ''' <summary>Name of the DataSet getTableStruct returns, and the caption of its error message.</summary>
        Public Const cstEBOOK As String = "EBOOK"
        Public Const cnWildcard As String = "*"
        ''' <summary>A datetime that stands for "no date", as CONVERT(varchar, d, 112) renders it.</summary>
        Public Const cnNullString As String = "19000101"

        ' GetDatabaseSchema: table, key and message
        Public Const ksTBL_DEFAULT_TABLE_NAME As String = "DEFAULT_TABLE"
        ''' <summary>
        ''' Key under which the structure is stored; it is a plain name, not a SQL type or
        ''' expression like the constants around it.
        ''' </summary>
        Public Const ksSTRUCTKEY As String = "STRUCTKEY"
        ''' <summary>
        ''' Ends in a colon and a space so the error's own text can be appended directly, e.g.
        ''' "Schema error: " &amp; message.
        ''' </summary>
        Public Const ksERR_SCHEMA_ERROR As String = "Schema error: "

        ' column types
        Public Const ksTYPE_LINK As String = "int"
        ''' <summary>
        ''' Same text as ksTYPE_LINK, so a link column and a number column get the same SQL type and
        ''' can't be told apart by their type text.
        ''' </summary>
        Public Const ksTYPE_NUMBER As String = "int"
        ''' <summary>
        ''' Unlike the SQLType* names below, these texts already carry their length. The n in
        ''' nvarchar stores Unicode, while varchar stores text in the column's code page; both hold
        ''' at most 50 characters here.
        ''' </summary>
        Public Const ksTYPE_SMALL_TEXT As String = "varchar(50)"
        Public Const ksTYPE_UNICODE_SMALL_TEXT As String = "nvarchar(50)"
        Public Const ksTYPE_TEXT As String = "varchar(255)"
        ''' <summary>
        ''' SQL Server's large-text type, which takes no length.
        ''' </summary>
        Public Const ksTYPE_MEMO As String = "text"
        ''' <summary>
        ''' datetime keeps the time of day as well, while date keeps only the calendar day. The
        ''' cnNullString value covers only the day part, since style 112 prints yyyymmdd.
        ''' </summary>
        Public Const ksTYPE_DATETIME As String = "datetime"
        Public Const ksTYPE_DATE As String = "date"

        ' column names
        Public Const ksFLD_NAME As String = "NAME"
        Public Const ksFLD_DESCR As String = "DESCR"
        Public Const ksFLD_PRIMARY_MODULE_CODE As String = "PRIMARY_MODULE_CODE"
        Public Const ksFLD_PRIMARY_MODULENAME As String = "PRIMARY_MODULENAME"
        Public Const ksFLD_PRIMARY_MODULENUMBER As String = "PRIMARY_MODULENUMBER"
        Public Const ksFLD_SERIAL As String = "SERIAL"
        Public Const ksFLD_DOCLABEL As String = "DOCLABEL"
        Public Const ksFLD_RELATIVEPATH As String = "RELATIVEPATH"
        Public Const ksFLD_CHANGED As String = "CHANGED"
        Public Const ksFLD_USERNAME As String = "USERNAME"
        Public Const ksFLD_PRIVATE As String = "PRIVATE"
        Public Const ksFLD_READED As String = "READED"
        Public Const ksFLD_MODIFIABLE As String = "MODIFIABLE"
        Public Const ksFLD_DELETABLE As String = "DELETABLE"
        Public Const ksFLD_NUMPAGES As String = "NUMPAGES"
        Public Const ksFLD_PAGECOUNTER As String = "PAGECOUNTER"
        Public Const ksFLD_VALIDATED As String = "VALIDATED"
        Public Const ksFLD_CUSTOMDATA As String = "CUSTOMDATA"
        Public Const ksFLD_EBOOK As String = "EBOOK"
        Public Const ksFLD_EBOOKSTYLE As String = "EBOOKSTYLE"
        Public Const ksFLD_EBOOKLOGIC As String = "EBOOKLOGIC"
        Public Const ksFLD_SERIALIZER As String = "SERIALIZER"
        Public Const ksFLD_SIGNASERVICEKEY As String = "SIGNASERVICEKEY"
        Public Const ksFLD_SIGNATUREVALUE As String = "SIGNATUREVALUE"
        Public Const ksFLD_ACCOUNTINGPOSTULATIONSTATUS As String = "ACCOUNTINGPOSTULATIONSTATUS"
        Public Const ksFLD_VALUEDATE As String = "VALUEDATE"
        Public Const ksFLD_CHANGE As String = "CHANGE"
        Public Const ksFLD_TRANSLATION As String = "TRANSLATION"
        Public Const ksFLD_TRANSLATIONCHARACTERSET As String = "TRANSLATIONCHARACTERSET"
        Public Const ksFLD_VERSION As String = "VERSION"
        Public Const ksFLD_LANGUAGECODE As String = "LANGUAGECODE"
        Public Const ksFLD_LANGUAGENAME As String = "LANGUAGENAME"
        Public Const ksFLD_TRANSLATIONINP As String = "TRANSLATIONINP"
        Public Const ksFLD_PRINTLOGIC As String = "PRINTLOGIC"
        Public Const ksFLD_IDENTIFICATIONCODE As String = "IDENTIFICATIONCODE"
        Public Const ksFLD_HASHSTRING As String = "HASHSTRING"

        ' default values
        Public Const kvFLD_VERSION As String = "1"
        ''' <summary>
        ''' These defaults are spliced into the initialize expressions: code and name inside quotes,
        ''' because they are text, and the version without quotes, because it is a number.
        ''' </summary>
        Public Const kvFLD_LANGUAGECODE As String = "es"
        Public Const kvFLD_LANGUAGENAME As String = "Español"

        ' initialize expressions
        Public Const KqFieldInitialization As String = "getdate()"
        ''' <summary>
        ''' Same text as KqFieldInitialization: the server's current date and time, taken when the
        ''' statement runs.
        ''' </summary>
        Public Const kq_FLD_CHANGE As String = "getdate()"
        ''' <summary>
        ''' isnull returns the column's value, or the second argument when the value is NULL.
        ''' Number-like columns here fall back to 0 and text columns to an empty string.
        ''' </summary>
        Public Const kq_FLD_SIGNASERVICEKEY As String = "isnull(" & ksFLD_SIGNASERVICEKEY & ", 0)"
        Public Const kq_FLD_SIGNATUREVALUE As String = "isnull(" & ksFLD_SIGNATUREVALUE & ", '')"
        Public Const kq_FLD_ACCOUNTINGPOSTULATIONSTATUS As String = "isnull(" & ksFLD_ACCOUNTINGPOSTULATIONSTATUS & ", 0)"
        Public Const kq_FLD_TRANSLATION As String = "isnull(" & ksFLD_TRANSLATION & ", 0)"
        Public Const kq_TRANSLATIONCHARACTERSET As String = "isnull(" & ksFLD_TRANSLATIONCHARACTERSET & ", '')"
        Public Const kq_FLD_VERSION As String = "isnull(" & ksFLD_VERSION & ", " & kvFLD_VERSION & ")"
        Public Const kq_FLD_LANGUAGECODE As String = "isnull(" & ksFLD_LANGUAGECODE & ", '" & kvFLD_LANGUAGECODE & "')"
        Public Const kq_FLD_LANGUAGENAME As String = "isnull(" & ksFLD_LANGUAGENAME & ", '" & kvFLD_LANGUAGENAME & "')"
        Public Const kq_FLD_TRANSLATIONINP As String = "isnull(" & ksFLD_TRANSLATIONINP & ", '')"
        Public Const kq_FLD_PRINTLOGIC As String = "isnull(" & ksFLD_PRINTLOGIC & ", '')"
        Public Const kq_FLD_IDENTIFICATIONCODE As String = "isnull(" & ksFLD_IDENTIFICATIONCODE & ", '')"
        Public Const kq_FLD_HASHSTRING As String = "isnull(" & ksFLD_HASHSTRING & ", '')"

        ' PHSCHEMA_* type names; the callers append the length, e.g. "(50)"
        Public Const SQLTypeBigint As String = "bigint"
        ''' <summary>A key into the image table, whose keys are bigint.</summary>
        Public Const SQLTypeFKImage As String = SQLTypeBigint
        ''' <summary>
        ''' Bare type names. Only varchar needs the length that callers append; int, bigint,
        ''' datetime and money take none.
        ''' </summary>
        Public Const SQLTypeInt As String = "int"
        ''' <summary>
        ''' For example, SQLTypeVarchar &amp; "(50)" gives varchar(50).
        ''' </summary>
        Public Const SQLTypeVarchar As String = "varchar"
        Public Const SQLTypeDateTime As String = "datetime"
        Public Const SQLTypeMoney As String = "money"
    End Module
End Namespace

Namespace SystemData
    ''' <summary>SQL Server type names for layout columns.</summary>
    Friend NotInheritable Class SQLFields
        ''' <summary>
        ''' Complete SQL Server type names that need no length.
        ''' </summary>
        Public Const Int As String = "int"
        Public Const Bit As String = "bit"
        Public Const Smallint As String = "smallint"

        ''' <summary>
        ''' Builds the type text from the length: VarChar(100) gives "varchar(100)". The value is
        ''' not range-checked, so VarChar(0) returns "varchar(0)", which SQL Server does not accept
        ''' as a column type.
        ''' </summary>
        Public Shared Function VarChar(ByVal length As Integer) As String
            Return "varchar(" & length & ")"
        End Function
    End Class
End Namespace

Namespace Global
    ''' <summary>The numbered strings the gen_docs, t_publication and gen_docs_tables layouts read as Global.St*: each is the token of its own name, as n.a gives its id as text; the plain texts are not part of this library.</summary>
    Friend Module StStrings
        ''' <summary>
        ''' Each value repeats its own name, so no two tokens are equal. Only the ids declared here
        ''' exist as names, and they are not consecutive (23, 50 to 67, 97, 98, 104 to 106).
        ''' </summary>
        Public Const St23 As String = "St23"
        Public Const St50 As String = "St50"
        Public Const St51 As String = "St51"
        Public Const St52 As String = "St52"
        Public Const St53 As String = "St53"
        Public Const St54 As String = "St54"
        Public Const St55 As String = "St55"
        Public Const St56 As String = "St56"
        Public Const St57 As String = "St57"
        Public Const St58 As String = "St58"
        Public Const St59 As String = "St59"
        Public Const St60 As String = "St60"
        Public Const St61 As String = "St61"
        Public Const St62 As String = "St62"
        Public Const St63 As String = "St63"
        Public Const St64 As String = "St64"
        Public Const St65 As String = "St65"
        Public Const St66 As String = "St66"
        Public Const St67 As String = "St67"
        Public Const St97 As String = "St97"
        Public Const St98 As String = "St98"
        Public Const St104 As String = "St104"
        Public Const St105 As String = "St105"
        Public Const St106 As String = "St106"
    End Module
End Namespace
