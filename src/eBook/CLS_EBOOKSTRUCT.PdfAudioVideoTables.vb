' Builds three in-memory descriptions of database tables: one for PDF documents, one for audio and
' one for video. Each function creates a DatabaseSchemaDataTable, names it, and adds one
' DatabaseSchemaRow per column. Each row carries the field name, a SQL type name, a default-value
' string, nullability, an identity flag and an InitializeQuery string. The rows are added in a
' fixed order, so the table's row order is the column order. On success each function returns the
' filled table. If anything throws, the error is shown in a message box and the function ends
' without a Return, so a VB Function of a reference type hands back Nothing; callers have to
' handle that.
Imports LORVAVEX.PROCNASA.Data.GeneralTables

Namespace eBook

    Partial Public Class CLS_EBOOKSTRUCT

        ''' <summary>
        ''' Lists the columns for TBL_PDF. Unlike the audio and video schemas, its InitializeQuery
        ''' values are bare literals or expressions such as "2", "getdate()" or "isnull(Orden_Pdf,
        ''' 1)", not full statements.
        ''' </summary>
        Private Function DefinePDFTableSchema() As LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable
            Try
                ' The table is built fresh on every call, so callers never share rows between
                ' calls.
                Dim Table As LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable
                Table = New LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable
                ' TableName is the only place the PDF table name appears; none of the
                ' InitializeQuery strings below repeat it.
                Table.TableName = "TBL_PDF"

                ' One variable is reused for every column. Each block starts with Table.NewRow,
                ' which yields a new detached row, so reassigning Column never changes rows
                ' already added.
                Dim Column As LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow

                ' NewRow only builds a row with the table's columns. The row belongs to the
                ' table's Rows only after Rows.Add, so a block that skips the Add leaves its
                ' column out of the schema.
                Column = Table.NewRow
                Column.FieldName = "Id"
                Column.SQLTypeName = "u_Smallinteger"
                Column.DefaultValue = String.Empty
                Column.AllowNull = False
                ' Id is the only column in each of the three schemas that disallows nulls and is
                ' marked as identity. Every other row below sets AllowNull True and IsIdentity
                ' False.
                Column.IsIdentity = True
                Column.InitializeQuery = String.Empty
                ' Add order decides column position. Id goes first here and in both media tables.
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Nombre_Pdf"
                Column.SQLTypeName = "u_sensitive_Data"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Categoria_PDF"
                Column.SQLTypeName = "u_Catalog"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                ' The Categoria InitializeQuery holds a different literal in each schema: "2"
                ' here, "3" for audio and "4" for video.
                Column.InitializeQuery = "2"
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Fecha_PDF"
                Column.SQLTypeName = "u_Date"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                ' Fecha_PDF leaves DefaultValue empty and only sets "getdate()" as its
                ' InitializeQuery. Fecha_Registro below sets both a default and an initializer.
                Column.InitializeQuery = "getdate()"
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Estado_Pdf"
                Column.SQLTypeName = "u_Status"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Descripcion_Pdf"
                Column.SQLTypeName = "u_Text"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Autor_Pdf"
                Column.SQLTypeName = "u_Text"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Paginas_Pdf"
                Column.SQLTypeName = "u_Codigo"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Edicion_Pdf"
                Column.SQLTypeName = "u_Status"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Editorial_Pdf"
                Column.SQLTypeName = "u_Text"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Palabras_Clave_Pdf"
                Column.SQLTypeName = "u_Text"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Estado_Registro"
                Column.SQLTypeName = "u_yesno"
                ' The default is written in parenthesized form "(1)", while the InitializeQuery
                ' for the same column is the bare "1". The two strings keep the same value in
                ' different notation.
                Column.DefaultValue = "(1)"
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = "1"
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Descargable_Pdf"
                Column.SQLTypeName = "u_yesno"
                ' Descargable_Pdf has a "(0)" default but an empty InitializeQuery. The audio and
                ' video Descargable columns have neither.
                Column.DefaultValue = "(0)"
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Observaciones_Pdf"
                Column.SQLTypeName = "u_sensitive_Data"
                ' DefaultValue here is the four-letter text "Null", not Nothing or String.Empty,
                ' so code that tests for an empty default will treat this column as having one.
                Column.DefaultValue = "Null"
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Fecha_Registro"
                Column.SQLTypeName = "u_time"
                ' "(getdate())" as the default and "current_timestamp" as the initializer are two
                ' notations for the current date and time in SQL Server.
                Column.DefaultValue = "(getdate())"
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = "current_timestamp"
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Usuario_Registro"
                Column.SQLTypeName = "u_Codigo"
                Column.DefaultValue = "(0)"
                Column.AllowNull = True
                Column.IsIdentity = False
                ' The InitializeQuery is the literal text "Usuario", while the default is "(0)".
                ' The two strings differ in kind, unlike the numeric pairs elsewhere.
                Column.InitializeQuery = "Usuario"
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Descargas_Pdf"
                Column.SQLTypeName = "u_Codigo"
                Column.DefaultValue = "(0)"
                Column.AllowNull = True
                Column.IsIdentity = False
                ' The expression refers to its own column. In SQL, isnull keeps an existing count
                ' and replaces only NULL with 0, so a row with 12 stays 12 and a NULL becomes 0.
                Column.InitializeQuery = "isnull(Descargas_Pdf, 0)"
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Visitas_Pdf"
                Column.SQLTypeName = "u_Codigo"
                Column.DefaultValue = "(0)"
                Column.AllowNull = True
                Column.IsIdentity = False
                ' Visitas_Pdf uses the plain literal "0", unlike Descargas_Pdf above, which keeps
                ' existing values through isnull.
                Column.InitializeQuery = "0"
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Destacado_Pdf"
                Column.SQLTypeName = "u_yesno"
                Column.DefaultValue = "(0)"
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = "0"
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Orden_Pdf"
                Column.SQLTypeName = "u_Codigo"
                Column.DefaultValue = "(1)"
                Column.AllowNull = True
                Column.IsIdentity = False
                ' Same pattern as Descargas_Pdf, but the fallback is 1, matching the "(1)"
                ' default. A NULL order becomes 1 and an existing order of 5 stays 5.
                Column.InitializeQuery = "isnull(Orden_Pdf, 1)"
                Table.Rows.Add(Column)

                ' Reached only when every column was added without an exception.
                Return Table
            Catch ex As Exception
                ' The message box is the only error handling. No exception is rethrown, so the
                ' caller sees a Nothing result rather than the exception.
                MessageBox.Show("Upss, Create the struct table fail, the error is: " & ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' Describes TBL_Audio. Its flag and order columns carry full Update statements naming the
        ''' table in their InitializeQuery, not bare expressions as in the PDF schema.
        ''' </summary>
        Private Function DefineAudioTableSchema() As LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable
            Try
                Dim Table As LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable
                Table = New LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable
                ' The name "TBL_Audio" is repeated inside five InitializeQuery strings below.
                ' Renaming the table means editing those strings too, or they will target the old
                ' name.
                Table.TableName = "TBL_Audio"

                Dim Column As LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow

                Column = Table.NewRow
                Column.FieldName = "Id"
                Column.SQLTypeName = "u_Smallinteger"
                Column.DefaultValue = String.Empty
                Column.AllowNull = False
                Column.IsIdentity = True
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                ' The column names here carry no table suffix. The video schema uses exactly the
                ' same names and types in the same order.
                Column = Table.NewRow
                Column.FieldName = "Nombre"
                Column.SQLTypeName = "u_sensitive_Data"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Formato"
                Column.SQLTypeName = "u_Format"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Duracion"
                Column.SQLTypeName = "u_Duration"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Tamanio"
                Column.SQLTypeName = "u_Size"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Descripcion"
                Column.SQLTypeName = "u_sensitive_Data"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Ruta"
                Column.SQLTypeName = "u_Path"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Archivo"
                ' Archivo is typed as binary, and Ruta above is typed as a path, so a row can
                ' describe both a stored file body and a file location.
                Column.SQLTypeName = "u_Binary"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Descargable"
                Column.SQLTypeName = "u_yesno"
                ' Descargable is the only yes/no column in this table with an empty default and no
                ' initializer. The four flags after it all default to "(0)".
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Destacado"
                Column.SQLTypeName = "u_yesno"
                Column.DefaultValue = "(0)"
                Column.AllowNull = True
                Column.IsIdentity = False
                ' This Update has no Where clause. In SQL that sets Destacado to 0 on every
                ' existing row of TBL_Audio, not just on NULL rows.
                Column.InitializeQuery = "Update TBL_Audio Set Destacado = 0"
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Publico"
                Column.SQLTypeName = "u_yesno"
                Column.DefaultValue = "(0)"
                Column.AllowNull = True
                Column.IsIdentity = False
                ' Same unfiltered form as Destacado: every existing row gets Publico = 0.
                Column.InitializeQuery = "Update TBL_Audio Set Publico = 0"
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Subtitulado"
                Column.SQLTypeName = "u_yesno"
                Column.DefaultValue = "(0)"
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = "Update TBL_Audio Set Subtitulado = 0"
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Compartido"
                Column.SQLTypeName = "u_yesno"
                Column.DefaultValue = "(0)"
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = "Update TBL_Audio Set Compartido = 0"
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Categoria"
                Column.SQLTypeName = "u_sensitive_Data"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                ' Categoria is typed like the free-text columns, yet its initializer is a numeric
                ' literal.
                Column.InitializeQuery = "3"
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Orden"
                Column.SQLTypeName = "u_Codigo"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                ' Copies each row's identity value into Orden. A row with Id 7 gets Orden 7, so
                ' the starting order follows insertion order.
                Column.InitializeQuery = "Update TBL_Audio Set Orden = Id"
                Table.Rows.Add(Column)

                ' The table is returned with the columns in the order they were added, Id first
                ' and Orden last.
                Return Table
            Catch ex As Exception
                ' The same message text is used in all three functions, so the message alone does
                ' not tell which schema failed.
                MessageBox.Show("Upss, Create the struct table fail, the error is: " & ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' Repeats the audio schema column for column. The only differences are the table name
        ''' "TBL_video" inside the Update strings and the Categoria literal "4".
        ''' </summary>
        Private Function DefineVideoTableSchema() As LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable
            Try
                Dim Table As LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable
                Table = New LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable
                ' The lowercase "video" in the name is repeated exactly inside the Update strings
                ' below. Changing one without the others leaves them naming different tables if
                ' the server compares names case-sensitively.
                Table.TableName = "TBL_video"

                Dim Column As LORVAVEX.PROCNASA.Data.GeneralTables.DatabaseSchemaRow

                Column = Table.NewRow
                Column.FieldName = "Id"
                Column.SQLTypeName = "u_Smallinteger"
                Column.DefaultValue = String.Empty
                Column.AllowNull = False
                Column.IsIdentity = True
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Nombre"
                Column.SQLTypeName = "u_sensitive_Data"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Formato"
                Column.SQLTypeName = "u_Format"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Duracion"
                Column.SQLTypeName = "u_Duration"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Tamanio"
                Column.SQLTypeName = "u_Size"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Descripcion"
                Column.SQLTypeName = "u_sensitive_Data"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Ruta"
                Column.SQLTypeName = "u_Path"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Archivo"
                Column.SQLTypeName = "u_Binary"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Descargable"
                Column.SQLTypeName = "u_yesno"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = String.Empty
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Destacado"
                Column.SQLTypeName = "u_yesno"
                Column.DefaultValue = "(0)"
                Column.AllowNull = True
                Column.IsIdentity = False
                ' Same unfiltered Update as in the audio schema: all existing rows get Destacado =
                ' 0.
                Column.InitializeQuery = "Update TBL_video Set Destacado = 0"
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Publico"
                Column.SQLTypeName = "u_yesno"
                Column.DefaultValue = "(0)"
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = "Update TBL_video Set Publico = 0"
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Subtitulado"
                Column.SQLTypeName = "u_yesno"
                Column.DefaultValue = "(0)"
                Column.AllowNull = True
                Column.IsIdentity = False
                Column.InitializeQuery = "Update TBL_video Set Subtitulado = 0"
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Compartido"
                Column.SQLTypeName = "u_yesno"
                Column.DefaultValue = "(0)"
                Column.AllowNull = True
                Column.IsIdentity = False
                ' Compartido is the last of the four yes/no flags that are reset to 0 across the
                ' whole table.
                Column.InitializeQuery = "Update TBL_video Set Compartido = 0"
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Categoria"
                Column.SQLTypeName = "u_sensitive_Data"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                ' The Categoria literal "4" is the only Categoria value that differs from the
                ' audio schema.
                Column.InitializeQuery = "4"
                Table.Rows.Add(Column)

                Column = Table.NewRow
                Column.FieldName = "Orden"
                Column.SQLTypeName = "u_Codigo"
                Column.DefaultValue = String.Empty
                Column.AllowNull = True
                Column.IsIdentity = False
                ' Orden starts equal to Id for each row, so a video with Id 3 gets Orden 3.
                Column.InitializeQuery = "Update TBL_video Set Orden = Id"
                Table.Rows.Add(Column)

                ' Returns the filled schema, with Id first and Orden last.
                Return Table
            Catch ex As Exception
                ' After the message box the function returns Nothing, like the PDF and audio
                ' schemas.
                MessageBox.Show("Upss, Create the struct table fail, the error is: " & ex.Message)
            End Try

        End Function

    End Class

End Namespace
