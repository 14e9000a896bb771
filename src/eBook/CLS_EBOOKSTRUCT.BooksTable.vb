' Builds an in-memory description of the columns of a table named "Books", with one
' DatabaseSchemaRow per column. Each row gives the field name, SQL type text, default value,
' nullability, identity flag and initialize query. The one private function creates the
' DatabaseSchemaDataTable, adds the rows in a fixed order and returns the finished table to the
' rest of the partial class; no state is shared with other members. Errors are shown to the user
' in a Windows Forms message box rather than thrown, so the caller gets Nothing and must check for
' it before using the schema.
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.SystemData
Imports LORVAVEX.PROCNASA.Data.GeneralTables


Namespace eBook

    Partial Public Class CLS_EBOOKSTRUCT

#Region " Internal Methods "


        ''' <summary>
        ''' Esquema de la tabla de libros
        ''' </summary>
        Private Function eBooksSchema() As DatabaseSchemaDataTable
            ' Reused for every column. Each NewRow call makes a fresh row that matches the table's
            ' columns. The row is filled and added, and only then is r pointed at the next new
            ' row, so no column's settings overwrite another's.
            Dim r As DatabaseSchemaRow
            ' Starts as Nothing and is the only value returned. An exception on any column leaves
            ' it unset, so the caller never sees a schema with only some columns.
            Dim res As DatabaseSchemaDataTable = Nothing

            ' Every exception raised while creating or filling the rows is caught below, so this
            ' function never throws to its caller.
            Try
                ' The table name set here names the table the schema describes; every row added
                ' below is one column of that table.
                Dim d As New DatabaseSchemaDataTable With {.TableName = "Books"}
                With d
                    '//ID
                    r = .NewRow
                    ' This is the only column with AllowNull False and IsIdentity True. Every
                    ' later row sets AllowNull True and IsIdentity False, so this is the schema's
                    ' single required, self-numbering column.
                    r.FieldName = "ID_LIBRO"
                    r.SQLTypeName = SQLFields.Int
                    r.DefaultValue = String.Empty
                    r.AllowNull = False
                    r.IsIdentity = True
                    r.InitializeQuery = String.Empty
                    .Rows.Add(r)
                    '//Key id
                    r = .NewRow
                    ' Typed Int like ID_LIBRO but nullable and not an identity, so its values must
                    ' be supplied by whoever writes the row.
                    r.FieldName = "KeyID"
                    r.SQLTypeName = SQLFields.Int
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = String.Empty
                    .Rows.Add(r)
                    '//Key Code
                    r = .NewRow
                    r.FieldName = "Kkey"
                    r.SQLTypeName = SQLFields.Bit
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = String.Empty
                    .Rows.Add(r)
                    '// Book Index
                    r = .NewRow
                    r.FieldName = "IndexBook"
                    ' Text limited to five characters, the same VarChar(5) used by Year,
                    ' NUMERO_LIBRO, AUTORIZADO, FECHA_AUTORIZACION, APROBADO and FECHA_APROBACION.
                    r.SQLTypeName = SQLFields.VarChar(5)
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = String.Empty
                    .Rows.Add(r)
                    '//Description
                    r = .NewRow
                    ' Up to 100 characters, the same width given to NOMBRE, Fecha_Impresion,
                    ' AUTORIZACION, ABRIL and NOVIEMBRE.
                    r.FieldName = "NameBook"
                    r.SQLTypeName = SQLFields.VarChar(100)
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = String.Empty
                    .Rows.Add(r)
                    '//Year
                    r = .NewRow
                    r.FieldName = "Year"
                    r.SQLTypeName = SQLFields.VarChar(5)
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = String.Empty
                    .Rows.Add(r)
                    ' ID_PADRE and, in the next row, ID_LIBRO_ANTECESOR are Smallint rather than
                    ' the Int used by ID_LIBRO, so they can hold only values from -32768 to 32767.
                    r = .NewRow
                    r.FieldName = "ID_PADRE"
                    r.SQLTypeName = SQLFields.Smallint
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = String.Empty
                    .Rows.Add(r)
                    r = .NewRow
                    r.FieldName = "ID_LIBRO_ANTECESOR"
                    r.SQLTypeName = SQLFields.Smallint
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = String.Empty
                    .Rows.Add(r)
                    r = .NewRow
                    ' Stored as text of at most five characters, while the related LIBRO,
                    ' NUMERO_CAPITULO and NUMERO_LIBRO_CAPITULO columns that follow are Smallint
                    ' numbers.
                    r.FieldName = "NUMERO_LIBRO"
                    r.SQLTypeName = SQLFields.VarChar(5)
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = String.Empty
                    .Rows.Add(r)
                    r = .NewRow
                    r.FieldName = "LIBRO"
                    r.SQLTypeName = SQLFields.Smallint
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = String.Empty
                    .Rows.Add(r)
                    r = .NewRow
                    r.FieldName = "NUMERO_CAPITULO"
                    r.SQLTypeName = SQLFields.Smallint
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = String.Empty
                    .Rows.Add(r)
                    r = .NewRow
                    r.FieldName = "NUMERO_LIBRO_CAPITULO"
                    r.SQLTypeName = SQLFields.Smallint
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = String.Empty
                    .Rows.Add(r)
                    r = .NewRow
                    ' TITULO, TITULO_CAPITULO, TITULO_ANTERIOR and SUBTITULO_CAPITULO are Bit
                    ' columns holding 0, 1 or null, while SUBTITULO, between them, is an Int.
                    r.FieldName = "TITULO"
                    r.SQLTypeName = SQLFields.Bit
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = String.Empty
                    .Rows.Add(r)
                    r = .NewRow
                    r.FieldName = "TITULO_CAPITULO"
                    r.SQLTypeName = SQLFields.Bit
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = String.Empty
                    .Rows.Add(r)
                    r = .NewRow
                    r.FieldName = "TITULO_ANTERIOR"
                    r.SQLTypeName = SQLFields.Bit
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = String.Empty
                    .Rows.Add(r)
                    r = .NewRow
                    r.FieldName = "SUBTITULO"
                    r.SQLTypeName = SQLFields.Int
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = String.Empty
                    .Rows.Add(r)
                    r = .NewRow
                    r.FieldName = "SUBTITULO_CAPITULO"
                    r.SQLTypeName = SQLFields.Bit
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = String.Empty
                    .Rows.Add(r)
                    r = .NewRow
                    r.FieldName = "NOMBRE"
                    r.SQLTypeName = SQLFields.varchar(100)
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = String.Empty
                    .Rows.Add(r)
                    '//Agencia donde se escribió el libro
                    r = .NewRow
                    ' Int column, nullable like every column after ID_LIBRO.
                    r.FieldName = "Agencia"
                    r.SQLTypeName = SQLFields.Int
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = String.Empty
                    .Rows.Add(r)
                    '//Impresión
                    r = .NewRow
                    ' Kept as varchar(100) text rather than a date type, so whatever format is
                    ' written is stored and read back unchanged.
                    r.FieldName = "Fecha_Impresion"
                    r.SQLTypeName = SQLFields.varchar(100)
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = String.Empty
                    .Rows.Add(r)
                    '//Conservación
                    r = .NewRow
                    ' Text of up to 50 characters. Its quoted empty literals are the same value as
                    ' the String.Empty used by the other rows, so it is set up like its
                    ' neighbours.
                    r.FieldName = "Conservacion"
                    r.SQLTypeName = SQLFields.Varchar(50)
                    r.DefaultValue = ""
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = ""
                    .Rows.Add(r)
                    r = .NewRow
                    ' The authorization group is AUTORIZADO and FECHA_AUTORIZACION as
                    ' five-character text, then AUTORIZACION as 100-character text.
                    r.FieldName = "AUTORIZADO"
                    r.SQLTypeName = SQLFields.VarChar(5)
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = String.Empty
                    .Rows.Add(r)
                    r = .NewRow
                    r.FieldName = "FECHA_AUTORIZACION"
                    r.SQLTypeName = SQLFields.VarChar(5)
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = String.Empty
                    .Rows.Add(r)
                    r = .NewRow
                    r.FieldName = "AUTORIZACION"
                    r.SQLTypeName = SQLFields.varchar(100)
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = String.Empty
                    .Rows.Add(r)
                    r = .NewRow
                    ' The approval group mirrors the authorization group for its first two
                    ' columns, but its third column, APROBACION, is Bit instead of text.
                    r.FieldName = "APROBADO"
                    r.SQLTypeName = SQLFields.VarChar(5)
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = ""
                    .Rows.Add(r)
                    r = .NewRow
                    r.FieldName = "FECHA_APROBACION"
                    r.SQLTypeName = SQLFields.VarChar(5)
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = ""
                    .Rows.Add(r)
                    r = .NewRow
                    r.FieldName = "APROBACION"
                    r.SQLTypeName = SQLFields.Bit
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = ""
                    .Rows.Add(r)
                    r = .NewRow
                    ' Twelve month columns follow in calendar order. ENERO, FEBRERO, MARZO, MAYO,
                    ' JULIO, AGOSTO, SEPTIEMBRE, OCTUBRE and DICIEMBRE set SQLTypeName to an empty
                    ' string. ABRIL and NOVIEMBRE use varchar(100), and JUNIO uses Varchar(50).
                    r.FieldName = "ENERO"
                    r.SQLTypeName = ""
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = String.Empty
                    .Rows.Add(r)
                    r = .NewRow
                    r.FieldName = "FEBRERO"
                    r.SQLTypeName = ""
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = ""
                    .Rows.Add(r)
                    r = .NewRow
                    r.FieldName = "MARZO"
                    r.SQLTypeName = ""
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = ""
                    .Rows.Add(r)
                    r = .NewRow
                    r.FieldName = "ABRIL"
                    r.SQLTypeName = SQLFields.varchar(100)
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = ""
                    .Rows.Add(r)
                    r = .NewRow
                    r.FieldName = "MAYO"
                    r.SQLTypeName = ""
                    r.DefaultValue = ""
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = ""
                    .Rows.Add(r)
                    r = .NewRow
                    r.FieldName = "JUNIO"
                    r.SQLTypeName = SQLFields.Varchar(50)
                    r.DefaultValue = ""
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = ""
                    .Rows.Add(r)
                    r = .NewRow
                    r.FieldName = "JULIO"
                    r.SQLTypeName = ""
                    r.DefaultValue = ""
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = ""
                    .Rows.Add(r)
                    r = .NewRow
                    r.FieldName = "AGOSTO"
                    r.SQLTypeName = ""
                    r.DefaultValue = ""
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = ""
                    .Rows.Add(r)
                    r = .NewRow
                    r.FieldName = "SEPTIEMBRE"
                    r.SQLTypeName = ""
                    r.DefaultValue = ""
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = ""
                    .Rows.Add(r)
                    r = .NewRow
                    r.FieldName = "OCTUBRE"
                    r.SQLTypeName = ""
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = ""
                    .Rows.Add(r)
                    r = .NewRow
                    r.FieldName = "NOVIEMBRE"
                    r.SQLTypeName = SQLFields.varchar(100)
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = ""
                    .Rows.Add(r)
                    r = .NewRow
                    r.FieldName = "DICIEMBRE"
                    r.SQLTypeName = ""
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    r.InitializeQuery = ""
                    .Rows.Add(r)
                    r = .NewRow
                    ' Last column added. It is the only row whose InitializeQuery is not empty,
                    ' and its SQLTypeName is an empty string.
                    r.FieldName = "Autorizado_Fecha_Impresion"
                    r.SQLTypeName = ""
                    r.DefaultValue = String.Empty
                    r.AllowNull = True
                    r.IsIdentity = False
                    ' COLUMNS_UPDATED() is the SQL Server function, available inside triggers,
                    ' that returns a bit mask of the columns written by an INSERT or UPDATE.
                    ' ANDing that mask with the constant gives a non-zero result, making this
                    ' condition true, when at least one column covered by the constant's bits was
                    ' updated.
                    r.InitializeQuery = "(COLUMNS_UPDATED() & 1966080) != 0"
                    .Rows.Add(r)
                    ' Runs only after every Rows.Add above has finished, which keeps a table with
                    ' only some columns from reaching the caller.
                    res = d
                End With

            Catch ex As Exception
                ' MessageBox.Show is modal, so execution waits here until the user closes the box,
                ' then falls through to the Return with res still Nothing.
                MessageBox.Show("Error initializing ebook schema: " & ex.Message)
            End Try

            ' The result is either the complete table, with rows in the order they were added, or
            ' Nothing after an error.
            Return res
        End Function

#End Region

    End Class

End Namespace
