Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports System.Windows.Forms

Namespace eBook

    ''' <summary>
    ''' Shared helpers for key filtering, text cleanup, SQL quoting and book-table maintenance.
    ''' Every query below runs against CONFIG.CONN_STRING_BOOK, and inicializaConfig is the routine
    ''' here that fills that field. Most routines catch their own exceptions and report them in a
    ''' MessageBox instead of rethrowing them, so callers see only the return value or nothing.
    ''' </summary>
    Public Module ModFunciones
        ''' <summary>
        ''' Keypress filter that returns the key code to accept the key, or 0 to reject it. A digit
        ''' passes the InStr test, for example "5" (53) returns 53. Any other key starts out as 0,
        ''' and the Select then overrides the result for backspace, Enter and the decimal point.
        ''' texto is the text before the key is added, and it is consulted only for code 46.
        ''' </summary>
        Function SoloNumeros(ByVal Keyascii As Short, ByVal texto As String) As Short

            If InStr("1234567890", Chr(Keyascii)) = 0 Then
                SoloNumeros = 0
            Else
                SoloNumeros = Keyascii
            End If

            ' This runs after the digit test, so these cases win over its result.
            Select Case Keyascii
                Case 8
                    SoloNumeros = Keyascii
                Case 13      '  ENTER
                    SoloNumeros = Keyascii
                Case 46  ' Punto decimal
                    ' Allows at most one point. With texto "12.5", key 46 stays 0. With "12", it
                    ' returns 46. When texto is Nothing, InStr gives 0, so the point is accepted.
                    If InStr(texto, ".") = 0 Then SoloNumeros = Keyascii
            End Select
        End Function
        ''' <summary>
        ''' Keeps only digits, spaces, unaccented ASCII letters and Ñ/ñ from the trimmed text, in
        ''' their original order. Everything else is dropped, including accented vowels and
        ''' punctuation. For example, "  José-01 " gives "Jos01". texto must not be Nothing, because
        ''' Trim is called on it directly.
        ''' </summary>
        Function CaracteresPermitidos(ByVal texto As String) As String
            ' The {0} placeholder becomes a single space, so inner spaces survive. Leading and
            ' trailing spaces are already gone after Trim.
            Dim validos As String = String.Format("01234567890{0} ÑQWERTYUIOPASDFGHJKLZXCVBNMñqwertyuiopasdfghjklzxcvbnm", Space(1))
            Dim textovalido As String = String.Empty
            For i As Integer = 1 To texto.Trim.Length()
                ' InStr returns a 1-based position, and any nonzero position counts as True here.
                If InStr(validos, Mid(texto.Trim, i, 1)) Then
                    textovalido += Mid(texto.Trim, i, 1)
                End If
            Next
            Return (textovalido)
        End Function
        ''' <summary>
        ''' Compares FieldName with each ReservedNames entry after trimming both and upper-casing
        ''' both, and returns True on the first match. If an exception occurs, the Catch shows it
        ''' and the function ends without a Return, so the caller gets the Boolean default, False.
        ''' </summary>
        Public Function isReservedName(ByVal FieldName As String) As Boolean

            Try
                For Each cad As String In ReservedNames
                    If cad.Trim.ToUpper = FieldName.Trim.ToUpper Then
                        Return True
                    End If
                Next

                Return False
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show("Error:" & ex.TargetSite.Name & vbCrLf & ex.Message, LORVAVEX.PROCNASA.GLOBAL.CONFIG.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            End Try

        End Function
        ''' <summary>
        ''' Doubles every single quote so the value can sit between quotes in an SQL literal.
        ''' Nothing in gives Nothing out. Trace for "O'Neil": the quote is found at 1, and inserting
        ''' there gives "O''Neil". p then jumps to 3, past both quotes, so the inserted quote is
        ''' never found again and the loop ends.
        ''' </summary>
        Function sqlEscape(ByVal s As String) As String
            Dim p As Integer = 0
            Dim ret As String = Nothing
            If (Not s Is Nothing) Then
                ret = s
                p = ret.IndexOf("'", p)
                Do While p >= 0
                    ret = ret.Insert(p, "'")
                    p = p + 2
                    p = ret.IndexOf("'", p)
                Loop
            End If
            Return ret
        End Function
        Private Sub ExecuteWithAccount(ByVal sql As String, ByVal account As Object)
            Using cn As New SqlConnection(CONFIG.CONN_STRING_BOOK)
                cn.Open()
                Using cm As New SqlCommand(sql, cn)
                    cm.Parameters.AddWithValue("@Account", account)
                    cm.ExecuteNonQuery()
                End Using
            End Using
        End Sub
        ''' <summary>
        ''' Counts sysobjects rows with this name and type 'U', which are user tables, and returns
        ''' True when the count is above zero. On an error the message box is shown and the default
        ''' False comes back, so False covers both a missing table and a failed query.
        ''' </summary>
        Function chkifTableExists(ByVal table_name As String) As Boolean

            Try

                If CInt(SqlHelper.ExecuteScalar("select count(*) from sysobjects  where name = '" & sqlEscape(table_name) & "' and type='U'", CONFIG.CONN_STRING_BOOK)) > 0 Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show("Error:" & ex.TargetSite.Name & vbCrLf & ex.Message, LORVAVEX.PROCNASA.GLOBAL.CONFIG.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            End Try

        End Function
        ''' <summary>
        ''' Runs a fixed sequence of statements on table_name and returns True only when all of them
        ''' complete. A failure at any step shows a message and returns False, and the statements
        ''' already executed stay applied. The select built from sqlstatement runs on oConexion
        ''' through cmd. That same cmd and open connection are reused later for the CVE_DOC update,
        ''' so the inner Try must come before that step.
        ''' </summary>
        Function reconstructEnc(ByVal sqlstatement As String, ByVal table_name As String, Book As CLS_BLOQUE) As Boolean
            Dim SQL As String
            Dim dt As New DataTable
            Dim cmd As SqlCommand
            Dim oConexion As SqlConnection

            Try

                ' table_name is inserted as an identifier exactly as given. The Account filter
                ' compares against the escaped text of table_name itself.
                SQL = "Delete from " & table_name & " Where Account = '" & sqlEscape(table_name) & "'"
                SqlHelper.ExecuteNonQuery(SQL, CONFIG.CONN_STRING_BOOK)

                ' Splits the upper-cased statement at the first "FROM", even one inside a longer
                ' word. Example: "select a, b from T where x=1" has FROM at 13. That gives "SELECT
                ' A, B  From tbl where Account in (select Account FROM T WHERE X=1)". Without
                ' FROM, InStr is 0 and Mid gets a length of -1, which throws. Literal values in
                ' sqlstatement are upper-cased too.
                SQL = Mid(sqlstatement.Trim.ToUpper, 1, InStr(sqlstatement.Trim.ToUpper, "FROM") - 1) & " From " & table_name & " where Account in (select Account " & Mid(sqlstatement.Trim.ToUpper, InStr(sqlstatement.Trim.ToUpper, "FROM")) & ")"

                dt.Clear()

                ' A failure in this block shows its own message and returns False. Finally still
                ' closes whatever connection was opened.
                Try
                    oConexion = New SqlConnection(CONFIG.CONN_STRING_BOOK)
                    oConexion.Open()

                    cmd = New SqlCommand
                    cmd.Connection = oConexion
                    ' The 999-second timeout also applies to the later CVE_DOC update, because it
                    ' reuses this cmd.
                    cmd.CommandTimeout = 999
                    cmd.CommandText = SQL
                    Dim da As New SqlDataAdapter(cmd)
                    da.Fill(dt)
                Catch ex As Exception
                    MessageBox.Show("mínimo cantidad:" & ex.Message, LORVAVEX.PROCNASA.GLOBAL.CONFIG.AppName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End Try

                SQL = "select * from " & table_name & " "

                ' dt is replaced with the whole current contents of table_name, and only row 0 of
                ' it is read below.
                dt = SqlHelper.ExecuteDatatable(SQL, CONFIG.CONN_STRING_BOOK)

                If Not dt Is Nothing Then

                    If dt.Rows.Count > 0 Then
                        ' The Account value of the first row drives the four parameterized
                        ' statements. Each statement commits on its own connection.
                        Dim accountValue As Object = dt.Rows(0)("Account")

                        ' Trace with Accounts {5,7} and row 0 = 5: the delete leaves {7}. The
                        ' insert adds 5, giving {7,5}, because 5<>0. The update sets every row,
                        ' giving {5,5}. The final insert gives {5,5,5}. When the value is 0, the
                        ' first insert is skipped.
                        SQL = "delete from " & table_name & " where Account=@Account"
                        ExecuteWithAccount(SQL, accountValue)


                        SQL = "insert into " & table_name & "(Account) select @Account where @Account<>0"
                        ExecuteWithAccount(SQL, accountValue)

                        SQL = "update " & table_name & " set Account=@Account "
                        ExecuteWithAccount(SQL, accountValue)

                        SQL = "insert into " & table_name & "(Account) values(@Account)"
                        ExecuteWithAccount(SQL, accountValue)
                    End If

                End If


                ' CVE_DOC is concatenated without quotes, so it enters as a literal of its own
                ' type. Fill executes the UPDATE on oConexion. The statement returns no result
                ' set, so dt stays empty after the Clear.
                SQL = "update " & table_name & " set CVE_DOC = " & Book.CVE_DOC & " "
                cmd.CommandText = SQL
                Dim da2 As New SqlDataAdapter(cmd)


                dt.Clear()
                da2.Fill(dt)

                ' And and Or do not short-circuit, so all three CONFIG values are read. The update
                ' runs when the license pair matches or the project code matches.
                If (CONFIG.LicenseCode = 82202 And
                  CONFIG.LicenseSerial = ExcelOptLicenseSerie) Or
                    CONFIG.ProjectCode = 95230 Then
                    ' Every quoted value in this statement is the escaped table_name. The
                    ' statement runs on a separate SqlHelper connection, not on oConexion.
                    SQL = "update " & table_name & " set Dismisal= '" & sqlEscape(table_name) & "' or Salary='" & sqlEscape(table_name) & "' or Province_Faja='" & sqlEscape(table_name) &
                        "' or Damage_Amount='" & sqlEscape(table_name) & "' or Reversion='" & sqlEscape(table_name) &
                        "' or Impairment='" & sqlEscape(table_name) & "'"
                    SQL &= " or currency ='" & sqlEscape(table_name) & "'"

                    SqlHelper.ExecuteNonQuery(SQL, CONFIG.CONN_STRING_BOOK)
                End If

                ' Stamps every row, since there is no WHERE, with Book.CVE_BLOQ unquoted and the
                ' current user's escaped initials. User is bracketed because USER is a T-SQL
                ' keyword.
                SQL = "update " & table_name & " set Encrip=" & Book.CVE_BLOQ & ",[User]='" & sqlEscape(gUsuario.Iniciales) & "'"

                SqlHelper.ExecuteNonQuery(SQL, CONFIG.CONN_STRING_BOOK)

                Return True
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show("Error en función:" & ex.TargetSite.Name & vbCrLf & ex.Message, LORVAVEX.PROCNASA.GLOBAL.CONFIG.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                Return False
            Finally
                ' oConexion is Nothing when the failure happened before the inner Try, which is
                ' why the check is needed. The close runs on success, on the early Return False
                ' and on the outer Catch.
                If oConexion IsNot Nothing Then oConexion.Close()
            End Try
        End Function
        ''' <summary>
        ''' CONFIG.Read must run before the three copies, because they take values that Read loads.
        ''' CONN_STRING_BOOK, which every query in this module uses, comes from
        ''' SystemConnectionString. Errors are only shown, so the fields can stay unset after a
        ''' failure.
        ''' </summary>
        Sub inicializaConfig()
            Try

                CONFIG.Read()
                CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString
                CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
                CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString

            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show("Error en función:" & ex.TargetSite.Name & vbCrLf & ex.Message, LORVAVEX.PROCNASA.GLOBAL.CONFIG.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            End Try
        End Sub
        ''' <summary>
        ''' Returns a replacement query chosen in frmRemplaceBooksinWS, or String.Empty. The dialog
        ''' is shown only when the first row's ReportEncrypt is a Boolean True, and its result is
        ''' used only when SeleccionOk is set and QueryResult is not empty. The form is constructed
        ''' outside the Try, so an exception from its constructor reaches the caller.
        ''' </summary>
        Function ModifyQuery(ReportQuery As String, ReportChain As String, dtReport As DataTable) As String

            Dim frmSeleccionTables As New frmRemplaceBooksinWS(ReportQuery, ReportChain, dtReport)

            ' Assigning the return value up front means the Catch path returns String.Empty
            ' instead of Nothing.
            ModifyQuery = String.Empty

            Try

                If dtReport IsNot Nothing AndAlso dtReport.Rows.Count > 0 Then
                    ' The type test comes first so that DBNull or non-Boolean values skip the
                    ' dialog. AndAlso ensures the comparison runs only on a real Boolean.
                    If GetType(Boolean).Equals(dtReport.Rows(0)("ReportEncrypt").[GetType]()) AndAlso
                   dtReport.Rows(0)("ReportEncrypt") = True Then

                        frmSeleccionTables.ShowDialog()

                        If frmSeleccionTables.SeleccionOk AndAlso Not frmSeleccionTables.QueryResult = String.Empty Then
                            Return frmSeleccionTables.QueryResult
                        End If

                    End If
                End If

                Return String.Empty

            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show("Error:" & ex.TargetSite.Name & vbCrLf & ex.Message, LORVAVEX.PROCNASA.GLOBAL.CONFIG.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            End Try

        End Function
        ''' <summary>
        ''' This module field is shared by the whole application and starts False. The property
        ''' below reads and writes it with no checks.
        ''' </summary>
        Dim _REQUIRED_ADMINISTRATOR_PERMISSIONS As Boolean = False

        Property REQUIRED_ADMINISTRATOR_PERMISSIONS() As Boolean
            Get
                Return _REQUIRED_ADMINISTRATOR_PERMISSIONS
            End Get
            Set(value As Boolean)
                _REQUIRED_ADMINISTRATOR_PERMISSIONS = value
            End Set
        End Property

        ''' <summary>
        ''' For each row, inserts a 13-value row with no column list. The values are the "Password
        ''' Protect Book" label, bookCode, the user's initials, then Groupid through FireFunct in
        ''' the order shown. The table's column order must therefore match. An empty table does
        ''' nothing. A failure stops the loop and skips the Books_In update, while the earlier
        ''' inserts remain.
        ''' </summary>
        Public Sub insertTabPassBook(ByVal dtTabPass As DataTable, tableName As String, bookCode As Integer)
            Dim templatePassBook As String = "Password Protect Book"
            Dim row As DataRow
            Dim totRow As Integer
            Try
                If dtTabPass.Rows.Count > 0 Then
                    totRow = dtTabPass.Rows.Count
                    ' Running 1 to totRow and reading index - 1 visits rows 0 to Count-1.
                    For index As Integer = 1 To totRow
                        row = dtTabPass.Rows(index - 1)
                        SqlHelper.ExecuteNonQuery("Insert into" & " " & tableName & " values(" & Chr(39) & templatePassBook & Chr(39) & "," & bookCode & "," &
                                                  Chr(39) & sqlEscape(gUsuario.Iniciales) & Chr(39) & "," &
                                                  Chr(39) & sqlEscape(row("Groupid").ToString.Trim) & Chr(39) & "," &
                                                  Chr(39) & sqlEscape(row("Accid").ToString.Trim) & Chr(39) & "," &
                                                  Chr(39) & sqlEscape(row("Accuser").ToString.Trim) & Chr(39) & "," &
                                                  Chr(39) & sqlEscape(row("Accname").ToString.Trim) & Chr(39) & "," &
                                                  Chr(39) & sqlEscape(row("Initial").ToString.Trim) & Chr(39) & "," &
                                                  Chr(39) & sqlEscape(row("ldescprc").ToString.Trim) & Chr(39) & "," &
                                                  Chr(39) & sqlEscape(row("Fldname").ToString.Trim) & Chr(39) & "," &
                                                  Chr(39) & sqlEscape(row("Set_Type").ToString.Trim) & Chr(39) & "," &
                                                  Chr(39) & sqlEscape(row("Usercode").ToString.Trim) & Chr(39) & "," &
                                                  Chr(39) & sqlEscape(row("FireFunct").ToString.Trim) & Chr(39) & ")", CONFIG.CONN_STRING_BOOK)
                    Next
                    ' Books_In has a column named like tableName, which receives the row count.
                    ' Modules rises by 1 per call, not per row, and Book is compared as a quoted
                    ' string. Example: 3 rows give Modules+1 and tableName=3.
                    SqlHelper.ExecuteNonQuery("Update Books_In set" & " " & "Modules" & "=" & "Modules" & "+1," & " " & tableName & "=" & dtTabPass.Rows.Count & " " & "where Book=" & Chr(39) & bookCode & Chr(39), CONFIG.CONN_STRING_BOOK)
                End If
            Catch ex As Exception
                MessageBox.Show("Error" & " " & ex.Message, "Error")
            End Try
        End Sub

        ''' <summary>
        ''' Same pattern as insertTabPassBook, with the "Password Protect Fields" label and 7
        ''' values: label, bookCode, initials, Groupid, Ldescprc, hasFunc and Usercode.
        ''' </summary>
        Public Sub insertTabPuessBook(ByVal dtTabPass As DataTable, tableName As String, bookCode As Integer)
            Dim templatePuessBook As String = "Password Protect Fields"
            Dim row As DataRow
            Dim totRow As Integer
            Try
                If dtTabPass.Rows.Count > 0 Then
                    totRow = dtTabPass.Rows.Count
                    For index As Integer = 1 To totRow
                        row = dtTabPass.Rows(index - 1)
                        SqlHelper.ExecuteNonQuery("Insert into" & " " & tableName & " values(" & Chr(39) & templatePuessBook & Chr(39) & "," & bookCode & "," &
                                                  Chr(39) & sqlEscape(gUsuario.Iniciales) & Chr(39) & "," &
                                                  Chr(39) & sqlEscape(row("Groupid").ToString.Trim) & Chr(39) & "," &
                                                  Chr(39) & sqlEscape(row("Ldescprc").ToString.Trim) & Chr(39) & "," &
                                                  Chr(39) & sqlEscape(row("hasFunc").ToString.Trim) & Chr(39) & "," &
                                                  Chr(39) & sqlEscape(row("Usercode").ToString.Trim) & Chr(39) & ")", CONFIG.CONN_STRING_BOOK)

                    Next
                    SqlHelper.ExecuteNonQuery("Update Books_In set" & " " & "Modules" & "=" & "Modules" & "+1," & " " & tableName & "=" & dtTabPass.Rows.Count & " " & "where Book=" & Chr(39) & bookCode & Chr(39), CONFIG.CONN_STRING_BOOK)
                End If
            Catch ex As Exception
                MessageBox.Show("Error" & " " & ex.Message, "Error")
            End Try

        End Sub

        ''' <summary>
        ''' Upserts each row, matching by Groupid alone with no book filter. An existing row has its
        ''' user and field values rewritten, while its label and book code are kept. A missing row
        ''' is inserted, and Books_In's tableName column is set to 1, not to a count, with Modules
        ''' untouched. Example: G1 existing and G2 new leads to G1 updated, G2 inserted and
        ''' tableName=1.
        ''' </summary>
        Public Sub updateTabPassBook(ByVal dtTabPass As DataTable, tableName As String, bookCode As Integer)
            Dim templatePassBook As String = "Password Protect Book"
            Dim row As DataRow
            Dim totRow As Integer
            Try
                If dtTabPass.Rows.Count > 0 Then
                    totRow = dtTabPass.Rows.Count
                    For index As Integer = 1 To totRow
                        row = dtTabPass.Rows(index - 1)
                        ' This text is built for every row but executes only inside the NOT EXISTS
                        ' branch below.
                        Dim insert As String = "Insert into" & " " & tableName & " values(" & Chr(39) & templatePassBook & Chr(39) & "," & bookCode & "," &
                                                                            Chr(39) & sqlEscape(gUsuario.Iniciales) & Chr(39) & "," &
                                                                            Chr(39) & sqlEscape(row("Groupid").ToString.Trim) & Chr(39) & "," &
                                                                            Chr(39) & sqlEscape(row("Accid").ToString.Trim) & Chr(39) & "," &
                                                                            Chr(39) & sqlEscape(row("Accuser").ToString.Trim) & Chr(39) & "," &
                                                                            Chr(39) & sqlEscape(row("Accname").ToString.Trim) & Chr(39) & "," &
                                                                            Chr(39) & sqlEscape(row("Initial").ToString.Trim) & Chr(39) & "," &
                                                                            Chr(39) & sqlEscape(row("ldescprc").ToString.Trim) & Chr(39) & "," &
                                                                            Chr(39) & sqlEscape(row("Fldname").ToString.Trim) & Chr(39) & "," &
                                                                            Chr(39) & sqlEscape(row("Set_Type").ToString.Trim) & Chr(39) & "," &
                                                                            Chr(39) & sqlEscape(row("Usercode").ToString.Trim) & Chr(39) & "," &
                                                                            Chr(39) & sqlEscape(row("FireFunct").ToString.Trim) & Chr(39) & ")"

                        ' Sends one batch with two separate IFs. The UPDATE does not change
                        ' Groupid, so the second check gives the opposite answer to the first, and
                        ' exactly one branch acts per row.
                        SqlHelper.ExecuteNonQuery(
                                "if exists(select * from" & " " & tableName & " Where Groupid=" & Chr(39) & sqlEscape(row("Groupid").ToString.Trim) & Chr(39) & ")" & " " &
                               "update" & " " & tableName & " " & "set [User]=" & Chr(39) & sqlEscape(gUsuario.Iniciales) & Chr(39) & "," &
                                                   "Accid=" & Chr(39) & sqlEscape(row("Accid").ToString.Trim) & Chr(39) & "," &
                                                   "Accuser=" & Chr(39) & sqlEscape(row("Accuser").ToString.Trim) & Chr(39) & "," &
                                                   "Accname=" & Chr(39) & sqlEscape(row("Accname").ToString.Trim) & Chr(39) & "," &
                                                   "Initial=" & Chr(39) & sqlEscape(row("Initial").ToString.Trim) & Chr(39) & "," &
                                                   "ldescprc=" & Chr(39) & sqlEscape(row("ldescprc").ToString.Trim) & Chr(39) & "," &
                                                   "Fldname=" & Chr(39) & sqlEscape(row("Fldname").ToString.Trim) & Chr(39) & "," &
                                                   "Set_Type=" & Chr(39) & sqlEscape(row("Set_Type").ToString.Trim) & Chr(39) & "," &
                                                   "Usercode=" & Chr(39) & sqlEscape(row("Usercode").ToString.Trim) & Chr(39) & "," &
                                                   "FireFunct=" & Chr(39) & sqlEscape(row("FireFunct").ToString.Trim) & Chr(39) & " " &
                               "where Groupid=" & Chr(39) & sqlEscape(row("Groupid").ToString.Trim) & Chr(39) & " " &
                               "if not exists(select * from" & " " & tableName & " Where Groupid=" & Chr(39) & sqlEscape(row("Groupid").ToString.Trim) & Chr(39) & ")" & " " &
                               "begin" & " " & insert & " " &
                               "update Books_In set" & " " & tableName & "=1" & " " & "where Book=" & Chr(39) & bookCode & Chr(39) & " " & "end",
                                CONFIG.CONN_STRING_BOOK)
                    Next

                End If
            Catch ex As Exception
                MessageBox.Show("Error" & " " & ex.Message, "Error")
            End Try
        End Sub

        ''' <summary>
        ''' Same upsert as updateTabPassBook, but for the field rows with the "Password Protect
        ''' Fields" label. Its SET also writes Groupid back with the value it was matched on, so the
        ''' NOT EXISTS check still sees the row.
        ''' </summary>
        Public Sub updateTabPuessBook(ByVal dtTabPass As DataTable, tableName As String, bookCode As Integer)
            Dim templatePuessBook As String = "Password Protect Fields"
            Dim row As DataRow
            Dim totRow As Integer
            Try
                If dtTabPass.Rows.Count > 0 Then
                    totRow = dtTabPass.Rows.Count
                    For index As Integer = 1 To totRow
                        row = dtTabPass.Rows(index - 1)
                        Dim insert As String = "Insert into" & " " & tableName & " values(" & Chr(39) & templatePuessBook & Chr(39) & "," & bookCode & "," &
                                                                            Chr(39) & sqlEscape(gUsuario.Iniciales) & Chr(39) & "," &
                                                                            Chr(39) & sqlEscape(row("Groupid").ToString.Trim) & Chr(39) & "," &
                                                                            Chr(39) & sqlEscape(row("Ldescprc").ToString.Trim) & Chr(39) & "," &
                                                                            Chr(39) & sqlEscape(row("hasFunc").ToString.Trim) & Chr(39) & "," &
                                                                            Chr(39) & sqlEscape(row("Usercode").ToString.Trim) & Chr(39) & ")"

                        SqlHelper.ExecuteNonQuery(
                                "if exists(select * from" & " " & tableName & " Where Groupid=" & Chr(39) & sqlEscape(row("Groupid").ToString.Trim) & Chr(39) & ")" & " " &
                               "update" & " " & tableName & " " & "set [User]=" & Chr(39) & sqlEscape(gUsuario.Iniciales) & Chr(39) & "," &
                                                   "Groupid=" & Chr(39) & sqlEscape(row("Groupid").ToString.Trim) & Chr(39) & "," &
                                                   "Ldescprc=" & Chr(39) & sqlEscape(row("Ldescprc").ToString.Trim) & Chr(39) & "," &
                                                   "hasFunc=" & Chr(39) & sqlEscape(row("hasFunc").ToString.Trim) & Chr(39) & "," &
                                                   "Usercode=" & Chr(39) & sqlEscape(row("Usercode").ToString.Trim) & Chr(39) & " " &
                               "where Groupid=" & Chr(39) & sqlEscape(row("Groupid").ToString.Trim) & Chr(39) & " " &
                               "if not exists(select * from" & " " & tableName & " Where Groupid=" & Chr(39) & sqlEscape(row("Groupid").ToString.Trim) & Chr(39) & ")" & " " &
                               "begin" & " " & insert & " " &
                               "update Books_In set" & " " & tableName & "=1" & " " & "where Book=" & Chr(39) & bookCode & Chr(39) & " " & "end",
                                CONFIG.CONN_STRING_BOOK)
                    Next
                End If
            Catch ex As Exception
                MessageBox.Show("Error" & " " & ex.Message, "Error")
            End Try
        End Sub

        ''' <summary>
        ''' Deletes every row with each listed Groupid, across all books, and leaves Books_In
        ''' unchanged. An empty table does nothing.
        ''' </summary>
        Public Sub DeleteTabPassBook(ByVal dtTabPass As DataTable, tableName As String)
            Dim row As DataRow
            Dim totRow As Integer
            Try
                If dtTabPass.Rows.Count > 0 Then
                    totRow = dtTabPass.Rows.Count
                    For index As Integer = 1 To totRow
                        row = dtTabPass.Rows(index - 1)
                        SqlHelper.ExecuteNonQuery("Delete from " & tableName & " Where Groupid=" & Chr(39) &
                                                   sqlEscape(row("Groupid").ToString.Trim) & Chr(39), CONFIG.CONN_STRING_BOOK)
                    Next
                End If
            Catch ex As Exception
                MessageBox.Show("Error" & " " & ex.Message, "Error")
            End Try
        End Sub

        ''' <summary>
        ''' Same as insertTabPuessBook, except that new rows carry the "Password Protect Field
        ''' Groups" label. It also adds 1 to Modules and stores the row count.
        ''' </summary>
        Public Sub insertGroupsBook(ByVal dtTabPass As DataTable, tableName As String, bookCode As Integer)
            Dim templatePuessBook As String = "Password Protect Field Groups"
            Dim row As DataRow
            Dim totRow As Integer
            Try
                If dtTabPass.Rows.Count > 0 Then
                    totRow = dtTabPass.Rows.Count
                    For index As Integer = 1 To totRow
                        row = dtTabPass.Rows(index - 1)
                        SqlHelper.ExecuteNonQuery("Insert into" & " " & tableName & " values(" & Chr(39) & templatePuessBook & Chr(39) & "," & bookCode & "," &
                                                  Chr(39) & sqlEscape(gUsuario.Iniciales) & Chr(39) & "," &
                                                  Chr(39) & sqlEscape(row("Groupid").ToString.Trim) & Chr(39) & "," &
                                                  Chr(39) & sqlEscape(row("Ldescprc").ToString.Trim) & Chr(39) & "," &
                                                  Chr(39) & sqlEscape(row("hasFunc").ToString.Trim) & Chr(39) & "," &
                                                  Chr(39) & sqlEscape(row("Usercode").ToString.Trim) & Chr(39) & ")", CONFIG.CONN_STRING_BOOK)

                    Next
                    SqlHelper.ExecuteNonQuery("Update Books_In set" & " " & "Modules" & "=" & "Modules" & "+1," & " " & tableName & "=" & dtTabPass.Rows.Count & " " & "where Book=" & Chr(39) & bookCode & Chr(39), CONFIG.CONN_STRING_BOOK)
                End If
            Catch ex As Exception
                MessageBox.Show("Error" & " " & ex.Message, "Error")
            End Try

        End Sub

        ''' <summary>
        ''' Same upsert as updateTabPuessBook, except that rows it inserts carry the "Password
        ''' Protect Field Groups" label. Existing rows keep their label.
        ''' </summary>
        Public Sub updateGroupsBook(ByVal dtTabPass As DataTable, tableName As String, bookCode As Integer)
            Dim templatePuessBook As String = "Password Protect Field Groups"
            Dim row As DataRow
            Dim totRow As Integer
            Try
                If dtTabPass.Rows.Count > 0 Then
                    totRow = dtTabPass.Rows.Count
                    For index As Integer = 1 To totRow
                        row = dtTabPass.Rows(index - 1)
                        Dim insert As String = "Insert into" & " " & tableName & " values(" & Chr(39) & templatePuessBook & Chr(39) & "," & bookCode & "," &
                                                                            Chr(39) & sqlEscape(gUsuario.Iniciales) & Chr(39) & "," &
                                                                            Chr(39) & sqlEscape(row("Groupid").ToString.Trim) & Chr(39) & "," &
                                                                            Chr(39) & sqlEscape(row("Ldescprc").ToString.Trim) & Chr(39) & "," &
                                                                            Chr(39) & sqlEscape(row("hasFunc").ToString.Trim) & Chr(39) & "," &
                                                                            Chr(39) & sqlEscape(row("Usercode").ToString.Trim) & Chr(39) & ")"

                        SqlHelper.ExecuteNonQuery(
                                "if exists(select * from" & " " & tableName & " Where Groupid=" & Chr(39) & sqlEscape(row("Groupid").ToString.Trim) & Chr(39) & ")" & " " &
                               "update" & " " & tableName & " " & "set [User]=" & Chr(39) & sqlEscape(gUsuario.Iniciales) & Chr(39) & "," &
                                                   "Groupid=" & Chr(39) & sqlEscape(row("Groupid").ToString.Trim) & Chr(39) & "," &
                                                   "Ldescprc=" & Chr(39) & sqlEscape(row("Ldescprc").ToString.Trim) & Chr(39) & "," &
                                                   "hasFunc=" & Chr(39) & sqlEscape(row("hasFunc").ToString.Trim) & Chr(39) & "," &
                                                   "Usercode=" & Chr(39) & sqlEscape(row("Usercode").ToString.Trim) & Chr(39) & " " &
                               "where Groupid=" & Chr(39) & sqlEscape(row("Groupid").ToString.Trim) & Chr(39) & " " &
                               "if not exists(select * from" & " " & tableName & " Where Groupid=" & Chr(39) & sqlEscape(row("Groupid").ToString.Trim) & Chr(39) & ")" & " " &
                               "begin" & " " & insert & " " &
                               "update Books_In set" & " " & tableName & "=1" & " " & "where Book=" & Chr(39) & bookCode & Chr(39) & " " & "end",
                                CONFIG.CONN_STRING_BOOK)
                    Next
                End If
            Catch ex As Exception
                MessageBox.Show("Error" & " " & ex.Message, "Error")
            End Try
        End Sub
    End Module

End Namespace
