' Builds in-memory column descriptions for five database tables, each as a
' GeneralTables.DatabaseSchemaDataTable whose rows each describe one column through FieldName,
' SQLTypeName, DefaultValue, AllowNull, IsIdentity and InitializeQuery. Every builder follows the
' same pattern: create the table with its TableName, get a row from NewRow, fill it, attach it
' with Rows.Add, and repeat for the next column. Row order inside each table therefore matches the
' order of the Add calls. The builders share no fields and can be called in any order, each
' returning a new table per call. On any exception they show a message box and return Nothing, so
' a caller has to check for Nothing before using the result.
Imports LORVAVEX.PROCNASA.Cryptography
Imports LORVAVEX.PROCNASA.Data
Imports LORVAVEX.PROCNASA.Data.SQL
Imports LORVAVEX.PROCNASA.LANGUAGES


Namespace eBook
    Partial Public Class CLS_EBOOKSTRUCT

        ''' <summary>
        ''' Returns a twelve-row schema table. Only the first row is an identity, and only that row
        ''' disallows nulls. All twelve rows leave DefaultValue and InitializeQuery as String.Empty.
        ''' </summary>
        Private Function MISC_SCHEMA() As GeneralTables.DatabaseSchemaDataTable

            ' Starts as Nothing and is only handed back as the return value at the end of the Try
            ' block, so a failure part way through never returns a half-filled table.
            Dim MISC_TABLE As GeneralTables.DatabaseSchemaDataTable = Nothing
            Try
                ' The object initializer sets TableName on the new table before any row is
                ' created, so every row built below belongs to a table that is already named.
                MISC_TABLE = New GeneralTables.DatabaseSchemaDataTable With {
                    .TableName = n.a(396769746)
                }
                ' The With blocks nest. Inside the inner With, a leading dot means the row being
                ' filled. Outside it, .NewRow and .Rows mean this table.
                With MISC_TABLE
                    ' NewRow returns a row shaped to the table's columns but not yet part of it.
                    ' Nothing is stored until Rows.Add, so a row that is filled but never added is
                    ' dropped without any error.
                    Dim EACH_SCHEMA As GeneralTables.DatabaseSchemaRow = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396772257)
                        .SQLTypeName = n.a(396772264)
                        .DefaultValue = String.Empty
                        ' AllowNull False together with IsIdentity True appears only on this first
                        ' row of the table. Every later row is nullable and not an identity.
                        .AllowNull = False
                        .IsIdentity = True
                        .InitializeQuery = String.Empty
                    End With
                    ' Attaches the filled row. Skipping this call would leave the field out of the
                    ' schema while the code still runs.
                    .Rows.Add(EACH_SCHEMA)

                    ' Reassigning EACH_SCHEMA does not alter the row already added, because each
                    ' NewRow call returns a separate row object and the variable only points at
                    ' the one being filled.
                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396760646)
                        ' Uses the same SQL type key as the identity row above, and so does the
                        ' next row, so the three leading fields share one type.
                        .SQLTypeName = n.a(396772264)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396768141)
                        .SQLTypeName = n.a(396772264)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396769881)
                        ' This type key is used again by the seventh row, so changing it here
                        ' leaves that other field unchanged.
                        .SQLTypeName = n.a(396760308)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396760503)
                        .SQLTypeName = n.a(396773034)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396769870)
                        .SQLTypeName = n.a(396773007)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396769725)
                        .SQLTypeName = n.a(396760308)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396769683)
                        ' This row and the next three share one type key. Changing the type of one
                        ' of them means editing that row alone, because each row carries its own
                        ' copy of the key.
                        .SQLTypeName = n.a(396773943)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396763492)
                        .SQLTypeName = n.a(396773943)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396769693)
                        .SQLTypeName = n.a(396773943)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396769738)
                        .SQLTypeName = n.a(396773943)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396769588)
                        ' The last field uses the same type key as the last field of
                        ' USERLOG_SCHEMA.
                        .SQLTypeName = n.a(396771395)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)
                End With

                ' Assigning to the function name sets the return value. This is reached only when
                ' all twelve rows were added without an exception.
                MISC_SCHEMA = MISC_TABLE
            Catch ex As Exception
                ' On failure the error text is shown and not rethrown. The return value stays
                ' Nothing, and any partly built table is discarded.
                MessageBox.Show(n.a(396769574) & ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' Returns a four-row schema table whose first row is a non-null identity. The other three
        ''' rows are nullable, and every DefaultValue and InitializeQuery is empty.
        ''' </summary>
        Private Function SESSION_SCHEMA() As GeneralTables.DatabaseSchemaDataTable

            Dim SESSION_TABLE As GeneralTables.DatabaseSchemaDataTable = Nothing
            Try
                SESSION_TABLE = New GeneralTables.DatabaseSchemaDataTable With {
                    .TableName = n.a(396769545)
                }
                With SESSION_TABLE
                    Dim EACH_SCHEMA As GeneralTables.DatabaseSchemaRow = .NewRow
                    With EACH_SCHEMA
                        ' This field-name key is also the first field of ROUTES_SCHEMA, where the
                        ' same field is required but not flagged as an identity.
                        .FieldName = n.a(396769660)
                        .SQLTypeName = n.a(396772264)
                        .DefaultValue = String.Empty
                        .AllowNull = False
                        .IsIdentity = True
                        .InitializeQuery = String.Empty
                    End With
                    ' Adds the identity row first, so it leads the row order, as it does in
                    ' MISC_SCHEMA and USERS_SCHEMA.
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396776918)
                        .SQLTypeName = n.a(396773007)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396769619)
                        .SQLTypeName = n.a(396769606)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396776762)
                        .SQLTypeName = n.a(396772129)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)
                End With

                ' Set only after all four rows are in. An exception before this point leaves the
                ' result Nothing.
                SESSION_SCHEMA = SESSION_TABLE
            Catch ex As Exception
                ' Reports the failure with this builder's own message key prefixed to the
                ' exception text, and then falls through to return Nothing.
                MessageBox.Show(n.a(396769467) & ex.Message)
            End Try
        End Function


        ''' <summary>
        ''' Returns a three-row schema table. Its first row has AllowNull False with IsIdentity
        ''' False, unlike the first rows of MISC_SCHEMA, SESSION_SCHEMA and USERS_SCHEMA, where
        ''' IsIdentity is True.
        ''' </summary>
        Private Function ROUTES_SCHEMA() As GeneralTables.DatabaseSchemaDataTable

            ' Stays Nothing unless construction and all three Rows.Add calls succeed.
            Dim ROUTES_TABLE As GeneralTables.DatabaseSchemaDataTable = Nothing

            Try

                ROUTES_TABLE = New GeneralTables.DatabaseSchemaDataTable With {
                    .TableName = n.a(396769434)
                }
                With ROUTES_TABLE
                    Dim EACH_SCHEMA As GeneralTables.DatabaseSchemaRow = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396769660)
                        .SQLTypeName = n.a(396772264)
                        .DefaultValue = String.Empty
                        .AllowNull = False
                        ' IsIdentity stays False even though nulls are refused. This field shares
                        ' its name key and type key with the identity row of SESSION_SCHEMA, but
                        ' here it is flagged only as required.
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        ' The remaining two rows are nullable, each with its own type key, and
                        ' both leave DefaultValue and InitializeQuery empty.
                        .FieldName = n.a(396778484)
                        .SQLTypeName = n.a(396773034)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396769421)
                        .SQLTypeName = n.a(396773280)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)
                End With

                ' Hands back the three-row table only when no exception occurred.
                ROUTES_SCHEMA = ROUTES_TABLE
            Catch ex As Exception
                ' Errors are only displayed. The caller sees Nothing and gets no exception.
                MessageBox.Show(n.a(396769533) & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Returns a fourteen-row schema table. The first two rows disallow nulls, and only the
        ''' first is an identity. Rows three to fourteen are nullable with empty defaults and
        ''' initialize queries.
        ''' </summary>
        Private Function USERS_SCHEMA() As GeneralTables.DatabaseSchemaDataTable

            Dim USERS_TABLE As GeneralTables.DatabaseSchemaDataTable = Nothing
            Try
                USERS_TABLE = New GeneralTables.DatabaseSchemaDataTable With {
                    .TableName = n.a(396769500)
                }
                With USERS_TABLE
                    Dim EACH_SCHEMA As GeneralTables.DatabaseSchemaRow = .NewRow
                    With EACH_SCHEMA
                        ' Shares its field-name key and type key with the identity row of
                        ' MISC_SCHEMA.
                        .FieldName = n.a(396772257)
                        .SQLTypeName = n.a(396772264)
                        .DefaultValue = String.Empty
                        .AllowNull = False
                        .IsIdentity = True
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396769334)
                        .SQLTypeName = n.a(396772264)
                        .DefaultValue = String.Empty
                        ' This second required row is not an identity, so it needs a value on
                        ' every stored row. It uses the same type key as the identity row above.
                        .AllowNull = False
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396769316)
                        ' A single row with this type key sits between the required pair and the
                        ' run of six rows that follows.
                        .SQLTypeName = n.a(396773943)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396769301)
                        ' This row and the next five share one type key. The five rows after them
                        ' share a different key, giving a 1 + 6 + 5 split across the twelve
                        ' nullable rows.
                        .SQLTypeName = n.a(396774755)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396769280)
                        .SQLTypeName = n.a(396774755)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396769395)
                        .SQLTypeName = n.a(396774755)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396769406)
                        .SQLTypeName = n.a(396774755)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396769362)
                        .SQLTypeName = n.a(396774755)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396769350)
                        .SQLTypeName = n.a(396774755)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396771258)
                        ' First of five consecutive rows sharing this type key, which runs through
                        ' to the last row of the table.
                        .SQLTypeName = n.a(396777134)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396771245)
                        .SQLTypeName = n.a(396777134)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396771207)
                        .SQLTypeName = n.a(396777134)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396771321)
                        .SQLTypeName = n.a(396777134)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396771283)
                        .SQLTypeName = n.a(396777134)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)
                End With

                ' Returned only after all fourteen rows are added. Any exception before this point
                ' leaves the result Nothing.
                USERS_SCHEMA = USERS_TABLE
            Catch ex As Exception
                ' Shows the error text from this key followed by the exception message. The same
                ' key is used by USERLOG_SCHEMA.
                MessageBox.Show(n.a(396771268) & ex.Message)
            End Try
        End Function


        ''' <summary>
        ''' Returns a six-row schema table whose first row is required but not an identity. Its
        ''' third and fourth rows are the only rows in this file that take DefaultValue and
        ''' InitializeQuery from n.a keys instead of String.Empty.
        ''' </summary>
        Private Function USERLOG_SCHEMA() As GeneralTables.DatabaseSchemaDataTable

            ' Stays Nothing if anything below throws, so the caller gets Nothing rather than a
            ' partial table.
            Dim LOG_TABLE As GeneralTables.DatabaseSchemaDataTable = Nothing
            Try
                LOG_TABLE = New GeneralTables.DatabaseSchemaDataTable With {
                    .TableName = n.a(396771114)
                }
                With LOG_TABLE
                    Dim EACH_SCHEMA As GeneralTables.DatabaseSchemaRow = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396777880)
                        .SQLTypeName = n.a(396773034)
                        .DefaultValue = String.Empty
                        ' Required without identity, the same flag pair as the first row of
                        ' ROUTES_SCHEMA, and it uses the same type key as that table's second row.
                        .AllowNull = False
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396771103)
                        ' This type key is used again by the fifth row of this table.
                        .SQLTypeName = n.a(396772741)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396771087)
                        .SQLTypeName = n.a(396773007)
                        ' Sets a default value and an initialize query together, each from its own
                        ' key. Consumers of this row receive both values for this field, and only
                        ' this row and the next one carry them.
                        .DefaultValue = n.a(396774771)
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = n.a(396771196)
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396770997)
                        .SQLTypeName = n.a(396772223)
                        ' The second row with both a default value and an initialize query. Its
                        ' type key appears nowhere else in this file.
                        .DefaultValue = n.a(396776409)
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = n.a(396770982)
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396771059)
                        ' Shares its type key with the second row of this table, and like it is
                        ' nullable with no default.
                        .SQLTypeName = n.a(396772741)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)

                    EACH_SCHEMA = .NewRow
                    With EACH_SCHEMA
                        .FieldName = n.a(396761224)
                        ' The last field uses the same type key as the last field of MISC_SCHEMA.
                        .SQLTypeName = n.a(396771395)
                        .DefaultValue = String.Empty
                        .AllowNull = True
                        .IsIdentity = False
                        .InitializeQuery = String.Empty
                    End With
                    .Rows.Add(EACH_SCHEMA)
                End With

                ' Assigned only when all six rows were added, so a caller never receives a table
                ' missing some rows.
                USERLOG_SCHEMA = LOG_TABLE
            Catch ex As Exception
                ' Uses the same message key as USERS_SCHEMA, so the displayed text alone does not
                ' identify which of the two builders raised it. The return value stays Nothing.
                MessageBox.Show(n.a(396771268) & ex.Message)
            End Try

        End Function


    End Class
End Namespace
