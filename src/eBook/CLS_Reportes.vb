Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.[GLOBAL]

Namespace eBook

    Public Class CLS_Reportes
        Public Const spBaseName As String = "usp_RPT_"

        ''' <summary>
        ''' Per-instance cache for dtVariables: it is filled on the first call and reused
        ''' afterwards, and it is not cleared when Id changes.
        ''' </summary>
        Private dtReportes As DataTable
        Private _id As Integer = 0
        Private _nombre As String = String.Empty
        Private _cadena As String = String.Empty
        Private _basico As Boolean = False
        Private _sentenciaSql As String = String.Empty
        ''' <summary>
        ''' Defaults to 1 and keeps that value when init finds reporte_x null.
        ''' </summary>
        Private _reporteX As Integer = 1
        Private _tablero As Integer = 0
        Private _storedProcedure As String = String.Empty
        ''' <summary>
        ''' Starts as the ACTIVO resource text, so a new, unsaved report counts as active until init
        ''' overwrites it from IDESTATUS.
        ''' </summary>
        Private _estatus As String = My.Resources.Reportes.ACTIVO
        Private _commonTemplate As Boolean = False


        ''' <summary>
        ''' Constructor por default
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Constructor con argumentos
        ''' </summary>
        ''' <param name="idReporte">ID de reporte</param>
        Public Sub New(ByVal idReporte As Integer)
            ' The id must be set before init runs, because init loads the configuration row for
            ' _id; if no row is found, every other field keeps its default.
            _id = idReporte
            Call init()
        End Sub

        Public Property Id As Integer
            Get
                Return _id
            End Get
            Set(ByVal value As Integer)
                _id = value
            End Set
        End Property

        Public Property Nombre As String
            Get
                Return _nombre
            End Get
            Set(ByVal value As String)
                _nombre = value
                ' Setting Nombre also rebuilds StoredProcedure from the USP_BASE resource plus the
                ' name. init writes _nombre directly, so a loaded report keeps the procedure name
                ' stored in CAMPO6 instead.
                _storedProcedure = My.Resources.USP_BASE + _nombre
            End Set
        End Property

        Public Property Cadena As String
            Get
                Return _cadena
            End Get
            Set(ByVal value As String)
                _cadena = value
            End Set
        End Property

        Public Property Basico As Boolean
            Get
                Return _basico
            End Get
            Set(ByVal value As Boolean)
                _basico = value
            End Set
        End Property

        Public Property SentenciaSql As String
            Get
                Return _sentenciaSql
            End Get
            Set(ByVal value As String)
                _sentenciaSql = value
            End Set
        End Property

        Public Property ReporteX As Integer
            Get
                Return _reporteX
            End Get
            Set(ByVal value As Integer)
                _reporteX = value
            End Set
        End Property

        Public Property Tablero As Integer
            Get
                Return _tablero
            End Get
            Set(ByVal value As Integer)
                _tablero = value
            End Set
        End Property

        Public Property StoredProcedure As String
            Get
                Return _storedProcedure
            End Get
            Set(ByVal value As String)
                _storedProcedure = value
            End Set
        End Property

        Public Property Estatus As String
            Get
                Return _estatus
            End Get
            Set(ByVal value As String)
                _estatus = value
            End Set
        End Property

        Public Property CommonTemplate As Boolean
            Get
                Return _commonTemplate
            End Get
            Set(ByVal value As Boolean)
                _commonTemplate = value
            End Set
        End Property

        ''' <summary>
        ''' Copies the first row returned by getReportConf into the fields. Errors and missing rows
        ''' are shown in a message box and not rethrown, so the caller still gets an object, holding
        ''' whatever defaults were not yet overwritten.
        ''' </summary>
        Private Sub init()
            Try
                Dim dt As DataTable = getReportConf(_id)
                If (Not dt Is Nothing) AndAlso dt.Rows.Count > 0 Then
                    _nombre = dt.Rows(0)("Descripcion").ToString.Trim
                    ' The query text is stored across three columns and joined back here; post and
                    ' put split it again into 4000-character pieces.
                    _cadena = dt.Rows(0)("SQL_CONSULTA1").ToString.Trim & dt.Rows(0)("SQL_CONSULTA2").ToString.Trim & dt.Rows(0)("SQL_CONSULTA3").ToString.Trim
                    ' Basico ends up True only when base is present and non-zero. For example,
                    ' null gives False, 0 gives False and 3 gives True.
                    _basico = IIf(If(IsDBNull(dt.Rows(0)("base")), True, dt.Rows(0)("base") = 0), False, True)
                    ' Unlike the query columns, the report columns are joined without trimming.
                    _sentenciaSql = dt.Rows(0)("reporte1").ToString & dt.Rows(0)("reporte2").ToString & dt.Rows(0)("reporte3").ToString
                    If Not IsDBNull(dt.Rows(0)("reporte_x")) Then
                        _reporteX = dt.Rows(0)("reporte_x")
                    End If
                    If Not IsDBNull(dt.Rows(0)("IDTABLERO")) Then
                        _tablero = dt.Rows(0)("IDTABLERO")
                    End If
                    _storedProcedure = dt.Rows(0)("CAMPO6").ToString.Trim
                    _estatus = dt.Rows(0)("IDESTATUS").ToString.Trim
                    If Not IsDBNull(dt.Rows(0)("commonTemplate")) Then
                        _commonTemplate = dt.Rows(0)("commonTemplate")
                    End If
                Else
                    ' Reached both when the lookup failed (Nothing) and when it returned no rows.
                    MessageBox.Show(My.Resources.NO_EXISTEN_CONSULTAS, My.Resources.SISTEMA, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Catch ex As Exception
                MessageBox.Show(My.Resources.ERROR_AL_EJECUTAR + ex.TargetSite.Name + My.Resources.CAUSA + ex.Message, My.Resources.EXCEPTION, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        Public Function Save() As Integer
            ' An Id of 0 marks a report that has not been stored yet. Once post assigns the new
            ' id, later Save calls take the update path.
            If Id = 0 Then
                Return post()
            Else
                Return put()
            End If
        End Function

        Private Function post() As Integer
            Dim strQ1 As String = String.Empty
            Dim strQ2 As String = String.Empty
            Dim strQ3 As String = String.Empty
            Dim strR1 As String = String.Empty
            Dim strR2 As String = String.Empty
            Dim strR3 As String = String.Empty
            Try
                ' Nothing is written unless the query, report text and name are all non-blank; in
                ' that case the function ends with no Return and yields 0.
                If Not Cadena.Trim = String.Empty AndAlso Not SentenciaSql.Trim = String.Empty AndAlso Not Nombre.Trim = String.Empty Then
                    ' Mid splits the text into three 4000-character pieces, and a start past the
                    ' end yields an empty string. For a 9,500-character query the pieces are 4000,
                    ' 4000 and 1500 characters; anything beyond 12,000 characters is not sent.
                    strQ1 = Mid(Cadena, 1, 4000)
                    strQ2 = Mid(Cadena, 4001, 4000)
                    strQ3 = Mid(Cadena, 8001, 4000)
                    strR1 = Mid(SentenciaSql, 1, 4000)
                    strR2 = Mid(SentenciaSql, 4001, 4000)
                    strR3 = Mid(SentenciaSql, 8001, 4000)
                    ' Arguments go in this order: name, three query pieces, Basico as 1/0, three
                    ' report pieces, ReporteX, Tablero, CommonTemplate as 1/0, then two NULL
                    ' resource values. The scalar the procedure returns becomes the report's id.
                    _id = SqlHelper.ExecuteScalar("EXEC " & My.Resources.SP_REPORT_CONS & " '" & sqlEscape(_nombre) & "', '" & sqlEscape(strQ1) & "', '" & sqlEscape(strQ2) & "', '" & sqlEscape(strQ3) & "', " & IIf(_basico, 1, 0) & ", '" & sqlEscape(strR1) & "','" & sqlEscape(strR2) & "','" & sqlEscape(strR3) & "'," & _reporteX & "," & _tablero & "," & IIf(Me._commonTemplate, 1, 0) & "," & My.Resources.NULL & ", " & My.Resources.NULL, CONFIG.CONN_STRING_BOOK)
                    Return _id
                End If
            Catch ex As Exception
                MessageBox.Show(My.Resources.ERR_STORE + ex.TargetSite.Name + My.Resources.CAUSA + ex.Message, My.Resources.EXCEPTION, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Function

        ''' <summary>
        ''' Updates only the six query and report columns of the existing row; name, Basico,
        ''' ReporteX, Tablero and CommonTemplate are not written here.
        ''' </summary>
        Private Function put() As Integer
            Dim strQ1 As String = String.Empty
            Dim strQ2 As String = String.Empty
            Dim strQ3 As String = String.Empty
            Dim strR1 As String = String.Empty
            Dim strR2 As String = String.Empty
            Dim strR3 As String = String.Empty
            Try
                If Not Cadena.Trim = String.Empty AndAlso Not SentenciaSql.Trim = String.Empty AndAlso Not Nombre.Trim = String.Empty Then
                    strQ1 = Mid(Cadena, 1, 4000)
                    strQ2 = Mid(Cadena, 4001, 4000)
                    strQ3 = Mid(Cadena, 8001, 4000)
                    strR1 = Mid(SentenciaSql, 1, 4000)
                    strR2 = Mid(SentenciaSql, 4001, 4000)
                    strR3 = Mid(SentenciaSql, 8001, 4000)
                    ' The UPDATE and the SELECT run as one batch, so the scalar returned is the id
                    ' read back from the same table. Single quotes are doubled so the text can sit
                    ' inside the SQL literals.
                    Return SqlHelper.ExecuteScalar("UPDATE " & My.Resources.TABLA_CONSULTAS & " SET SQL_CONSULTA1 = '" & Replace(strQ1, "'", "''") & "', SQL_CONSULTA2 = '" & Replace(strQ2, "'", "''") & "', SQL_CONSULTA3 = '" & Replace(strQ3, "'", "''") & "', reporte1= '" & Replace(strR1, "'", "''") & "', reporte2='" & Replace(strR2, "'", "''") & "', reporte3='" & Replace(strR3, "'", "''") & "' WHERE id = " & _id & " SELECT id FROM " & My.Resources.TABLA_CONSULTAS & " WHERE id = " & _id, CONFIG.CONN_STRING_BOOK)
                End If
            Catch ex As Exception
                MessageBox.Show(My.Resources.ERR_STORE + ex.TargetSite.Name + My.Resources.CAUSA + ex.Message, My.Resources.EXCEPTION, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Function

        ''' <summary>
        ''' The instance overload only checks that the report has an id and then hands off to the
        ''' shared deletelog.
        ''' </summary>
        Public Function deletelog() As Integer
            Try
                If _id > 0 Then
                    Return deletelog(_id)
                Else
                    MessageBox.Show(My.Resources.NO_SE_PUEDEN_ELIMINAR, My.Resources.ELIMINACIONES, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(My.Resources.ERR_STORE + ex.TargetSite.Name + My.Resources.CAUSA + ex.Message, My.Resources.EXCEPTION, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Function

        Public Function dtVariables() As DataTable
            Dim strSQL As String
            Dim dt As DataTable = Nothing
            Try
                ' Only the first call queries the database. If that query fails, the cache stays
                ' Nothing, so a later call tries again.
                If dtReportes Is Nothing Then
                    ' The report id is appended directly to the resource command text.
                    strSQL = My.Resources.SP_REPORT_PARAM_CONS & _id
                    dtReportes = SqlHelper.ExecuteDatatable(strSQL, CONFIG.CONN_STRING_BOOK)
                End If
                dt = dtReportes
            Catch ex As Exception
                MessageBox.Show(My.Resources.ERROR_TABLA_CONS + ex.TargetSite.Name + My.Resources.CAUSA + ex.Message, My.Resources.EXCEPTION, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Return dt
        End Function

        ''' <summary>
        ''' Runs the resource command with the id appended as a plain text command. It returns the
        ''' filled table, which may be empty, or Nothing if an error was shown.
        ''' </summary>
        Public Shared Function getReportConf(ByVal IdReporte As Integer) As DataTable
            Dim dtReporte As New DataTable
            Dim dtResultado As DataTable = Nothing
            Dim conn As SqlConnection = Nothing
            Try
                Dim strSQL As String = My.Resources.SP_REPORTE_CONS & IdReporte
                conn = New SqlConnection(CONFIG.CONN_STRING_BOOK)
                conn.Open()
                Dim com As New SqlCommand
                com.Connection = conn
                com.CommandType = CommandType.Text
                com.CommandText = strSQL
                Dim dtAdapter As New SqlDataAdapter(com)
                dtAdapter.Fill(dtReporte)
                dtResultado = dtReporte
            Catch ex As Exception
                MessageBox.Show(My.Resources.ERR_METHOD + ex.TargetSite.Name + My.Resources.CAUSA + ex.Message, My.Resources.EXCEPTION, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' Closing in Finally releases the connection even when Open or Fill throws.
                If conn IsNot Nothing Then conn.Close()
            End Try
            Return dtResultado
        End Function

        Public Shared Function getAllReports() As DataTable
            Dim dtReporte As New DataTable
            Dim dtResultado As DataTable = Nothing
            Dim conn As SqlConnection = Nothing
            Try
                ' Uses the same command text as getReportConf but with no id appended.
                Dim strSQL As String = My.Resources.SP_REPORTE_CONS
                conn = New SqlConnection(CONFIG.CONN_STRING_BOOK)
                conn.Open()
                Dim com As New SqlCommand
                com.Connection = conn
                com.CommandType = CommandType.Text
                com.CommandText = strSQL
                Dim dtAdapter As New SqlDataAdapter(com)
                dtAdapter.Fill(dtReporte)
                dtResultado = dtReporte
            Catch ex As Exception
                MessageBox.Show(My.Resources.ERR_METHOD + ex.TargetSite.Name + My.Resources.CAUSA + ex.Message, My.Resources.EXCEPTION, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If conn IsNot Nothing Then conn.Close()
            End Try
            Return dtResultado
        End Function

        Public Shared Function deletelog(ByVal idReporte As Integer) As Integer
            Try
                If idReporte > 0 Then
                    ' The id is passed to the catalog delete procedure along with a fixed second
                    ' argument of 43, and the procedure's scalar result is returned. Ids of 0 or
                    ' less never reach the database.
                    Return SqlHelper.ExecuteScalar("EXEC " & My.Resources.SP_DLT_CATALOGO & " " & idReporte & ", 43", CONFIG.CONN_STRING_BOOK)
                Else
                    MessageBox.Show(My.Resources.NO_SE_PUEDEN_ELIMINAR, My.Resources.ELIMINACIONES, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(My.Resources.ERR_STORE + ex.TargetSite.Name + My.Resources.CAUSA + ex.Message, My.Resources.EXCEPTION, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Function

        ''' <summary>
        ''' Builds a stored procedure from a report query. It returns the procedure name on success
        ''' and an empty string if anything throws.
        ''' </summary>
        Public Shared Function createStoredProcedure(ByVal ReportName As String, ByVal ReportQuery As String, ByVal Login As String) As String
            Dim spName As String = String.Empty
            Dim spText As String = String.Empty

            Dim strError As String = String.Empty
            Dim strSuccess As String = String.Empty

            Try
                ' Name example: ReportName " ventas " and Login "user1" give USP_BASE & "VENTAS" &
                ' UNDERLINE & "user1"; a blank login leaves off the suffix.
                spName = My.Resources.USP_BASE & ReportName.Trim.ToUpper
                If Not Login.Trim = String.Empty Then
                    spName = spName & My.Resources.UNDERLINE & Login.Trim
                End If

                ' Replace with start 1 and count 1 removes only the first occurrence of the
                ' SELECT_WORD resource from the trimmed query, leaving the rest of the query as
                ' the procedure body.
                spText = Replace(ReportQuery.Trim, My.Resources.SELECT_WORD, String.Empty, 1, 1)
                Dim strDrop As String = String.Empty
                ' Looks the name up in sysobjects to choose the prefix: the drop-procedure prefix
                ' if an object by that name exists, otherwise the create-check prefix.
                Dim dt As DataTable = SqlHelper.ExecuteDatatable("Select name from sysobjects Where id = object_id(N'" + spName + My.Resources.SQL_V_RPT, CONFIG.CONN_STRING_BOOK)
                If (Not dt Is Nothing AndAlso dt.Rows.Count > 0) Then
                    strError = My.Resources.DROP_PROC_DEFAULT + spName + My.Resources.SQLSP_SHEL
                Else
                    strError = My.Resources.SQL_V_CREATE + spName + My.Resources.END_V_1
                End If

                ' Sends a single batch: the EXEC_SHEL prefix with the current time, the chosen
                ' prefix, the CREATE PROC header with the procedure name, the query body and the
                ' closing resource pieces.
                SqlHelper.ExecuteNonQuery(My.Resources.EXEC_SHEL & Now() & ";" + My.Resources.UNDERLINES_START_TITLE + strError + strDrop +
                                       My.Resources.GO + My.Resources.CREATE_PROC_DEFAULT + spName +
                                       My.Resources.AS_5 + spText + My.Resources.GO + My.Resources.GO + My.Resources.SET_NO_Count_On +
                                       My.Resources.UNDERLINES_END_TITLE, CONFIG.CONN_STRING_BOOK)
                strSuccess = spName
            Catch ex As Exception
                MessageBox.Show(My.Resources.ERR_CREATE_REPORT + ex.TargetSite.Name + My.Resources.CAUSA + ex.Message, My.Resources.EXCEPTION, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Return strSuccess
        End Function

        ''' <summary>
        ''' isWS chooses which existence query runs. The report exists only when the scalar equals
        ''' exactly 1; any other value gives False, and so does an exception, because the function
        ''' then returns its default.
        ''' </summary>
        Public Shared Function validateExistingReport(ByVal ReportName As String, ByVal isWS As Boolean) As Boolean
            Try
                Dim strQ As String
                If Not isWS Then
                    strQ = My.Resources.SQL_V_1_RPT_BASIC & Replace(ReportName, "'", "''") & My.Resources.END_SV_1
                Else
                    strQ = My.Resources.SQL_V_1_RPT_W & Replace(ReportName, "'", "''") & My.Resources.SQL_V_RPT
                End If
                If CInt(SqlHelper.ExecuteScalar(strQ, CONFIG.CONN_STRING_BOOK)) = 1 Then
                    Return True
                End If
                Return False
            Catch ex As Exception
                MessageBox.Show(My.Resources.ERR_REPORT_EXIST + ex.TargetSite.Name + My.Resources.CAUSA + ex.Message, My.Resources.EXCEPTION, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Function

        ''' <summary>
        ''' Looks up a report id by cve_bloq. A positive id builds a fully loaded report, which
        ''' costs a second query through init; zero or a failed lookup returns Nothing.
        ''' </summary>
        Public Shared Function findByWS(ByVal cve_bloq As Integer) As CLS_Reportes
            Dim idReporte As Integer
            Dim objResultado As CLS_Reportes = Nothing
            Try
                idReporte = SqlHelper.ExecuteScalar(My.Resources.ID_RTP_BOOKS & cve_bloq, CONFIG.CONN_STRING_BOOK)
                If idReporte > 0 Then
                    objResultado = New CLS_Reportes(idReporte)
                End If
            Catch ex As Exception
                MessageBox.Show(My.Resources.ERR_METHODS + ex.TargetSite.Name + My.Resources.CAUSA + ex.Message, My.Resources.EXCEPTION, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Return objResultado
        End Function

    End Class
End Namespace
