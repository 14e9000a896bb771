Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA
Namespace eBook
''' <summary>
''' Holds one session id and reads and writes named session variables in [user_sessions_vars], keyed
''' by that id and by the variable name trimmed and upper-cased.
''' </summary>
Public Class CLS_SESS_VARS
    ''' <summary>
    ''' Kept as text even though the constructors assign integers, which Visual Basic converts to
    ''' their digits. Nothing means no session was found.
    ''' </summary>
    Private SESSIONID As String
    Public Property ConnectionString As String
    ''' <summary>
    ''' Takes the connection string from the global config when one is set, then looks up the
    ''' current user's open session, so the config must be loaded before this runs.
    ''' </summary>
    Public Sub New()
        If [GLOBAL].CONFIG IsNot Nothing AndAlso String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) = False Then
            ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End If
        loadSessionId()
    End Sub
    ''' <summary>
    ''' Used when the caller already knows the session id. Text that CInt cannot convert, such as
    ''' "abc", throws inside the Try and stores 0, while "42" is stored as "42".
    ''' </summary>
    Public Sub New(ByVal sessionid As String)
        If [GLOBAL].CONFIG IsNot Nothing AndAlso String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) = False Then
            ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End If
        If sessionid Is Nothing Then
            Me.SESSIONID = 0
        End If
        Try
            Dim _sessionid As Integer = CInt(sessionid)
            Me.SESSIONID = _sessionid
        Catch ex As Exception
            Me.SESSIONID = 0
        End Try
    End Sub
    ''' <summary>
    ''' Asks for the id of the current user's row with closed=0, matching on the user's initials.
    ''' Only a numeric result is stored, so with no open row SESSIONID keeps its previous value.
    ''' Errors are shown in a message box and not rethrown.
    ''' </summary>
    Private Sub loadSessionId()
        Try
            Dim _sessionid As String = SqlHelper.ExecuteScalar("select id from [user_sessions] where [user]='" & [GLOBAL].gUsuario.Iniciales & "' and closed=0", ConnectionString)
            ' IsNumeric is false for Nothing and non-numeric text, which keeps a missing result
            ' out of SESSIONID.
            If IsNumeric(_sessionid) = True Then
                Me.SESSIONID = _sessionid
            End If
        Catch ex As Exception
            MessageBox.Show("Error al obtener il ID de la session " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Marks this session's row Closed=1. It does nothing when no id is loaded or the id is not
    ''' numeric. A database error is shown and swallowed, so the caller cannot tell it failed.
    ''' </summary>
    Public Sub closeSession()
        If Me.SESSIONID Is Nothing Then
            Return
        End If
        If IsNumeric(Me.SESSIONID) = True Then
            Dim sqlstring As String = "update [user_sessions] set Closed=1" & _
                " where ID='" & Me.SESSIONID & "'"
            Try
                SqlHelper.ExecuteNonQuery(sqlstring, ConnectionString)
            Catch ex As Exception
                MessageBox.Show("Error al cerrar la session " & ex.Message)
                Exit Sub
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Returns the stored value and sets found to True when a row exists. found lets callers tell a
    ''' stored empty value apart from a missing variable. On any error it returns an empty string
    ''' with found left False.
    ''' </summary>
    Public Function getVar(ByVal varName As String, ByRef found As Boolean) As String
        found = False
        Dim sqlstring As String = "select * from [user_sessions_vars]" & _
            " where SessionId=" & Me.SESSIONID & " and VarName='" & ModFunciones.sqlEscape(varName.Trim.ToUpper) & "'"
        Dim resultado As DataTable
        Try
            resultado = SqlHelper.ExecuteDatatable(sqlstring, ConnectionString)
            If resultado.Rows.Count > 0 Then
                found = True
                ' If several rows match, only the first is used.
                Return resultado.Rows(0).Item("VarValue")
            End If
            found = False
            Return (String.Empty)
        Catch
            Return (String.Empty)
        End Try
    End Function
    ''' <summary>
    ''' Works as an upsert: getVar probes for the name, then either an update or an insert is built.
    ''' The value is trimmed before it is stored. It returns True after a successful write, and on
    ''' failure it shows the error and returns the default False.
    ''' </summary>
    Public Function putVar(ByVal varName As String, ByVal varValue As String) As Boolean
        Dim sqlstring As String
        Dim varfound As Boolean
        ' The probe's value is discarded. Only varfound matters, and a probe that fails also
        ' leaves it False, which leads to an insert.
        getVar(varName, varfound)
        If varfound = True Then
            sqlstring = "update [user_sessions_vars] set VarValue='" & ModFunciones.sqlEscape(varValue.Trim) & "'" & _
                " where SessionId=" & Me.SESSIONID & " and VarName='" & ModFunciones.sqlEscape(varName.Trim.ToUpper) & "'"
        Else
            sqlstring = "insert into [user_sessions_vars] (SessionId,VarNAme,VarValue)" & _
         " values (" & Me.SESSIONID & ",'" & ModFunciones.sqlEscape(varName.Trim.ToUpper) & "','" & ModFunciones.sqlEscape(varValue.Trim) & "')"
        End If
        Try
            SqlHelper.ExecuteNonQuery(sqlstring, ConnectionString)
            Return True
        Catch ex As Exception
            MessageBox.Show("Error al almacenar una Session " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Gives callers the trimmed id, or an empty string when no session is loaded.
    ''' </summary>
    Public Function getSessionId() As String
        If Me.SESSIONID Is Nothing Then
            Return (String.Empty)
        Else
            Return (Me.SESSIONID.Trim)
        End If
    End Function
