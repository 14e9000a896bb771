' Builds in-memory schema descriptions for four eBook-module tables: chapter revisions,
' user-to-eBook links, eBook-to-chapter links and user group memberships. Each private function
' creates a DatabaseSchemaDataTable and sets its TableName. It then adds one DatabaseSchemaRow per
' column, carrying a column name, a type label, a default, nullability, an identity flag and an
' initialization query. The functions share no state, can be called in any order and return a new
' table on every call. Any exception inside a function is shown to the user in a message box,
' after which that function returns Nothing instead of a partial table.
Imports System.Windows.Forms
Imports LORVAVEX.PROCNASA.Data.GeneralTables

Namespace eBook

    Partial Public Class CLS_EBOOKSTRUCT

        ''' <summary>
        ''' Describes TBL_CHAPTER_REVISIONS. The result is Nothing if any step fails, so a caller
        ''' has to check for Nothing before reading its Rows.
        ''' </summary>
        Private Function TABLA_TBL_CHAPTER_REVISIONS() As DatabaseSchemaDataTable
            ' Wraps the whole build so a failure at any column drops to the handler below. The
            ' return value is only assigned at the very end, so an exception at any earlier step
            ' leaves it as Nothing.
            Try
                ' A new table is created on each call, so two calls never share rows and changing
                ' a returned table does not affect later calls.
                Dim lObjTable As New DatabaseSchemaDataTable
                With lObjTable
                    .TableName = "TBL_CHAPTER_REVISIONS"
                    ' NewRow only creates a row with the table's layout; the row stays detached
                    ' until Rows.Add attaches it, and that Add is what places it in the table and
                    ' fixes its position in row order.
                    Dim NewRow As DatabaseSchemaRow = .NewRow
                    With NewRow
                        ' The first column is the key and is the only one in this table with
                        ' AllowNull False. Unlike the first column of the other three tables, its
                        ' IsIdentity stays False, so the schema does not mark it as an identity
                        ' column.
                        .FieldName = "CHAPTER_REVISION_ID"
                        .SQLTypeName = "NUMBER"
                        .DefaultValue = String.Empty
                        .AllowNull = False
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow)
                    ' Each following column gets its own variable and its own NewRow call. Row
                    ' order in the table follows the order of the Add calls, so
                    ' CHAPTER_REVISION_ID comes first, then REVISION_DATETIME, CHAPTER_ID and so
                    ' on.
                    Dim NewRow_1 As DatabaseSchemaRow = .NewRow
                    With NewRow_1
                        ' The revision and approval timestamps are typed STRING here, while
                        ' TBL_USERS_EBOOKS uses DATE for START_DATE and END_DATE, so values in
                        ' these columns are held as text rather than as dates.
                        .FieldName = "REVISION_DATETIME"
                        .SQLTypeName = "STRING"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow_1)
                    Dim NewRow_2 As DatabaseSchemaRow = .NewRow
                    With NewRow_2
                        ' CHAPTER_ID has the same STRING type as the CHAPTER_ID column of
                        ' TBL_EBOOKS_CHAPTERS, so values can be compared between the two tables
                        ' without conversion.
                        .FieldName = "CHAPTER_ID"
                        .SQLTypeName = "STRING"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow_2)
                    Dim NewRow_3 As DatabaseSchemaRow = .NewRow
                    With NewRow_3
                        .FieldName = "VERSION_CODE"
                        .SQLTypeName = "STRING"
                        ' VERSION_CODE is the only named column in this table whose DefaultValue
                        ' is not String.Empty; it starts at the literal 1.0.
                        .DefaultValue = "1.0"
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow_3)
                    Dim NewRow_4 As DatabaseSchemaRow = .NewRow
                    With NewRow_4
                        .FieldName = "REVISION_TYPE_ID"
                        .SQLTypeName = "STRING"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow_4)
                    Dim NewRow_5 As DatabaseSchemaRow = .NewRow
                    With NewRow_5
                        ' PREPARED_BY_ID, REVIEWED_BY_ID and APPROVED_BY_ID are all nullable text
                        ' columns, so the schema allows a revision row that has no reviewer or
                        ' approver yet.
                        .FieldName = "PREPARED_BY_ID"
                        .SQLTypeName = "STRING"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow_5)
                    Dim NewRow_6 As DatabaseSchemaRow = .NewRow
                    With NewRow_6
                        .FieldName = "REVIEWED_BY_ID"
                        .SQLTypeName = "STRING"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow_6)
                    Dim NewRow_7 As DatabaseSchemaRow = .NewRow
                    With NewRow_7
                        .FieldName = "APPROVED_DATETIME"
                        .SQLTypeName = "STRING"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow_7)
                    Dim NewRow_8 As DatabaseSchemaRow = .NewRow
                    With NewRow_8
                        .FieldName = "APPROVED_BY_ID"
                        .SQLTypeName = "STRING"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow_8)
                    ' The first variable is reused from here on. Reassigning it to a fresh NewRow
                    ' does not touch the key row already added, because Rows holds that row and
                    ' the variable only pointed at it.
                    NewRow = .NewRow
                    With NewRow
                        .FieldName = "OBSERVATIONS"
                        .SQLTypeName = "STRING"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow)
                    NewRow = .NewRow
                    With NewRow
                        ' The three PUBLISH_IN_THE_ columns have the same shape: nullable STRING
                        ' with String.Empty as default. Each can therefore be set or left null
                        ' independently in any row.
                        .FieldName = "PUBLISH_IN_THE_STORE"
                        .SQLTypeName = "STRING"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow)
                    NewRow = .NewRow
                    With NewRow
                        .FieldName = "PUBLISH_IN_THE_TAREAS"
                        .SQLTypeName = "STRING"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow)
                    NewRow = .NewRow
                    With NewRow
                        .FieldName = "PUBLISH_IN_THE_TRAM"
                        .SQLTypeName = "STRING"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow)
                    NewRow = .NewRow
                    With NewRow
                        .FieldName = "CODE_CONTROL"
                        .SQLTypeName = "STRING"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow)
                    NewRow = .NewRow
                    With NewRow
                        .FieldName = ""
                        .SQLTypeName = "STRING"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow)
                    ' Assigning to the function name sets the return value. This is the last
                    ' statement in the Try, so a caller only receives a table that got through
                    ' every Add.
                    TABLA_TBL_CHAPTER_REVISIONS = lObjTable
                End With
            Catch ex As Exception
                ' Reports the failure to the user instead of rethrowing; the message names the
                ' table so the source of the error is visible. Execution then leaves the function
                ' with the return value still Nothing.
                MessageBox.Show("Ocurrió un error al crear la tabla TBL_CHAPTER_REVISIONS ===> " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Describes TBL_USERS_EBOOKS: an identity key, a USER_ID and a START_DATE and END_DATE
        ''' pair. It follows the same build pattern and failure behaviour as the chapter-revision
        ''' table.
        ''' </summary>
        Private Function TABLA_TBL_USERS_EBOOKS() As DatabaseSchemaDataTable
            Try
                Dim lObjTable As New DatabaseSchemaDataTable
                With lObjTable
                    .TableName = "TBL_USERS_EBOOKS"
                    Dim NewRow As DatabaseSchemaRow = .NewRow
                    With NewRow
                        .FieldName = "USERS_EBOOKS_ID"
                        .SQLTypeName = "NUMBER"
                        .DefaultValue = String.Empty
                        .AllowNull = False
                        ' The key is flagged IsIdentity True with AllowNull False, so the schema
                        ' marks it as an identity column, unlike CHAPTER_REVISION_ID in
                        ' TBL_CHAPTER_REVISIONS.
                        .IsIdentity = True
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow)
                    Dim NewRow_1 As DatabaseSchemaRow = .NewRow
                    With NewRow_1
                        .FieldName = "USER_ID"
                        .SQLTypeName = "STRING"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow_1)
                    Dim NewRow_2 As DatabaseSchemaRow = .NewRow
                    With NewRow_2
                        ' START_DATE and END_DATE are the only DATE columns in this table and both
                        ' are nullable, so the schema allows a row with either date left empty.
                        .FieldName = "START_DATE"
                        .SQLTypeName = "DATE"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow_2)
                    Dim NewRow_3 As DatabaseSchemaRow = .NewRow
                    With NewRow_3
                        .FieldName = ""
                        .SQLTypeName = ""
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow_3)
                    Dim NewRow_4 As DatabaseSchemaRow = .NewRow
                    With NewRow_4
                        .FieldName = ""
                        .SQLTypeName = ""
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow_4)
                    NewRow = .NewRow
                    With NewRow
                        .FieldName = ""
                        .SQLTypeName = "STRING"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow)
                    NewRow = .NewRow
                    With NewRow
                        ' END_DATE is added last, so it is the final row of this table and sits
                        ' after every other column in row order.
                        .FieldName = "END_DATE"
                        .SQLTypeName = "DATE"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow)
                    TABLA_TBL_USERS_EBOOKS = lObjTable
                End With
            Catch ex As Exception
                MessageBox.Show("Ocurrió un error al crear la tabla TBL_USERS_EBOOKS ===> " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Describes TBL_EBOOKS_CHAPTERS, holding EBOOK_ID and CHAPTER_ID pairs plus a
        ''' CHAPTER_REVISION_ID typed NUMBER, the same type as the key of TBL_CHAPTER_REVISIONS.
        ''' </summary>
        Private Function TABLA_TBL_EBOOKS_CHAPTERS() As DatabaseSchemaDataTable
            Try
                Dim lObjTable As New DatabaseSchemaDataTable
                With lObjTable
                    .TableName = "TBL_EBOOKS_CHAPTERS"
                    Dim NewRow As DatabaseSchemaRow = .NewRow
                    With NewRow
                        ' The key here is named NEW_ID rather than after the table. Like the other
                        ' identity keys in this class it is non-nullable and flagged IsIdentity
                        ' True.
                        .FieldName = "NEW_ID"
                        .SQLTypeName = "NUMBER"
                        .DefaultValue = String.Empty
                        .AllowNull = False
                        .IsIdentity = True
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow)
                    Dim NewRow_1 As DatabaseSchemaRow = .NewRow
                    With NewRow_1
                        ' EBOOK_ID and CHAPTER_ID are both nullable STRING columns, so the schema
                        ' itself does not force a row to carry both values.
                        .FieldName = "EBOOK_ID"
                        .SQLTypeName = "STRING"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow_1)
                    Dim NewRow_2 As DatabaseSchemaRow = .NewRow
                    With NewRow_2
                        .FieldName = "CHAPTER_ID"
                        .SQLTypeName = "STRING"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow_2)
                    Dim NewRow_3 As DatabaseSchemaRow = .NewRow
                    With NewRow_3
                        .FieldName = ""
                        .SQLTypeName = ""
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow_3)
                    Dim NewRow_4 As DatabaseSchemaRow = .NewRow
                    With NewRow_4
                        .FieldName = ""
                        .SQLTypeName = ""
                        .DefaultValue = "1.0"
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow_4)
                    Dim NewRow_5 As DatabaseSchemaRow = .NewRow
                    With NewRow_5
                        .FieldName = ""
                        .SQLTypeName = ""
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow_5)
                    NewRow = .NewRow
                    With NewRow
                        .FieldName = ""
                        .SQLTypeName = ""
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow)
                    NewRow = .NewRow
                    With NewRow
                        ' CHAPTER_REVISION_ID is nullable here even though it is the non-null key
                        ' of TBL_CHAPTER_REVISIONS, so a row in this table can exist without a
                        ' revision value. It is the last row added.
                        .FieldName = "CHAPTER_REVISION_ID"
                        .SQLTypeName = "NUMBER"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow)
                    TABLA_TBL_EBOOKS_CHAPTERS = lObjTable
                End With
            Catch ex As Exception
                MessageBox.Show("Ocurrió un error al crear la tabla TBL_EBOOKS_CHAPTERS ===> " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Describes TBL_GROUPS_OF_USERS. Its GROUP_ID and USER_ID are NUMBER columns, and the
        ''' table ends with an IS_ADMINISTRATOR text column.
        ''' </summary>
        Private Function TABLA_TBL_GROUPS_OF_USERS() As DatabaseSchemaDataTable
            Try
                Dim lObjTable As New DatabaseSchemaDataTable
                With lObjTable
                    .TableName = "TBL_GROUPS_OF_USERS"
                    Dim NewRow As DatabaseSchemaRow = .NewRow
                    With NewRow
                        .FieldName = "GROUP_USERS_ID"
                        .SQLTypeName = "NUMBER"
                        .DefaultValue = String.Empty
                        ' The key is identity and non-nullable, matching the key pattern of
                        ' TBL_USERS_EBOOKS and TBL_EBOOKS_CHAPTERS.
                        .AllowNull = False
                        .IsIdentity = True
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow)
                    Dim NewRow_1 As DatabaseSchemaRow = .NewRow
                    With NewRow_1
                        ' GROUP_ID and USER_ID are both nullable, so the schema does not require a
                        ' row to name both a group and a user.
                        .FieldName = "GROUP_ID"
                        .SQLTypeName = "NUMBER"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow_1)
                    Dim NewRow_2 As DatabaseSchemaRow = .NewRow
                    With NewRow_2
                        .FieldName = "USER_ID"
                        .SQLTypeName = "NUMBER"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow_2)
                    Dim NewRow_3 As DatabaseSchemaRow = .NewRow
                    With NewRow_3
                        .FieldName = ""
                        .SQLTypeName = "DATE"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow_3)
                    Dim NewRow_4 As DatabaseSchemaRow = .NewRow
                    With NewRow_4
                        .FieldName = ""
                        .SQLTypeName = ""
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow_4)
                    Dim NewRow_5 As DatabaseSchemaRow = .NewRow
                    With NewRow_5
                        .FieldName = ""
                        .SQLTypeName = ""
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow_5)
                    Dim NewRow_6 As DatabaseSchemaRow = .NewRow
                    With NewRow_6
                        .FieldName = ""
                        .SQLTypeName = "DATE"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow_6)
                    Dim NewRow_7 As DatabaseSchemaRow = .NewRow
                    With NewRow_7
                        .FieldName = ""
                        .SQLTypeName = "STRING"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow_7)
                    NewRow = .NewRow
                    With NewRow
                        .FieldName = ""
                        .SQLTypeName = "STRING"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow)
                    NewRow = .NewRow
                    With NewRow
                        ' IS_ADMINISTRATOR is typed STRING rather than as a boolean, so its value
                        ' is stored as text and any reader has to compare it as a string.
                        .FieldName = "IS_ADMINISTRATOR"
                        .SQLTypeName = "STRING"
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(NewRow)
                    ' This is the last step; reaching it means every column row was attached, so
                    ' the caller receives the complete table.
                    TABLA_TBL_GROUPS_OF_USERS = lObjTable
                End With
            Catch ex As Exception
                ' As in the other builders, the user sees the table name with the exception text,
                ' and the caller continues with a Nothing result.
                MessageBox.Show("Ocurrió un error al crear la tabla TBL_GROUPS_OF_USERS ===> " & ex.Message)
            End Try
        End Function

    End Class

End Namespace
