Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.[GLOBAL]

Namespace eBook
    ''' <summary>
    ''' Ties one block id to its block definition, its report and the current user's saved session,
    ''' and rebuilds the user's header table from the report query. Init runs once from the
    ''' constructor; refresh and ModifyTables later rebuild the table and save the session.
    ''' </summary>
    Public Class CLS_WORKSPACE

        ''' <summary>
        ''' Starts as the block's TAB_ENC and switches to TAB_ENC plus "_" plus the user's initials
        ''' once that per-user table is found or rebuilt. For example, TAB_ENC "X" and initials "AB"
        ''' give "X_AB".
        ''' </summary>
        Public Property TableName As String = String.Empty

        ''' <summary>
        ''' Set only by the constructor. A value of zero or less makes Init load nothing, so Book,
        ''' objReport and objSessWS stay Nothing.
        ''' </summary>
        Private _cve_bloq As Integer

        Private _book As CLS_BLOQUE

        Private _objReport As CLS_Reportes

        ''' <summary>
        ''' Filled by Init only when both the per-user table and the report exist. Otherwise refresh
        ''' or ModifyTables creates an empty one before saving.
        ''' </summary>
        Private _objSessWS As CLS_SESS_WS

        Public ReadOnly Property Book As CLS_BLOQUE
            Get
                Return _book
            End Get
        End Property

        Public ReadOnly Property objReport As CLS_Reportes
            Get
                Return _objReport
            End Get
        End Property

        Public ReadOnly Property objSessWS As CLS_SESS_WS
            Get
                Return _objSessWS
            End Get
        End Property

        ''' <summary>
        ''' The three tabDetalle fields are filled only by getStructure from the report chain.
        ''' ModifyDetailTable searches the query for their upper-cased text and swaps in the real
        ''' detail tables; they stay empty until getStructure finds a matching block.
        ''' </summary>
        Private tabDetalleA As String = String.Empty

        Private tabDetalleB As String = String.Empty

        Private tabDetalleC As String = String.Empty

        ''' <summary>
        ''' Construction never throws: any failure inside Init is shown in a dialog, and the object
        ''' is returned with whatever members were loaded before the error.
        ''' </summary>
        Public Sub New(cve_bloq As Integer)
            _cve_bloq = cve_bloq
            Init()
        End Sub

        ''' <summary>
        ''' The block must be loaded first, because both TableName and the per-user table name are
        ''' built from Book.TAB_ENC. The session lookup comes last because it needs the report's Id.
        ''' </summary>
        Private Sub Init()
            Try
                ' For ids of zero or less, later calls that use Book or objReport fail inside
                ' their own Try blocks and report through dialogs instead.
                If _cve_bloq > 0 Then
                    _book = New CLS_BLOQUE(_cve_bloq)
                    TableName = Book.TAB_ENC
                    _objReport = CLS_Reportes.findByWS(_cve_bloq)
                    ' TableName keeps the shared TAB_ENC unless the per-user copy already exists
                    ' in the book database.
                    If chkifTableExists(Book.TAB_ENC & "_" & gUsuario.Iniciales) Then
                        Me.TableName = Book.TAB_ENC & "_" & gUsuario.Iniciales
                        If objReport IsNot Nothing Then
                            _objSessWS = CLS_SESS_WS.Find(objReport.Id)
                        End If
                    End If
                End If
            Catch excp As Exception
                ' Errors are shown to the user and not rethrown, so callers cannot tell a failed
                ' Init from a successful one except by checking for Nothing members.
                MessageBox.Show("En la Clase CLS_WORKSPACE.Init " & excp.TargetSite.Name & " al ejecutar la Función -> " & excp.Message, "Error del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' Fetches at most one row so callers get the column layout of the current table. Returns
        ''' Nothing when TableName is empty, the table does not exist, or the query fails.
        ''' </summary>
        Public Function getTableStruct() As DataTable
            Dim dt As DataTable = Nothing
            Try
                If Me.TableName <> String.Empty Then
                    If chkifTableExists(Me.TableName) Then
                        dt = SqlHelper.ExecuteDatatable("SELECT TOP 1 * FROM " & Me.TableName & "  ", CONFIG.CONN_STRING_BOOK)

                    End If
                End If
            Catch excp As Exception
                MessageBox.Show("En la Clase CLS_WORKSPACE.getTableStruct " & excp.TargetSite.Name & " al ejecutar la Función -> " & excp.Message, "Error del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Return dt
        End Function

        ''' <summary>
        ''' Takes the report's SQL and, if the report defines variables, asks the user for filter
        ''' values and pastes them into the text. It then rebuilds the per-user and shared header
        ''' tables and saves the session. Cancelling the filter dialog returns True with nothing
        ''' changed. Otherwise True means the session Save returned a positive value.
        ''' </summary>
        Public Function refresh() As Boolean
            Dim isOK As Boolean
            Dim sqlInput As String = String.Empty
            Try
                ' If objReport is Nothing, this line throws. The Catch then shows the error and
                ' the method returns False.
                Dim strSql As String = objReport.SentenciaSql

                Dim dtStruct = objReport.dtVariables

                '' Si existen campos tipo entidad se asignan sus valores.
                If dtStruct IsNot Nothing Then
                    ' The filter dialog appears only when the report has at least one variable
                    ' row. With none, the report SQL is used unchanged and sqlInput stays empty.
                    If dtStruct.Rows.Count > 0 Then
                        Dim frmFiltros As New frmFiltros(dtStruct)
                        frmFiltros.ShowDialog()
                        If frmFiltros.SeleccionOK Then
                            ' Every "?" in the query becomes a single quote before any filter name
                            ' is substituted.
                            strSql = Replace(strSql, "?", "'")
                            ' Each control on the panel is treated as a CTRL_SELFILTRO. Any other
                            ' kind of control there raises an exception that ends in the Catch.
                            For Each ctrls As CTRL_SELFILTRO In frmFiltros.pnlAreaTrabajo.Controls
                                ' Replace looks for the trimmed, upper-cased filter name with
                                ' case-sensitive matching (Binary) and replaces every occurrence
                                ' (-1). Dates are quoted in the current culture's short date
                                ' format.
                                If ctrls.tipoCampo = "DATE" OrElse ctrls.tipoCampo = "TIME" Then
                                    strSql = Replace(strSql, ctrls.nomFiltro.Trim().ToUpper, "'" & ctrls.dtpFiltro.Value.ToShortDateString & "'", 1, -1, CompareMethod.Binary)
                                    ' sqlInput is a readable summary, not SQL. Each filter becomes
                                    ' operator=field=value, joined by " AND ". For example,
                                    ' operator "=", field "A", value "1" followed by operator ">",
                                    ' field "B", value "2" gives "==A=1 AND >=B=2".
                                    sqlInput = sqlInput & IIf(sqlInput = String.Empty, ctrls.txtOperador.Text.Trim() & "=" & ctrls.txtNomCampo.Text.Trim() & "=" & ctrls.dtpFiltro.Value.ToShortDateString, " AND " & ctrls.txtOperador.Text.Trim() & "=" & ctrls.txtNomCampo.Text.Trim() & "=" & ctrls.dtpFiltro.Value.ToShortDateString)

                                ElseIf ctrls.tipoCampo = "NUMERIC" OrElse ctrls.tipoCampo = "INTEGER" Then
                                    ' Numeric and integer values are wrapped in single quotes,
                                    ' with any embedded single quote doubled.
                                    strSql = Replace(strSql, ctrls.nomFiltro.Trim().ToUpper, "'" & ctrls.txtFiltro.Text.Trim().Replace("'", "''") & "'", 1, -1, CompareMethod.Binary)
                                    sqlInput = sqlInput & IIf(sqlInput = String.Empty, ctrls.txtOperador.Text.Trim() & "=" & ctrls.txtNomCampo.Text.Trim() & "=" & ctrls.txtFiltro.Text.Trim, " AND " & ctrls.txtOperador.Text.Trim() & "=" & ctrls.txtNomCampo.Text.Trim() & "=" & ctrls.txtFiltro.Text.Trim)
                                Else
                                    ' Other types are inserted without added quotes, only doubling
                                    ' embedded single quotes. Any quotes around the value must
                                    ' already be in the query text.
                                    strSql = Replace(strSql, ctrls.nomFiltro.Trim().ToUpper, ctrls.txtFiltro.Text.Trim().Replace("'", "''"), 1, -1, CompareMethod.Binary)
                                    sqlInput = sqlInput & IIf(sqlInput = String.Empty, ctrls.txtOperador.Text.Trim() & "=" & ctrls.txtNomCampo.Text.Trim() & "=" & ctrls.txtFiltro.Text.Trim, " AND " & ctrls.txtOperador.Text.Trim() & "=" & ctrls.txtNomCampo.Text.Trim() & "=" & ctrls.txtFiltro.Text.Trim)

                                End If
                            Next
                        Else
                            ' The user cancelled, so no table is rebuilt and no session is saved.
                            Return True
                        End If
                    End If
                End If

                ' The per-user table is rebuilt first. The shared TAB_ENC table is rebuilt only
                ' when that succeeds, and its own result is not checked.
                If reconstructEnc(strSql, Book.TAB_ENC & "_" & gUsuario.Iniciales, Me.Book) Then
                    reconstructEnc(strSql, Book.TAB_ENC, Me.Book)
                    Me.TableName = Book.TAB_ENC & "_" & gUsuario.Iniciales
                    ' Reuses the session loaded by Init so that Save updates it; otherwise a new
                    ' session object is created.
                    If Me.objSessWS Is Nothing Then
                        _objSessWS = New CLS_SESS_WS
                    End If
                    With Me.objSessWS
                        .WSReport_Id = objReport.Id
                        .Chain = objReport.Cadena
                        .FilterSelection = sqlInput
                        .SqlStatement = strSql
                        If .Save > 0 Then
                            isOK = True
                        End If
                    End With
                Else
                    ' The session is not saved when the per-user rebuild fails.
                    MessageBox.Show("Problema al reconstruir la tabla Encabezado", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    isOK = False
                End If
            Catch excp As Exception
                MessageBox.Show("En la Clase CLS_WORKSPACE.refresh " & excp.TargetSite.Name & " al ejecutar la Función -> " & excp.Message, "Error del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Error)
                isOK = False
            End Try
            Return isOK
        End Function

        ''' <summary>
        ''' Same as the full overload with no session id and empty arg1 and arg2, so
        ''' ModifyDetailTable leaves the query unchanged.
        ''' </summary>
        Public Function ModifyTables(CtrlBookInfo As CTRL_REPORTBOOKSINFO) As Boolean


            Return ModifyTables(CtrlBookInfo, Nothing)

        End Function

        ''' <summary>
        ''' Shows the report questions form, builds the filter summary, and maps detail table names
        ''' in the form's query when arg1 and arg2 are both given. It then rebuilds only the
        ''' per-user header table and saves the session with the selected prompts. Returns False
        ''' when there is no report, the user cancels, the rebuild fails or Save does not return a
        ''' positive value.
        ''' </summary>
        Public Function ModifyTables(CtrlBookInfo As CTRL_REPORTBOOKSINFO, ByVal SessionId As String, Optional arg1 As String = "", Optional arg2 As String = "") As Boolean

            Dim isOK As Boolean
            Dim sqlInput As String = String.Empty
            Try

                If objReport IsNot Nothing Then


                    Dim frmInputRQuest As New frmInputReportQuestions(objReport, objReport.dtVariables)
                    With frmInputRQuest
                        .CTRL_PNLBOOKINFO = CtrlBookInfo
                        ' The session id reaches the form only when it is numeric and greater than
                        ' zero. Nothing, blank text, "0" or "abc" are all ignored.
                        If SessionId IsNot Nothing Then
                            If SessionId.Trim <> String.Empty Then
                                If IsNumeric(SessionId) AndAlso CInt(SessionId) > 0 Then
                                    .SessionId = SessionId
                                End If
                            End If
                        End If
                        ' arg1 and arg2 also go on to ModifyDetailTable as suc and esq.
                        .arg1 = arg1
                        .arg2 = arg2
                        .ShowDialog()
                    End With

                    ' Cancelling leaves isOK False without any message.
                    If frmInputRQuest.SELECCIONOK Then
                        If frmInputRQuest.CTRL_FILTERS IsNot Nothing Then
                            ' Unlike refresh, no values are substituted here because the form
                            ' already returns the finished query in REPORTQUERY. Only the
                            ' operator=field=value summary is built, and all three branches use
                            ' the same format.
                            For Each ctrls As CTRL_SELFILTRO In frmInputRQuest.CTRL_FILTERS.pnlAreaTrabajo.Controls
                                If ctrls.tipoCampo = "DATE" OrElse ctrls.tipoCampo = "TIME" Then
                                    sqlInput = sqlInput & IIf(sqlInput = String.Empty, ctrls.txtOperador.Text.Trim() & "=" & ctrls.txtNomCampo.Text.Trim() & "=" & ctrls.dtpFiltro.Value.ToShortDateString, " AND " & ctrls.txtOperador.Text.Trim() & "=" & ctrls.txtNomCampo.Text.Trim() & "=" & ctrls.dtpFiltro.Value.ToShortDateString)

                                ElseIf ctrls.tipoCampo = "NUMERIC" OrElse ctrls.tipoCampo = "INTEGER" Then
                                    sqlInput = sqlInput & IIf(sqlInput = String.Empty, ctrls.txtOperador.Text.Trim() & "=" & ctrls.txtNomCampo.Text.Trim() & "=" & ctrls.txtFiltro.Text.Trim, " AND " & ctrls.txtOperador.Text.Trim() & "=" & ctrls.txtNomCampo.Text.Trim() & "=" & ctrls.txtFiltro.Text.Trim)

                                Else
                                    sqlInput = sqlInput & IIf(sqlInput = String.Empty, ctrls.txtOperador.Text.Trim() & "=" & ctrls.txtNomCampo.Text.Trim() & "=" & ctrls.txtFiltro.Text.Trim, " AND " & ctrls.txtOperador.Text.Trim() & "=" & ctrls.txtNomCampo.Text.Trim() & "=" & ctrls.txtFiltro.Text.Trim)
                                End If

                            Next

                        End If
                        Dim strSql = frmInputRQuest.REPORTQUERY
                        ' The rewritten query is written back to the form's property, so the
                        ' rebuild and the saved SqlStatement both use the same text.
                        frmInputRQuest.REPORTQUERY = ModifyDetailTable(strSql, objReport.Cadena, arg1, arg2)
                        If reconstructEnc(frmInputRQuest.REPORTQUERY, Book.TAB_ENC & "_" & gUsuario.Iniciales, Me.Book) Then
                            Me.TableName = Book.TAB_ENC & "_" & gUsuario.Iniciales
                            If Me.objSessWS Is Nothing Then
                                _objSessWS = New CLS_SESS_WS
                            End If
                            With Me.objSessWS
                                .WSReport_Id = objReport.Id
                                .Chain = objReport.Cadena
                                .FilterSelection = sqlInput
                                ' The prompts the user picked in the form are stored with the
                                ' session, alongside the filter summary and the final query.
                                .ActualPrompts = frmInputRQuest.CTRL_PNLBOOKPROMPTS.PROMPTSSELECTED
                                .SqlStatement = frmInputRQuest.REPORTQUERY.Trim
                                If .Save > 0 Then
                                    isOK = True
                                Else
                                    MessageBox.Show("No se guardó la sesión del usuario.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            End With
                        Else
                            MessageBox.Show("Problema al reconstruir la tabla Encabezado", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            isOK = False
                        End If
                    End If
                Else
                    MessageBox.Show("El workspace no tiene reporte asignado, solicitálo al administrador.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch excp As Exception
                MessageBox.Show("En la Clase CLS_WORKSPACE.ModifyTables " & excp.TargetSite.Name & " al ejecutar la Función -> " & excp.Message, "Error del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Return isOK
        End Function

        ''' <summary>
        ''' Leaves the query untouched unless both suc and esq are non-empty. Otherwise it runs
        ''' getStructure, then for each of the three detail letters derives a block name, loads that
        ''' block and replaces the matching tabDetalle text with the block's TAB_ENC. A missing name
        ''' triggers Exit Function, which returns Nothing rather than sqlrep.
        ''' </summary>
        Private Function ModifyDetailTable(sqlQuery As String, chain As String, suc As String, esq As String) As String
            Dim sqlrep As String
            Dim blocSel As CLS_BLOQUE
            Dim intcve_bloq As Integer

            sqlrep = String.Empty
            sqlrep = sqlQuery
            If Not String.IsNullOrEmpty(suc) Then
                If Not String.IsNullOrEmpty(esq) Then
                    blocSel = New CLS_BLOQUE

                    intcve_bloq = Nothing
                    Try
                        ' The Boolean result is ignored. If loading the structure fails, the
                        ' tabDetalle fields keep their earlier values, possibly empty.
                        getStructure(chain)

                        ' esq goes through CInt, so non-numeric text throws. The Catch then lets
                        ' the method return the query with whatever replacements were already
                        ' made.
                        Dim detalle As String = GetDetailName(cteDetailA, suc, CInt(esq))
                        If detalle Is Nothing Then MessageBox.Show("No se definió el bloque de detalle para el workspace en cuestión", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Function
                        intcve_bloq = blocSel.GetBloquebyNombre(detalle)
                        '' se sustituye la variable por el NOMBRE de la tabla, inicialmente debiera esta el alias
                        blocSel = New CLS_BLOQUE(intcve_bloq)

                        If blocSel Is Nothing Then MessageBox.Show("No existe el bloque " & detalle & " esquema: ", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Function

                        ' Only upper-case occurrences of the detail table name are replaced. If
                        ' tabDetalleA is empty, Replace returns the query unchanged.
                        sqlrep = Replace(sqlrep, Me.tabDetalleA.ToUpper(), blocSel.TAB_ENC, 1, -1, CompareMethod.Binary)

                        ' The second and third lookups call GetBloquebyNombre on the block loaded
                        ' in the previous step, then load the found block the same way.
                        Dim detfrac = GetDetailName(cteDetailB, suc, CInt(esq))
                        If detfrac Is Nothing Then MessageBox.Show("No se definió el bloque de detalle para el workspace en cuestión", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Function
                        intcve_bloq = blocSel.GetBloquebyNombre(detfrac)
                        '' se sustituye la variable por el NOMBRE de la tabla, inicialmente debiera esta el alias
                        blocSel = New CLS_BLOQUE(intcve_bloq)

                        If blocSel Is Nothing Then MessageBox.Show("No existe el bloque " & detfrac & " esquema: ", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Function

                        sqlrep = Replace(sqlrep, Me.tabDetalleB.ToUpper(), blocSel.TAB_ENC, 1, -1, CompareMethod.Binary)

                        Dim det_R3 = GetDetailName(cteDetailC, suc, CInt(esq))
                        If det_R3 Is Nothing Then MessageBox.Show("No se definió el bloque de detalle para el workspace en cuestión", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Function
                        intcve_bloq = blocSel.GetBloquebyNombre(det_R3)
                        '' se sustituye la variable por el NOMBRE de la tabla, inicialmente debiera esta el alias
                        blocSel = New CLS_BLOQUE(intcve_bloq)

                        If blocSel Is Nothing Then MessageBox.Show("No existe el bloque " & det_R3 & " esquema: ", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Function

                        sqlrep = Replace(sqlrep, Me.tabDetalleC.ToUpper(), blocSel.TAB_ENC, 1, -1, CompareMethod.Binary)
                    Catch ex As Exception

                        MessageBox.Show("Error en " & ex.TargetSite.Name & " al ejecutar la Función -> " & ex.Message, "Error del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
            End If
            Return sqlrep
        End Function

        ''' <summary>
        ''' Reads the schema block named by cteb_schA and takes TABLA from the row whose LINEA
        ''' equals esq. The name is TABLA, then detailLetter, cteReptTable, suc and esq, in that
        ''' order. For example, TABLA "T", letter "L", suffix "S", suc "01" and esq 3 give "TLS013".
        ''' Returns Nothing when no row is found, TABLA is blank, or an error occurs.
        ''' </summary>
        Private Function GetDetailName(detailLetter As String, suc As String, esq As Integer) As String

            GetDetailName = Nothing

            Dim tablainfo As DataTable = Nothing

            Dim selectname As String = String.Empty
            Try

                Dim cveSchA As Integer = Me.Book.GetBloquebyNombre(cteb_schA)

                Dim info As New CLS_BLOQUE(cveSchA)
                tablainfo = Nothing
                ' Only the first returned row is used if several rows share the same LINEA.
                tablainfo = SqlHelper.ExecuteDatatable(String.Concat("Select TABLA From " & info.TAB_ENC, " Where LINEA = " & esq), CONFIG.CONN_STRING_BOOK)

                ' Exit Try jumps past End Try with selectname still empty, so the function returns
                ' Nothing.
                If tablainfo Is Nothing Then Exit Try

                If tablainfo.Rows.Count > 0 Then
                    selectname = tablainfo.Rows(0)("TABLA").ToString.Trim
                End If
            Catch ex As Exception
                MessageBox.Show("Error al obtener los nombres de los bloques de detalle " & ex.Message)
            End Try

            If selectname.Trim <> String.Empty Then

                Try
                    GetDetailName = String.Empty
                    GetDetailName = String.Concat(String.Concat(selectname & detailLetter & cteReptTable, suc), esq.ToString.Trim)

                Catch ex As Exception
                    MessageBox.Show("Error al obtener los nombres de los bloques de detalle " & ex.Message)
                End Try

            End If

        End Function

        ''' <summary>
        ''' Writes the chain text to a temporary XML file, loads it into a DataSet and walks the
        ''' links table. For each link, it loads the block by id, picks one character from its
        ''' description and stores the block's TAB_ENC in the matching tabDetalle field. Later links
        ''' with the same letter overwrite earlier ones. Returns True after deleting the file, and
        ''' False after an error.
        ''' </summary>
        Private Function getStructure(chain As String) As Boolean

            Dim dsFAC_XMLTags As DataSet, RutaArchXML As String

            Try

                ' The folder is resolved against Environment.CurrentDirectory, which is the
                ' process's working directory rather than the executable's folder, and is created
                ' if missing.
                Dim basePath = IO.Path.Combine(Environment.CurrentDirectory, LIB_XMLTemp)

                If Not IO.Directory.Exists(basePath) Then
                    IO.Directory.CreateDirectory(basePath)
                End If
                RutaArchXML = IO.Path.Combine(basePath, String.Format(cteSomeXMLTP, cltxtInfoXML))

                ' Removing any old file makes sure the DataSet is read only from this chain's XML.
                If IO.File.Exists(RutaArchXML) Then
                    IO.File.Delete(RutaArchXML)
                End If
                ''CreateXMlString
                CLS_Xml.WriteXMLString(RutaArchXML, chain)

                dsFAC_XMLTags = New DataSet

                ''CreateDataSetfromXML
                dsFAC_XMLTags.ReadXml(RutaArchXML)

                If dsFAC_XMLTags IsNot Nothing Then
                    ' DataSet.Tables returns Nothing for a missing table name, so a chain without
                    ' these tables simply sets no detail names.
                    If dsFAC_XMLTags.Tables(cltxtBook) IsNot Nothing Then
                        If dsFAC_XMLTags.Tables(cltxtBook).Rows.Count > 0 Then
                            dsFAC_XMLTags.Tables(cltxtBook).Rows(0)(cltxtField2).ToString.Trim()
                        End If
                    End If

                    If dsFAC_XMLTags.Tables(cltxtLinks) IsNot Nothing Then
                        If dsFAC_XMLTags.Tables(cltxtLinks).Rows.Count > 0 Then

                            For Each rw As DataRow In dsFAC_XMLTags.Tables(cltxtLinks).Rows
                                ' The id column must hold an integer. Non-numeric text makes CInt
                                ' throw, and the method returns False through the Catch.
                                Dim cve_bloq As String = rw(cltxtField5).ToString.Trim

                                Dim Sel_bloq As New CLS_BLOQUE(CInt(cve_bloq))
                                Dim aka As String = Sel_bloq.DES_BLOQ
                                Dim selectwhat As String = String.Empty
                                ' For a 13-character description the letter is the 4th character;
                                ' for 12 characters it is the 3rd. For example, "ABCDEFGHIJKL"
                                ' yields "C". Any other length yields an empty letter, which
                                ' matches no Case.
                                If aka.Trim.Length = 13 Then
                                    selectwhat = Mid(aka, 4, 1)
                                End If

                                If aka.Trim.Length = 12 Then
                                    selectwhat = Mid(aka, 3, 1)
                                End If

                                Select Case selectwhat
                                    Case cteDetailA
                                        Me.tabDetalleA = Sel_bloq.TAB_ENC

                                    Case cteDetailB
                                        Me.tabDetalleB = Sel_bloq.TAB_ENC
                                    Case cteDetailC

                                        Me.tabDetalleC = Sel_bloq.TAB_ENC

                                End Select
                            Next

                        End If
                    End If
                End If

                'DeleteXMLFile
                IO.File.Delete(RutaArchXML)

                ' Reached only when every step succeeded. Errors fall through to End Function and
                ' return the default False.
                Return True

            Catch ex As Exception
                MessageBox.Show("No se pudo cargar la estructura " & ex.Message)
            End Try

        End Function

    End Class


End Namespace
