' Builds three in-memory schema descriptions, for the EBOOK_MODEL, EBOOK_OBJECTS and
' EBOOK_MULTIMEDIAS tables, as DatabaseSchemaDataTable objects. Each table's TableName is the
' table name, and each of its rows describes one column: field name, type token, default,
' nullability, identity flag and an optional initialize query. Each private function creates a
' fresh table, fills it with one row per column in a fixed order through the same NewRow, set
' fields, Rows.Add pattern, and returns it. The functions share no state and need no call order
' among them. On an exception each one shows the message in a MessageBox and returns Nothing
' instead of a table.
#Region " Imports "
Imports LORVAVEX.PROCNASA.Data.GeneralTables

#End Region

Namespace eBook
Partial Public Class CLS_EBOOKSTRUCT

#Region " Funciones Tecnicas - Internas "

    ''' <summary>
    ''' Returns the 24-column description of EBOOK_MODEL, with the identity key IdREC first. Three
    ''' rows carry a non-empty InitializeQuery: CreationDate, SaveDate and the last row. If any step
    ''' throws, the Catch shows a MessageBox and the function ends with no Return, so the caller
    ''' receives Nothing.
    ''' </summary>
    Private Function m_GetDatabaseSchema_EBOOK_MODEL() As DatabaseSchemaDataTable
        'Inserta filas en la Tabla de Esquema de Base de Datos
        Dim oDatabaseSchemaRow As DatabaseSchemaRow
        ' Declared before Try and set to Nothing, so it has a defined value even if the
        ' constructor below throws. On that path the function's own result is also Nothing,
        ' because the Catch does not return anything.
        Dim oDatabaseSchemaDataTable As DatabaseSchemaDataTable = Nothing
        ' Everything from creating the table to the last Rows.Add sits in one Try. A failure on
        ' any column stops the build, and no partly filled table reaches the caller.
        Try
            'Fija el Nombre de la vista
            oDatabaseSchemaDataTable = New DatabaseSchemaDataTable With {.TableName = "EBOOK_MODEL"}

            'Definición de la tabla
            Dim oDataTable As DataTable = oDatabaseSchemaDataTable

            'Agrega un el contenido de la tabla a imprimir
            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                ' This is the first row, so IdREC is the first column the returned table lists.
                ' The order of rows in Rows is exactly the order of these blocks.
                .FieldName = "IdREC"
                .SQLTypeName = "Numeric18"
                .DefaultValue = String.Empty
                .AllowNull = False
                ' The identity column is the only row in this table with AllowNull False; every
                ' other column here is nullable.
                .IsIdentity = True
                .InitializeQuery = String.Empty
                ' NewRow only builds a detached row with the table's columns. This Add is what
                ' puts the row into the table, so a block without it would drop its column
                ' silently.
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            ' The same variable now points at a new row from NewRow, so reusing it does not
            ' disturb the row already added above.
            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "IdModelType"
                .SQLTypeName = "string20"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            'Definición de las columnas
            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "IdAbstractModel"
                .SQLTypeName = "string20"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            'Definición de las columnas
            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "FSID"
                .SQLTypeName = "string20"
                ' FSID takes cnWildcard as its default instead of String.Empty. The same constant
                ' is the default of NoDoc in EBOOK_OBJECTS and of IdUrl in EBOOK_MULTIMEDIAS, so
                ' changing it changes all three.
                .DefaultValue = cnWildcard
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            'Definición de las columnas
            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "IdModelSourcetype"
                .SQLTypeName = "string20"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            'Definición de las columnas
            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "IdModelState"
                .SQLTypeName = "string20"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            'Definición de las columnas
            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "IdModelStatus"
                .SQLTypeName = "string20"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            'Definición de las columnas
            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "DataContract"
                .SQLTypeName = "string20"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "IsUpdateFileNumber"
                .SQLTypeName = "string20"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "ContractNumber"
                .SQLTypeName = "string20"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                ' CustomerNated, CustomerNated2 and CustomerNated3, and the three ProviderNated
                ' rows after them, are numbered slots with identical settings. Another slot would
                ' be one more copy of this block, placed where its column should appear in the
                ' order.
                .FieldName = "CustomerNated"
                .SQLTypeName = "string20"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "CustomerNated2"
                .SQLTypeName = "string20"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "CustomerNated3"
                .SQLTypeName = "string20"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "ProviderNated"
                .SQLTypeName = "string20"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "ProviderNated2"
                .SQLTypeName = "string20"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "ProviderNated3"
                .SQLTypeName = "string20"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                ' CreationDate is one of three rows in this table that depart from the string20
                ' template, with a datetime type, an SQL default and an initialize query.
                .FieldName = "CreationDate"
                .SQLTypeName = "datetime"
                ' DefaultValue here holds the SQL expression text getdate(), not a literal value.
                ' It is stored as text, and nothing in this file evaluates it.
                .DefaultValue = "getdate()"
                .AllowNull = True
                .IsIdentity = False
                ' This query has no WHERE clause, so each run stamps every existing row with the
                ' current date and overwrites any CreationDate already stored. It names
                ' [MINETRA].[EBOOK_MODEL] directly, unlike the SaveDate query, which uses a {0}
                ' placeholder.
                .InitializeQuery = "UPDATE [MINETRA].[EBOOK_MODEL] SET CreationDate = GETDATE()"
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                ' SaveDate pairs a cnNullString default with an initialize query built on the same
                ' constant. Editing cnNullString therefore changes both the default and which rows
                ' the query updates.
                .FieldName = "SaveDate"
                .SQLTypeName = "datetime"
                .DefaultValue = cnNullString
                .AllowNull = True
                .IsIdentity = False
                ' Style 112 renders a date as yyyymmdd, so only rows whose rendered date equals
                ' cnNullString get the current date; rows holding a real date keep it. A NULL
                ' SaveDate converts to NULL, the comparison is not true, and those rows are left
                ' untouched. cnNullString is concatenated into the SQL text, so its value ends up
                ' inside the quotes as written.
                .InitializeQuery = "UPDATE {0} SET SaveDate = GETDATE() WHERE Convert(varchar(20), SaveDate, 112) = '" & cnNullString & "'"
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                ' The columns after SaveDate return to the plain template: string20, nullable, not
                ' an identity, with no default and no initialize query.
                .FieldName = "ContractSubject"
                .SQLTypeName = "string20"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "ContractNote"
                .SQLTypeName = "string20"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "LinkType"
                .SQLTypeName = "string20"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "ModelObjectCurrent"
                .SQLTypeName = "string20"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "DESCRITPIONTECH"
                .SQLTypeName = "string20"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            ' This is the final row of EBOOK_MODEL, making 24 in all. It copies CreationDate's
            ' datetime type and getdate() default but carries its own InitializeQuery text.
            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "UNKNOWN_FIELD_1"
                .SQLTypeName = "datetime"
                .DefaultValue = "getdate()"
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = "UNKNOWN_QUERY_1"
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            'Buffer de Retorno
            Return oDatabaseSchemaDataTable

            'Manejo de Excepciones
        Catch ex As Exception : MessageBox.Show("DatabaseSchema.m_GetDatabaseSchema_EBOOK_MODEL.Exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the 12-column description of EBOOK_OBJECTS. Unlike EBOOK_MODEL, every row here has
    ''' an empty InitializeQuery, and only NoDoc has a non-empty default. Like the other two
    ''' builders, it returns Nothing after showing a MessageBox if anything throws.
    ''' </summary>
    Private Function m_GetDatabaseSchema_EBOOK_OBJECTS() As DatabaseSchemaDataTable
        'Inserta filas en la Tabla de Esquema de Base de Datos
        Dim oDatabaseSchemaRow As DatabaseSchemaRow
        ' Preset to Nothing before Try, as in the EBOOK_MODEL builder, so the variable is defined
        ' even when construction fails.
        Dim oDatabaseSchemaDataTable As DatabaseSchemaDataTable = Nothing
        Try
            'Fija el Nombre de la vista
            oDatabaseSchemaDataTable = New DatabaseSchemaDataTable With {.TableName = "EBOOK_OBJECTS"}

            'Definición de la tabla
            Dim oDataTable As DataTable = oDatabaseSchemaDataTable

            'Agrega un el contenido de la tabla a imprimir
            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                ' IdOBJ is this table's identity and its one non-nullable column, and it is placed
                ' first.
                .FieldName = "IdOBJ"
                .SQLTypeName = "Numeric18"
                .DefaultValue = String.Empty
                .AllowNull = False
                .IsIdentity = True
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                ' This column shares its name with the EBOOK_MODEL identity, but this row declares
                ' it string20, nullable and not an identity.
                .FieldName = "IdREC"
                .SQLTypeName = "string20"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            'Identificador Único de Objeto (PCO)
            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "IdPCO"
                .SQLTypeName = "string20"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                ' NoDoc is Numeric18 yet takes cnWildcard as its default, the same constant that
                ' FSID uses for a string20 column.
                .FieldName = "NoDoc"
                .SQLTypeName = "Numeric18"
                .DefaultValue = cnWildcard
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                ' CreationDate here has neither a default nor an initialize query, unlike the
                ' CreationDate row of EBOOK_MODEL.
                .FieldName = "CreationDate"
                .SQLTypeName = "datetime"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                ' SaveDate here is typed Numeric18 and has no cnNullString default and no
                ' initialize query. The SaveDate settings of EBOOK_MODEL apply only to that table.
                .FieldName = "SaveDate"
                .SQLTypeName = "Numeric18"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                ' The remaining six rows use only the string20, Numeric18 and datetime tokens, all
                ' nullable, with empty defaults and no initialize query.
                .FieldName = "UNKNOWN_FIELD_2"
                .SQLTypeName = "string20"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "UNKNOWN_FIELD_3"
                .SQLTypeName = "Numeric18"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "UNKNOWN_FIELD_4"
                .SQLTypeName = "datetime"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "UNKNOWN_FIELD_5"
                .SQLTypeName = "Numeric18"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "UNKNOWN_FIELD_6"
                .SQLTypeName = "string20"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                ' This is the twelfth and last row; the Return below hands back the table with its
                ' rows in this block order.
                .FieldName = "UNKNOWN_FIELD_7"
                .SQLTypeName = "Numeric18"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            'Buffer de Retorno
            Return oDatabaseSchemaDataTable

            'Manejo de Excepciones
        Catch ex As Exception : MessageBox.Show("DatabaseSchema.m_GetDatabaseSchema_EBOOK_OBJECTS.Exception: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the 11-column description of EBOOK_MULTIMEDIAS, the only table in this file that
    ''' uses the string60, string255, int32 and image type tokens. Its error message lacks the
    ''' DatabaseSchema. prefix that the other two builders put before the method name, which matters
    ''' to anyone searching for that text.
    ''' </summary>
    Private Function m_GetDatabaseSchema_EBOOK_MULTIMEDIAS() As DatabaseSchemaDataTable
        'Inserta filas en la Tabla de Esquema de Base de Datos
        Dim oDatabaseSchemaRow As DatabaseSchemaRow
        Dim oDatabaseSchemaDataTable As DatabaseSchemaDataTable = Nothing
        ' This is the same single Try as in the other builders: one failed step abandons the whole
        ' table, and the caller gets Nothing.
        Try
            'Fija el Nombre de la vista
            oDatabaseSchemaDataTable = New DatabaseSchemaDataTable With {.TableName = "EBOOK_MULTIMEDIAS"}

            'Definición de la tabla
            Dim oDataTable As DataTable = oDatabaseSchemaDataTable

            'Agrega un el contenido de la tabla a imprimir
            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                ' IdMUL is the identity and the only non-nullable column of this table.
                .FieldName = "IdMUL"
                .SQLTypeName = "Numeric18"
                .DefaultValue = String.Empty
                .AllowNull = False
                .IsIdentity = True
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            'Identificador Único de Obra (XDOC)
            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                ' IdDOC is Numeric18 and nullable, with no default and no initialize query.
                .FieldName = "IdDOC"
                .SQLTypeName = "Numeric18"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "NoArchivo"
                .SQLTypeName = "string20"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "UnidadId"
                .SQLTypeName = "Numeric18"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                ' IdUrl is the only column in this table with a non-empty default, cnWildcard,
                ' shared with FSID and NoDoc.
                .FieldName = "IdUrl"
                .SQLTypeName = "Numeric18"
                .DefaultValue = cnWildcard
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            'Código Url Tipificado
            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "UrlType"
                ' string60 appears only on UrlType; apart from Url, every other text column in
                ' this file uses string20.
                .SQLTypeName = "string60"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "Url"
                ' string255, the widest text token in the file, is used only for Url.
                .SQLTypeName = "string255"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "IsVisible"
                .SQLTypeName = "datetime"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "Sort"
                ' int32 appears only on Sort across the three tables.
                .SQLTypeName = "int32"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                .FieldName = "Img"
                ' image is the one binary type token in the file, and it is used only for Img.
                .SQLTypeName = "image"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            oDatabaseSchemaRow = CType(oDataTable.NewRow, DatabaseSchemaRow) : With oDatabaseSchemaRow
                ' This is the last row. CreationDate in this table is declared string20 with no
                ' default, so it shares only its name with the datetime CreationDate rows of the
                ' other two tables.
                .FieldName = "CreationDate"
                .SQLTypeName = "string20"
                .DefaultValue = String.Empty
                .AllowNull = True
                .IsIdentity = False
                .InitializeQuery = String.Empty
                oDataTable.Rows.Add(oDatabaseSchemaRow)
            End With

            'Buffer de Retorno
            Return oDatabaseSchemaDataTable

            'Manejo de Excepciones
        Catch ex As Exception : MessageBox.Show("m_GetDatabaseSchema_EBOOK_MULTIMEDIAS.Exception: " & ex.Message)
        End Try
    End Function

#End Region

End Class
End Namespace
