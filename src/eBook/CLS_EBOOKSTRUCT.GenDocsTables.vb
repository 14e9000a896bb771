Imports LORVAVEX.PROCNASA.Data
Imports LORVAVEX.PROCNASA.Data.DataTools
Imports LORVAVEX.PROCNASA.Data.GeneralTables
Imports LORVAVEX.PROCNASA.Data.LibraryTable


Namespace eBook

    Partial Public Class CLS_EBOOKSTRUCT
        ''' <summary>
        ''' Builds the in-memory layout of the gen_docs table. It has 41 column rows, from iddoc
        ''' through name_xml, and each row is added to the table in the order listed here.
        ''' </summary>
        Private Function detGenDocStruct() As DatabaseSchemaDataTable

            ' Any exception in this block is caught, shown in a message box and not rethrown.
            ' Control then reaches End Function with no Return, so the caller gets Nothing rather
            ' than a partly filled table, and callers must allow for Nothing.
            Try

                ' TableName is the only place this layout names its table; the column rows below
                ' carry no table name of their own.
                Dim pobj_Table = New DatabaseSchemaDataTable With {.TableName = "gen_docs"}
                ' The outer With makes each leading-dot NewRow and Rows call below act on
                ' pobj_Table. Each column is one block that follows the same steps: make the row,
                ' set its six properties, then add it. A row's place among the Add calls sets its
                ' index in Rows, so inserting a block shifts the index of every row after it.
                With pobj_Table
                    ' NewRow gives a row shaped by this table's columns that is not yet part of
                    ' it. The row counts only after Rows.Add below, and adding the same row object
                    ' twice throws.
                    Dim lrow_New As DatabaseSchemaRow = .NewRow
                    ' Inside this nested With, a leading dot binds to the row, not the table; the
                    ' outer With resumes after End With.
                    With lrow_New
                        ' FieldName is the only link between this row and a column name, and it is
                        ' matched as a plain string. The other two builders also repeat names such
                        ' as type_doc and idpublication, but they give each one its own row and
                        ' settings.
                        .FieldName = "iddoc"
                        ' Type names are kept exactly as written, and this table mixes spellings.
                        ' int and integer both appear, as do varchar and character varying.
                        ' Standard SQL treats each pair as one type, but any string comparison on
                        ' SQLTypeName sees them as different values.
                        .SQLTypeName = "int"
                        ' DefaultValue is set on every row, even when it is empty. Only five
                        ' gen_docs columns give it a non-empty value, and those five are noted at
                        ' certification_date_sct.
                        .DefaultValue = String.Empty
                        ' Because iddoc is the only column here with AllowNull False, it is also
                        ' the only one that a caller checking AllowNull would treat as required.
                        .AllowNull = False
                        ' iddoc is the only column in this layout with IsIdentity True and
                        ' AllowNull False; every other column is nullable and not an identity.
                        .IsIdentity = True
                        ' InitializeQuery is set on every row. Of the 41 rows, 18 take a St
                        ' global, and the rest are left empty here.
                        .InitializeQuery = String.Empty
                    End With
                    ' This Add must stay after End With, because inside the nested block .Rows
                    ' would bind to the row instead of the table.
                    .Rows.Add(lrow_New)
                    ' Each column gets its own variable, from lrow_New1 to lrow_New40. Reusing one
                    ' name with a second Dim in the same block would not compile. When every Add
                    ' succeeds, the suffix equals the row's index, so lrow_New1 is Rows(1).
                    Dim lrow_New1 As DatabaseSchemaRow = .NewRow
                    With lrow_New1
                        ' nombre_doc is declared int, so its SQL type differs from its name. The
                        ' string is kept as given.
                        .FieldName = "nombre_doc"
                        .SQLTypeName = "int"
                        .DefaultValue = String.Empty
                        ' Starting here, every remaining gen_docs column is nullable, which is why
                        ' only iddoc differs in the AllowNull check.
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    ' This Add puts nombre_doc at index 1, directly after the identity row at
                    ' index 0.
                    .Rows.Add(lrow_New1)
                    Dim lrow_New2 As DatabaseSchemaRow = .NewRow
                    With lrow_New2
                        ' p_university_id is one of six bigint columns in gen_docs. The others are
                        ' colection, num_edicion, ubicacion_fisica, img_path, volumen and
                        ' certification_cd.
                        .FieldName = "p_university_id"
                        .SQLTypeName = "bigint"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    ' The table now holds three rows, indexes 0 to 2.
                    .Rows.Add(lrow_New2)
                    Dim lrow_New3 As DatabaseSchemaRow = .NewRow
                    With lrow_New3
                        ' code_doc is text, with no default and no initialize query.
                        .FieldName = "code_doc"
                        .SQLTypeName = "text"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New3)
                    Dim lrow_New4 As DatabaseSchemaRow = .NewRow
                    With lrow_New4
                        ' cored_doc uses the int spelling, while the next column uses integer.
                        .FieldName = "cored_doc"
                        .SQLTypeName = "int"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New4)
                    Dim lrow_New5 As DatabaseSchemaRow = .NewRow
                    With lrow_New5
                        ' link_t_document is the first column spelled integer. num_volumes,
                        ' type_doc and editorial also use that spelling.
                        .FieldName = "link_t_document"
                        .SQLTypeName = "integer"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New5)
                    Dim lrow_New6 As DatabaseSchemaRow = .NewRow
                    With lrow_New6
                        ' type_doc here is integer. The gen_docs_tables builder declares its own
                        ' type_doc as json. The two rows are separate objects, so each table keeps
                        ' its own type.
                        .FieldName = "type_doc"
                        .SQLTypeName = "integer"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    ' type_doc lands at index 6 in gen_docs.
                    .Rows.Add(lrow_New6)
                    Dim lrow_New7 As DatabaseSchemaRow = .NewRow
                    With lrow_New7
                        ' p_document_id is declared text, while p_university_id is bigint. Each
                        ' row's type is set by its own block.
                        .FieldName = "p_document_id"
                        .SQLTypeName = "text"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New7)
                    Dim lrow_New8 As DatabaseSchemaRow = .NewRow
                    With lrow_New8
                        ' num_volumes is integer and has no initialize query.
                        .FieldName = "num_volumes"
                        .SQLTypeName = "integer"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New8)
                    Dim lrow_New9 As DatabaseSchemaRow = .NewRow
                    With lrow_New9
                        ' editorial, at index 9, is the first row in this table with a non-empty
                        ' InitializeQuery.
                        .FieldName = "editorial"
                        .SQLTypeName = "integer"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        ' InitializeQuery is filled only for editorial and for the columns from
                        ' approved_status to name_xml, except certification_all and content_qc.
                        ' Each takes its own global string, St50 to St67, so editing one of them
                        ' changes only its own column within this method.
                        .InitializeQuery = Global.St50
                    End With
                    .Rows.Add(lrow_New9)
                    Dim lrow_New10 As DatabaseSchemaRow = .NewRow
                    With lrow_New10
                        ' colection starts a run of bigint columns, from colection to img_path.
                        .FieldName = "colection"
                        .SQLTypeName = "bigint"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New10)
                    Dim lrow_New11 As DatabaseSchemaRow = .NewRow
                    With lrow_New11
                        ' num_edicion is bigint with nothing else set beyond the defaults shared
                        ' with its neighbours.
                        .FieldName = "num_edicion"
                        .SQLTypeName = "bigint"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New11)
                    Dim lrow_New12 As DatabaseSchemaRow = .NewRow
                    With lrow_New12
                        ' ubicacion_fisica follows the same bigint, nullable and empty pattern.
                        .FieldName = "ubicacion_fisica"
                        .SQLTypeName = "bigint"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New12)
                    Dim lrow_New13 As DatabaseSchemaRow = .NewRow
                    With lrow_New13
                        ' img_path is declared bigint, as written. The type string comes straight
                        ' from this line.
                        .FieldName = "img_path"
                        .SQLTypeName = "bigint"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New13)
                    Dim lrow_New14 As DatabaseSchemaRow = .NewRow
                    With lrow_New14
                        ' sub_materia returns to the int spelling.
                        .FieldName = "sub_materia"
                        .SQLTypeName = "int"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New14)
                    Dim lrow_New15 As DatabaseSchemaRow = .NewRow
                    With lrow_New15
                        ' volumen is the last bigint column in this run.
                        .FieldName = "volumen"
                        .SQLTypeName = "bigint"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New15)
                    Dim lrow_New16 As DatabaseSchemaRow = .NewRow
                    With lrow_New16
                        ' descripcion is the first character varying column. That spelling and
                        ' varchar both appear later.
                        .FieldName = "descripcion"
                        .SQLTypeName = "character varying"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New16)
                    Dim lrow_New17 As DatabaseSchemaRow = .NewRow
                    With lrow_New17
                        ' abstract_des is declared int, while its neighbours descripcion and
                        ' history_des are character varying.
                        .FieldName = "abstract_des"
                        .SQLTypeName = "int"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New17)
                    Dim lrow_New18 As DatabaseSchemaRow = .NewRow
                    With lrow_New18
                        .FieldName = "history_des"
                        .SQLTypeName = "character varying"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New18)
                    Dim lrow_New19 As DatabaseSchemaRow = .NewRow
                    With lrow_New19
                        ' p_university_des is the first bit varying column. content_render_fin,
                        ' certification_user_all and render_error_date use the same type.
                        .FieldName = "p_university_des"
                        .SQLTypeName = "bit varying"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New19)
                    Dim lrow_New20 As DatabaseSchemaRow = .NewRow
                    With lrow_New20
                        ' p_sector_render_des is character varying, with no default and no query.
                        .FieldName = "p_sector_render_des"
                        .SQLTypeName = "character varying"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New20)
                    Dim lrow_New21 As DatabaseSchemaRow = .NewRow
                    With lrow_New21
                        ' doc_state is the first timestamp without time zone column. It is the
                        ' only one of that type that keeps an empty DefaultValue.
                        .FieldName = "doc_state"
                        .SQLTypeName = "timestamp without time zone"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New21)
                    Dim lrow_New22 As DatabaseSchemaRow = .NewRow
                    With lrow_New22
                        ' approved_status at index 22 starts the run of columns that take
                        ' InitializeQuery strings St51 to St67.
                        .FieldName = "approved_status"
                        .SQLTypeName = "text"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        ' St51 is used only by this row in these three builders.
                        .InitializeQuery = Global.St51
                    End With
                    .Rows.Add(lrow_New22)
                    Dim lrow_New23 As DatabaseSchemaRow = .NewRow
                    With lrow_New23
                        ' certification_all sits at index 23 inside the initialize-query run, but
                        ' its InitializeQuery is left empty.
                        .FieldName = "certification_all"
                        .SQLTypeName = "text"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New23)
                    Dim lrow_New24 As DatabaseSchemaRow = .NewRow
                    With lrow_New24
                        ' certification_fin takes St52. The St numbers rise by one for each column
                        ' that has a query, and they skip the two empty rows.
                        .FieldName = "certification_fin"
                        .SQLTypeName = "text"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = Global.St52
                    End With
                    .Rows.Add(lrow_New24)
                    Dim lrow_New25 As DatabaseSchemaRow = .NewRow
                    With lrow_New25
                        .FieldName = "certification_sct"
                        .SQLTypeName = "text"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = Global.St53
                    End With
                    .Rows.Add(lrow_New25)
                    Dim lrow_New26 As DatabaseSchemaRow = .NewRow
                    With lrow_New26
                        ' certification_cd is bigint, while the certification columns around it
                        ' are text, bit varying or timestamp.
                        .FieldName = "certification_cd"
                        .SQLTypeName = "bigint"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = Global.St54
                    End With
                    .Rows.Add(lrow_New26)
                    Dim lrow_New27 As DatabaseSchemaRow = .NewRow
                    With lrow_New27
                        ' content_qc is one of two smallint columns, together with
                        ' content_range_date.
                        .FieldName = "content_qc"
                        .SQLTypeName = "smallint"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New27)
                    Dim lrow_New28 As DatabaseSchemaRow = .NewRow
                    With lrow_New28
                        ' content_render_fin is bit varying and takes St55.
                        .FieldName = "content_render_fin"
                        .SQLTypeName = "bit varying"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = Global.St55
                    End With
                    .Rows.Add(lrow_New28)
                    Dim lrow_New29 As DatabaseSchemaRow = .NewRow
                    With lrow_New29
                        ' certification_user_all takes St56, continuing the run after content_qc
                        ' was skipped.
                        .FieldName = "certification_user_all"
                        .SQLTypeName = "bit varying"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = Global.St56
                    End With
                    .Rows.Add(lrow_New29)
                    Dim lrow_New30 As DatabaseSchemaRow = .NewRow
                    With lrow_New30
                        ' certification_date_fin is character varying, not a timestamp, and it has
                        ' no DefaultValue.
                        .FieldName = "certification_date_fin"
                        .SQLTypeName = "character varying"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = Global.St57
                    End With
                    .Rows.Add(lrow_New30)
                    Dim lrow_New31 As DatabaseSchemaRow = .NewRow
                    With lrow_New31
                        .FieldName = "certification_date_sct"
                        .SQLTypeName = "timestamp without time zone"
                        ' St23 is the DefaultValue shared by five columns: certification_date_sct,
                        ' render_auto, content_qc_date, certification_date_all and render_both_px.
                        ' Changing it changes the default of all five, including content_qc_date,
                        ' which is declared with time zone while the other four are without.
                        .DefaultValue = Global.St23
                        ' All five rows that use St23 as DefaultValue also set an InitializeQuery,
                        ' St58, St59, St61, St62 and St63. They are the only gen_docs rows that
                        ' set both.
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = Global.St58
                    End With
                    .Rows.Add(lrow_New31)
                    Dim lrow_New32 As DatabaseSchemaRow = .NewRow
                    With lrow_New32
                        ' render_auto repeats the St23 default and takes its own query, St59.
                        .FieldName = "render_auto"
                        .SQLTypeName = "timestamp without time zone"
                        .DefaultValue = Global.St23
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = Global.St59
                    End With
                    .Rows.Add(lrow_New32)
                    Dim lrow_New33 As DatabaseSchemaRow = .NewRow
                    With lrow_New33
                        ' content_range_date is smallint with no default, and it sits between two
                        ' St23 columns.
                        .FieldName = "content_range_date"
                        .SQLTypeName = "smallint"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = Global.St60
                    End With
                    .Rows.Add(lrow_New33)
                    Dim lrow_New34 As DatabaseSchemaRow = .NewRow
                    With lrow_New34
                        ' content_qc_date is the only column in all three builders declared
                        ' timestamp with time zone.
                        .FieldName = "content_qc_date"
                        .SQLTypeName = "timestamp with time zone"
                        .DefaultValue = Global.St23
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = Global.St61
                    End With
                    .Rows.Add(lrow_New34)
                    Dim lrow_New35 As DatabaseSchemaRow = .NewRow
                    With lrow_New35
                        ' certification_date_all at index 35 uses St23 and St62.
                        .FieldName = "certification_date_all"
                        .SQLTypeName = "timestamp without time zone"
                        .DefaultValue = Global.St23
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = Global.St62
                    End With
                    .Rows.Add(lrow_New35)
                    Dim lrow_New36 As DatabaseSchemaRow = .NewRow
                    With lrow_New36
                        ' render_both_px is the last row that uses St23.
                        .FieldName = "render_both_px"
                        .SQLTypeName = "timestamp without time zone"
                        .DefaultValue = Global.St23
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = Global.St63
                    End With
                    .Rows.Add(lrow_New36)
                    Dim lrow_New37 As DatabaseSchemaRow = .NewRow
                    With lrow_New37
                        ' render_error_date is bit varying and takes St64.
                        .FieldName = "render_error_date"
                        .SQLTypeName = "bit varying"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = Global.St64
                    End With
                    .Rows.Add(lrow_New37)
                    Dim lrow_New38 As DatabaseSchemaRow = .NewRow
                    With lrow_New38
                        ' The field name process_staus is used exactly as spelled. Any lookup by
                        ' FieldName must use the same spelling.
                        .FieldName = "process_staus"
                        .SQLTypeName = "character varying"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = Global.St65
                    End With
                    .Rows.Add(lrow_New38)
                    Dim lrow_New39 As DatabaseSchemaRow = .NewRow
                    With lrow_New39
                        ' path_xml and name_xml are the only gen_docs columns spelled varchar.
                        .FieldName = "path_xml"
                        .SQLTypeName = "varchar"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = Global.St66
                    End With
                    .Rows.Add(lrow_New39)
                    Dim lrow_New40 As DatabaseSchemaRow = .NewRow
                    With lrow_New40
                        ' name_xml is the last row, index 40, and it takes St67, the highest St
                        ' number used in this table.
                        .FieldName = "name_xml"
                        .SQLTypeName = "varchar"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = Global.St67
                    End With
                    ' After this Add, Rows.Count is 41. The With block ends next, and the table is
                    ' returned.
                    .Rows.Add(lrow_New40)
                End With
                ' Return is reached only when every row was added; the failure path is described
                ' at the Try above.
                Return pobj_Table
            Catch ex As Exception
                ' String.Format treats St97 as a composite format with ex.Message as argument {0}.
                ' A stray brace in St97 would throw FormatException from inside this Catch, and
                ' nothing here catches it.
                MessageBox.Show(String.Format(Global.St97, ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' Builds the t_publication layout with five columns and idpublication as the identity. A
        ''' failure takes the same path as in the gen_docs builder: a message box, then Nothing is
        ''' returned.
        ''' </summary>
        Private Function detGenChapterStruct() As DatabaseSchemaDataTable
            ' Each call builds a new table object, so changes a caller makes to the returned rows
            ' do not carry into the next call.
            Try
                ' The As New form used here and the = New form used by the other two builders both
                ' declare a DatabaseSchemaDataTable, with the TableName set before the With block
                ' runs.
                Dim pobj_Table As New DatabaseSchemaDataTable With {.TableName = "t_publication"}
                With pobj_Table
                    ' The blocks follow the same pattern as in gen_docs: set the row, close the
                    ' nested With, then Add it to the table.
                    Dim lrow_New As DatabaseSchemaRow = .NewRow
                    With lrow_New
                        ' idpublication is index 0 and the identity of t_publication.
                        .FieldName = "idpublication"
                        .SQLTypeName = "int"
                        .DefaultValue = String.Empty
                        ' idpublication is the only non-nullable column in t_publication.
                        .AllowNull = False
                        .IsIdentity = True
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New)
                    Dim lrow_New1 As DatabaseSchemaRow = .NewRow
                    With lrow_New1
                        ' idpub is int and is nullable like every column after the identity.
                        .FieldName = "idpub"
                        .SQLTypeName = "int"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        ' idpub is the only column in this table with an InitializeQuery.
                        .InitializeQuery = Global.St98
                    End With
                    ' idpub becomes index 1.
                    .Rows.Add(lrow_New1)
                    Dim lrow_New2 As DatabaseSchemaRow = .NewRow
                    With lrow_New2
                        ' idvolum is int with no default and no query.
                        .FieldName = "idvolum"
                        .SQLTypeName = "int"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New2)
                    Dim lrow_New3 As DatabaseSchemaRow = .NewRow
                    With lrow_New3
                        ' idsection is bigint and is the only t_publication column with a
                        ' non-empty DefaultValue.
                        .FieldName = "idsection"
                        .SQLTypeName = "bigint"
                        ' St105 is also the DefaultValue of the boolean datatable column in
                        ' gen_docs_tables, so one string is the default for a bigint here and a
                        ' boolean there, and editing it changes both.
                        .DefaultValue = Global.St105
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New3)
                    Dim lrow_New4 As DatabaseSchemaRow = .NewRow
                    With lrow_New4
                        ' idsection1 repeats the bigint type of idsection, but with an empty
                        ' default.
                        .FieldName = "idsection1"
                        .SQLTypeName = "bigint"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New4)
                End With
                ' On success, the returned table has five rows, indexes 0 to 4.
                Return pobj_Table
            Catch ex As Exception
                ' This message is built by plain concatenation, so St104 is not parsed for format
                ' braces the way St97 is.
                MessageBox.Show(Global.St104 + ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Builds the gen_docs_tables layout with four columns. Its identity column has the same
        ''' field name, idpublication, as the identity of t_publication, but the two rows are
        ''' defined separately, so changing one leaves the other as it is.
        ''' </summary>
        Private Function detGenDocTableStruct() As DatabaseSchemaDataTable
            ' Any failure while building this table leads to its own Catch, separate from the
            ' other two builders.
            Try

                ' gen_docs_tables declares four columns and no InitializeQuery at all.
                Dim pobj_Table = New DatabaseSchemaDataTable With {.TableName = "gen_docs_tables"}
                With pobj_Table
                    Dim lrow_New As DatabaseSchemaRow = .NewRow
                    With lrow_New
                        ' This identity row sits at index 0, as the identity does in the other two
                        ' builders.
                        .FieldName = "idpublication"
                        .SQLTypeName = "int"
                        .DefaultValue = String.Empty
                        .AllowNull = False
                        .IsIdentity = True
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New)
                    Dim lrow_New1 As DatabaseSchemaRow = .NewRow
                    With lrow_New1
                        ' type_doc here is json, while the gen_docs type_doc is integer.
                        .FieldName = "type_doc"
                        .SQLTypeName = "json"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New1)
                    Dim lrow_New2 As DatabaseSchemaRow = .NewRow
                    With lrow_New2
                        ' tb_json is declared int, and the type string is taken as written.
                        .FieldName = "tb_json"
                        .SQLTypeName = "int"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New2)
                    Dim lrow_New3 As DatabaseSchemaRow = .NewRow
                    With lrow_New3
                        ' datatable is the last column, at index 3, and the only one here with a
                        ' non-empty default.
                        .FieldName = "datatable"
                        .SQLTypeName = "boolean"
                        ' This shares St105 with idsection in t_publication, as noted there.
                        .DefaultValue = Global.St105
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(lrow_New3)
                End With
                ' On success, the table returns four rows. On failure, the message box is shown
                ' instead.
                Return pobj_Table
            Catch ex As Exception
                ' This is concatenated like the t_publication message, and on this path the method
                ' returns Nothing.
                MessageBox.Show(Global.St106 + ex.Message)
            End Try
        End Function
    End Class
End Namespace