End Class
''' <summary>
''' Stores one configuration row per report id and user in [user_session_ws_config]. Chain and
''' SqlStatement are each split over three 4000-character columns. Find checks that the row exists
''' and builds an instance that loads it, and Save writes the instance back.
''' </summary>
Public Class CLS_SESS_WS
#Region "properties"
    ''' <summary>
    ''' Save treats 0 as not yet stored and inserts. Any other value leads to an update.
    ''' </summary>
    Public Property Id As Integer
    Public Property WSReport_Id As Integer
    Public Property Chain As String
    Public Property SqlStatement As String
    Public Property ActualPrompts As String
    Public Property FilterSelection As String
    Public Property AditionalInfo1 As String = String.Empty
    Public Property AditionalInfo2 As String = String.Empty
    Public Property AditionalInfo3 As String = String.Empty
#End Region
    ''' <summary>
    ''' Leaves Id at 0, so the first Save inserts a new row.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(ByVal WSReportId As Integer)
        Me.WSReport_Id = WSReportId
        loadSessionWSConfig()
    End Sub
    ''' <summary>
    ''' Reads the first row for this report and the current user's initials through the book
    ''' connection string. With no row, every property keeps its current value.
    ''' </summary>
    Public Sub loadSessionWSConfig()
        Dim resultado As DataTable
        Dim sqlstring As String
        sqlstring = "select * from [user_session_ws_config] where ws_report_id=" & Me.WSReport_Id & " and [user]='" & [GLOBAL].gUsuario.Iniciales & "'"
        Try
            resultado = SqlHelper.ExecuteDatatable(sqlstring, [GLOBAL].CONFIG.CONN_STRING_BOOK)
            If resultado Is Nothing Then
                Return
            End If
            If resultado.Rows.Count <= 0 Then
                Return
            End If
            Me.Id = resultado.Rows(0).Item("Id")
            ' Each part is trimmed before joining, so spaces at a 4000-character boundary are lost
            ' when the text is rebuilt.
            Me.Chain = resultado.Rows(0).Item("chain_1").ToString.Trim & resultado.Rows(0).Item("chain_2").ToString.Trim & resultado.Rows(0).Item("chain_3").ToString.Trim
            Me.SqlStatement = resultado.Rows(0).Item("sqlstatement_1").ToString.Trim & resultado.Rows(0).Item("sqlstatement_2").ToString.Trim & resultado.Rows(0).Item("sqlstatement_3").ToString.Trim
            Me.ActualPrompts = resultado.Rows(0).Item("old_prompts").ToString.Trim
            Me.FilterSelection = resultado.Rows(0).Item("dinamic_filters").ToString.Trim
            Me.AditionalInfo1 = resultado.Rows(0).Item("info_1").ToString.Trim
            Me.AditionalInfo2 = resultado.Rows(0).Item("info_2").ToString.Trim
            Me.AditionalInfo3 = resultado.Rows(0).Item("info_3").ToString.Trim
        Catch ex As Exception
            MessageBox.Show("Error on " & ex.TargetSite.Name & " " & ex.Message, "Validation", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the row id. It gives 0 when nothing was written, for example when Chain or
    ''' SqlStatement is blank or an error was shown, because the function then ends without a
    ''' Return.
    ''' </summary>
    Public Function Save() As Integer
        Try
            ' A new id is adopted only when it is positive, so a failed insert leaves Id at 0 and
            ' the next Save tries inserting again.
            If Me.Id = 0 Then
                Dim _id As Integer = Me.insertRegister()
                If _id > 0 Then
                    Me.Id = _id
                    Return (_id)
                End If
            Else
                Return (Me.updateRegister())
            End If
        Catch ex As Exception
            MessageBox.Show("Error on " & ex.TargetSite.Name & " " & ex.Message, "Validation", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Writes nothing and returns 0 unless both Chain and SqlStatement are non-blank. A Nothing
    ''' value throws on Trim and is reported by the Catch.
    ''' </summary>
    Private Function insertRegister() As Integer
        'code all records

        Dim _code_chain_1 As String = String.Empty
        Dim _code_chain_2 As String = String.Empty
        Dim _code_chain_3 As String = String.Empty
        Dim _code_sql_1 As String = String.Empty
        Dim _code_sql_2 As String = String.Empty
        Dim _code_sql_3 As String = String.Empty
        Try
            If Me.Chain.Trim <> String.Empty AndAlso Me.SqlStatement.Trim <> String.Empty Then
                ' Mid returns an empty string past the end of the text. A 9,500-character chain
                ' yields characters 1–4000, 4001–8000 and 8001–9500, and anything beyond 12,000
                ' characters is not stored.
                _code_chain_1 = Mid(Me.Chain, 1, 4000)
                _code_chain_2 = Mid(Me.Chain, 4001, 4000)
                _code_chain_3 = Mid(Me.Chain, 8001, 4000)
                _code_sql_1 = Mid(Me.SqlStatement, 1, 4000)
                _code_sql_2 = Mid(Me.SqlStatement, 4001, 4000)
                _code_sql_3 = Mid(Me.SqlStatement, 8001, 4000)
                ' The insert lists no column names, so the values must follow the table's column
                ' order. The trailing SELECT @@Identity returns the key generated by this insert
                ' as the scalar result.
                Dim id As Integer = SqlHelper.ExecuteScalar("insert into [user_session_ws_config]" & _
                    " values ( " & _
                    Me.WSReport_Id & "," & _
                    "'" & [GLOBAL].gUsuario.Iniciales & "'," & _
                    "'" & ModFunciones.sqlEscape(_code_chain_1) & "'," & _
                    "'" & ModFunciones.sqlEscape(_code_chain_2) & "'," & _
                    "'" & ModFunciones.sqlEscape(_code_chain_3) & "'," & _
                    "'" & ModFunciones.sqlEscape(_code_sql_1) & "'," & _
                    "'" & ModFunciones.sqlEscape(_code_sql_2) & "'," & _
                    "'" & ModFunciones.sqlEscape(_code_sql_3) & "'," & _
                    "'" & ModFunciones.sqlEscape(Me.ActualPrompts) & "'," & _
                    "'" & ModFunciones.sqlEscape(Me.FilterSelection) & "'," & _
                    "'" & ModFunciones.sqlEscape(Me.AditionalInfo1) & "'," & _
                    "'" & ModFunciones.sqlEscape(Me.AditionalInfo2) & "'," & _
                    "'" & ModFunciones.sqlEscape(Me.AditionalInfo3) & "'" & _
                    ") SELECT @@Identity", [GLOBAL].CONFIG.CONN_STRING_BOOK)
                Return (id)
            End If
        Catch ex As Exception
            MessageBox.Show("Error on " & ex.TargetSite.Name & " " & ex.Message, "Validation", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Applies the same split, but it finds the row by report id and user, not by Id. The second
    ''' statement in the batch returns that row's Id as the result.
    ''' </summary>
    Private Function updateRegister() As Integer
        'code all records
        Dim _code_chain_1 As String = String.Empty
        Dim _code_chain_2 As String = String.Empty
        Dim _code_chain_3 As String = String.Empty
        Dim _code_sql_1 As String = String.Empty
        Dim _code_sql_2 As String = String.Empty
        Dim _code_sql_3 As String = String.Empty

        Try
            If Me.Chain.Trim <> String.Empty AndAlso Me.SqlStatement.Trim <> String.Empty Then
                _code_chain_1 = Mid(Me.Chain, 1, 4000)
                _code_chain_2 = Mid(Me.Chain, 4001, 4000)
                _code_chain_3 = Mid(Me.Chain, 8001, 4000)
                _code_sql_1 = Mid(Me.SqlStatement, 1, 4000)
                _code_sql_2 = Mid(Me.SqlStatement, 4001, 4000)
                _code_sql_3 = Mid(Me.SqlStatement, 8001, 4000)
                Dim id As Integer = SqlHelper.ExecuteScalar("update [user_session_ws_config]" & _
                     " set chain_1='" & ModFunciones.sqlEscape(_code_chain_1) & "'," & _
                     "chain_2='" & ModFunciones.sqlEscape(_code_chain_2) & "'," & _
                     "chain_3='" & ModFunciones.sqlEscape(_code_chain_3) & "'," & _
                     "sqlstatement_1='" & ModFunciones.sqlEscape(_code_sql_1) & "'," & _
                     "sqlstatement_2='" & ModFunciones.sqlEscape(_code_sql_2) & "'," & _
                     "sqlstatement_3='" & ModFunciones.sqlEscape(_code_sql_3) & "'," & _
                     "old_prompts='" & ModFunciones.sqlEscape(Me.ActualPrompts) & "'," & _
                     "dinamic_filters='" & ModFunciones.sqlEscape(Me.FilterSelection) & "'," & _
                     "info_1='" & ModFunciones.sqlEscape(Me.AditionalInfo1) & "'," & _
                     "info_2='" & ModFunciones.sqlEscape(Me.AditionalInfo2) & "'," & _
                     "info_3='" & ModFunciones.sqlEscape(Me.AditionalInfo3) & "'" & _
                     " where ws_report_id=" & Me.WSReport_Id & " and [user]='" & [GLOBAL].gUsuario.Iniciales & "'" & _
                     " SELECT Id FROM [user_session_ws_config] where ws_report_id=" & Me.WSReport_Id & " and [user]='" & [GLOBAL].gUsuario.Iniciales & "'", [GLOBAL].CONFIG.CONN_STRING_BOOK)
                Return (id)
            End If
        Catch ex As Exception
            MessageBox.Show("Error on " & ex.TargetSite.Name & " " & ex.Message, "Validation", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Counts matching rows first and builds an instance, which loads the row, only when one
    ''' exists. It returns Nothing when there is no row or when the query fails after showing the
    ''' error.
    ''' </summary>
    Public Shared Function Find(ByVal WSReportId As Integer) As CLS_SESS_WS
        Dim result As CLS_SESS_WS = Nothing
        Try
            Dim _exists As Integer = SqlHelper.ExecuteScalar("select count(*) from [user_session_ws_config]" & _
                   " where ws_report_id=" & WSReportId & " and [user]='" & [GLOBAL].gUsuario.Iniciales & "'", [GLOBAL].CONFIG.CONN_STRING_BOOK)
            If _exists > 0 Then
                result = New CLS_SESS_WS(WSReportId)
            End If
        Catch ex As Exception
            MessageBox.Show("Error on " & ex.TargetSite.Name & " " & ex.Message, "Validation", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return (result)
    End Function
End Class

End Namespace
