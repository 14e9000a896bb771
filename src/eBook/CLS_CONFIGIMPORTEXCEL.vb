Imports System.Data
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace eBook


Public Class CLS_CONFIGIMPORTEXCEL
    Public Const KEY_ALLOWED_LENGTH As Integer = 4

    ''' <summary>
    ''' These four properties are the values that insert writes as a single row; replaceConfigInfo
    ''' fills them from each row of its input table before calling insert.
    ''' </summary>
    Public Property prompt As String = String.Empty
    Public Property HelpId As String = String.Empty
    Public Property ListOrder As Integer
    Public Property TemplateId As Integer


    ''' <summary>
    ''' The constructor fills these from the lowest book id and a CLS_BLOQUE built from it. When
    ''' getBookId returns 0, they stay Nothing or 0, so insert then builds a statement with no table
    ''' name and fails into its own catch.
    ''' </summary>
    Private _TABLA_ENC As String
    Private _bookId As Integer
    Private _SCHEMA_ENC As String
    ''' <summary>
    ''' The constructor queries the database every time it runs, so each new instance costs one
    ''' getBookId lookup plus whatever CLS_BLOQUE loads.
    ''' </summary>
    Public Sub New()
        _bookId = getBookId()
        If _bookId > 0 Then
            Dim objBloque As New CLS_BLOQUE(_bookId)
            _TABLA_ENC = objBloque.TAB_ENC
            _SCHEMA_ENC = objBloque.sqlCamposENC
        End If
    End Sub
    ''' <summary>
    ''' insert builds one INSERT ... SELECT of literal values and returns the affected-row count,
    ''' normally 1, or -1 after showing a message. Text values have single quotes doubled, so a
    ''' prompt of O'Brien is sent as 'O''Brien'. ListOrder and TemplateId are also written inside
    ''' quotes, so the integer values 3 and 12 go out as '3' and '12' and are converted by the
    ''' server to the column types.
    ''' </summary>
    Public Function insert() As Integer
        Dim result As Integer
        Try
            result = SqlHelper.ExecuteNonQuery("insert into " & _TABLA_ENC & " (BookID,IMPORT_AUD_USUARIO, IMPORT_AUD_FECHA, ListOrder,Prompt,HelpId,TemplateId) select " &
                                                 _bookId & " ,'" & Replace(gUsuario.Iniciales, "'", "''") & "',GETDATE(),'" &
                                                 ListOrder & "','" & Replace(prompt, "'", "''") & "','" & Replace(HelpId, "'", "''") & "','" & TemplateId & "'",
                                                 CONFIG.CONN_STRING_BOOK)
            Return result
        Catch ex As Exception
            MessageBox.Show("insert CLS_CONFIGIMPORTEXCEL " & ex.Message)
            result = -1
        End Try
        Return result
    End Function

    ''' <summary>
    ''' replaceConfigInfo replaces a template's whole configuration. It deletes every row for
    ''' templateId first, then inserts one row per DataTable row. Returning 0 means the delete
    ''' succeeded and the loop finished. Each insert reports its own errors and returns -1 without
    ''' throwing, so a failed row does not stop the loop or change the result.
    ''' </summary>
    Public Shared Function replaceConfigInfo(ByVal templateId As Integer, ByVal dt As DataTable) As Integer
        Dim result As Integer

        Try
            ' A Nothing table returns -1 before anything is deleted. An empty table still deletes,
            ' which leaves the template with no rows.
            If IsNothing(dt) Then Return -1
            result = deleteConfig(templateId)
            ' deleteConfig returns -1 only on an exception and 0 when no book id is found, so only
            ' the exception case stops here before the inserts.
            If result < 0 Then Return result
            ' The loop counts from 1 and reads row i - 1, so three rows read indexes 0, 1 and 2 in
            ' table order.
            For i As Integer = 1 To dt.Rows.Count
                Dim objCnf As New CLS_CONFIGIMPORTEXCEL
                With objCnf
                    .TemplateId = templateId
                    .HelpId = dt.Rows(i - 1)("HelpId").ToString().Trim
                    .prompt = dt.Rows(i - 1)("Prompt").ToString().Trim
                    ' The trimmed text is converted implicitly to Integer. Text such as "abc"
                    ' throws, which goes to the catch below. Rows deleted and rows already
                    ' inserted by then stay as they are.
                    .ListOrder = dt.Rows(i - 1)("ListOrder").ToString().Trim
                    .insert()
                End With
            Next

        Catch ex As Exception
            MessageBox.Show("Error al guardar la configuracion: " & ex.Message, "Actualizar")
            Return -1
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' deleteConfig resolves the table name in the same way the constructor does and deletes every
    ''' row whose TemplateId matches. It returns the deleted-row count. When no book id is found, no
    ''' branch returns a value, so the function yields the Integer default of 0.
    ''' </summary>
    Public Shared Function deleteConfig(ByVal templateId As Integer) As Integer
        Dim bookId As Integer
        Dim TableEnc As String
        Try
            bookId = getBookId()
            If bookId > 0 Then
                Dim oBloque As New CLS_BLOQUE(bookId)
                TableEnc = oBloque.TAB_ENC.Trim
                Return SqlHelper.ExecuteNonQuery("delete from " & TableEnc & " where TemplateId = " & templateId, CONFIG.CONN_STRING_BOOK)
            End If
        Catch ex As Exception
            MessageBox.Show("Error al eliminar la configuracion " & ex.Message)
            Return -1
        End Try

    End Function
    ''' <summary>
    ''' deletePrompts removes every report-variable row whose varFieldID equals ReportId. When the
    ''' table name resolves to empty, it falls through and returns the default 0.
    ''' </summary>
    Public Shared Function deletePrompts(ByVal ReportId As Integer) As Integer
        Dim TableEnc As String
        Try
            TableEnc = getConfigReportVarTableName()

            If TableEnc.Trim <> String.Empty Then
                Return SqlHelper.ExecuteNonQuery("delete from " & TableEnc & " where varFieldID = " & ReportId, CONFIG.CONN_STRING_BOOK)
            End If
        Catch ex As Exception
            MessageBox.Show("Error al eliminar la configuracion " & ex.Message)
            Return -1
        End Try

    End Function
    ''' <summary>
    ''' getBookId returns the smallest bookId in hdr0000, which every caller here uses as the
    ''' current book. It returns 0 when the connection string is not set or on any error. The object
    ''' from ExecuteScalar is converted implicitly to Integer, so a NULL result from an empty table
    ''' throws and is also turned into 0 by the catch.
    ''' </summary>
    Public Shared Function getBookId() As Integer
        Try
            If CONFIG IsNot Nothing AndAlso CONFIG.CONN_STRING_BOOK <> String.Empty Then
                Return SqlHelper.ExecuteScalar("select min(bookId) from hdr0000", CONFIG.CONN_STRING_BOOK)
            Else
                MessageBox.Show("No se ha configurado la conexión al libro en el aplicativo", "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return 0
            End If
        Catch ex As Exception
            MessageBox.Show("getBookId " & ex.TargetSite.Name & LINEBREAK & ex.Message, "LORVAVEX-" & CONFIG.NameApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' getConfigTable2 reads the name of the prompt-configuration table from the first Config row
    ''' named 'tabla_config'. It then returns HelpId, prompt and ListOrder for one template, in no
    ''' stated order. It returns Nothing, after a warning, when that Config row or its value is
    ''' missing, and after an error message on exception.
    ''' </summary>
    Public Shared Function getConfigTable2(ByVal templateId As Integer) As DataTable
        Dim dt, Configtbl As DataTable
        dt = Nothing
        Try
            If CONFIG IsNot Nothing AndAlso CONFIG.CONN_STRING_BOOK <> String.Empty Then
                Configtbl = SqlHelper.ExecuteDatatable("select * from config where ConfigName = 'tabla_config'", CONFIG.CONN_STRING_BOOK)
                If Not Configtbl Is Nothing Then
                    If Configtbl.Rows.Count > 0 Then
                        If Configtbl.Rows(0)("ConfigValue").ToString().Trim() <> String.Empty Then
                            dt = SqlHelper.ExecuteDatatable("select HelpId,prompt,ListOrder from " & Configtbl.Rows(0)("ConfigValue").ToString().Trim() &
                                                            " where templateId = " & templateId, CONFIG.CONN_STRING_BOOK)
                            ' A successful query returns here, so the warning below appears only
                            ' when the Config lookup found nothing usable.
                            Return dt
                        End If
                    End If
                End If
                MessageBox.Show("Dado que no existe la tabla de configuración BookConfig.dbo.Config, debe crear el enlace al libro en el aplicativo y configurar", "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                MessageBox.Show("No se ha configurado la conexión al libro en el aplicativo", "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            MessageBox.Show("getConfigTable " & ex.TargetSite.Name & LINEBREAK & ex.Message, "LORVAVEX-" & CONFIG.NameApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return dt
    End Function
    ''' <summary>
    ''' getConfigTable follows the same lookup as getConfigTable2, but it returns the rows for every
    ''' template, sorted by ListOrder.
    ''' </summary>
    Public Shared Function getConfigTable() As DataTable
        Dim dt, Configtbl As DataTable
        dt = Nothing
        Try
            If CONFIG IsNot Nothing AndAlso CONFIG.CONN_STRING_BOOK <> String.Empty Then
                Configtbl = SqlHelper.ExecuteDatatable("select * from config where ConfigName = 'tabla_config'", CONFIG.CONN_STRING_BOOK)
                If Not Configtbl Is Nothing Then
                    If Configtbl.Rows.Count > 0 Then
                        If Configtbl.Rows(0)("ConfigValue").ToString().Trim() <> String.Empty Then
                            dt = SqlHelper.ExecuteDatatable("select HelpId,prompt,ListOrder from " & Configtbl.Rows(0)("ConfigValue").ToString().Trim() & " order by ListOrder", CONFIG.CONN_STRING_BOOK)
                            Return dt
                        End If
                    End If
                End If
                MessageBox.Show("Dado que no existe la tabla de configuración BookConfig.dbo.Config, debe crear el enlace al libro en el aplicativo y configurar", "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                MessageBox.Show("No se ha configurado la conexión al libro en el aplicativo", "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            MessageBox.Show("getConfigTable " & ex.TargetSite.Name & LINEBREAK & ex.Message, "LORVAVEX-" & CONFIG.NameApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' loadReportConfig adds one CTRL_PARTBOOK to the panel for each configured prompt, in
    ''' ListOrder order. Rows with a DBNull HelpId or prompt are skipped, and the label text is set
    ''' before addControl is called.
    ''' </summary>
    Public Shared Sub loadReportConfig(ByVal pnlAreatrabajo As Panel)
        Dim dt, Configtbl As DataTable
        dt = Nothing
        Try
            If CONFIG IsNot Nothing AndAlso CONFIG.CONN_STRING_BOOK <> String.Empty Then
                Configtbl = SqlHelper.ExecuteDatatable("select * from config where ConfigName = 'tabla_config'", CONFIG.CONN_STRING_BOOK)
                If Not Configtbl Is Nothing Then
                    If Configtbl.Rows.Count > 0 Then
                        If Configtbl.Rows(0)("ConfigValue").ToString().Trim() <> String.Empty Then
                            dt = SqlHelper.ExecuteDatatable("select HelpId,prompt,ListOrder from " & Configtbl.Rows(0)("ConfigValue").ToString().Trim() & " order by ListOrder", CONFIG.CONN_STRING_BOOK)
                            If Not dt Is Nothing Then
                                If dt.Rows.Count > 0 Then
                                    For Each RowPrompt As DataRow In dt.Rows()
                                        If Not IsDBNull(RowPrompt("HelpId")) Then
                                            If Not IsDBNull(RowPrompt("prompt")) Then
                                                With New CTRL_PARTBOOK(pnlAreatrabajo, RowPrompt)
                                                    .lblPrompt.Text = RowPrompt("prompt").ToString().Trim()
                                                    .addControl()
                                                End With
                                            End If
                                        End If
                                    Next RowPrompt

                                End If
                            End If
                            ' Once the table name is found, this returns even when the query gives
                            ' no rows, so an empty configuration adds no controls and shows no
                            ' warning.
                            Return
                        End If
                    End If
                End If
                MessageBox.Show("Dado que no existe la tabla de configuración BookConfig.dbo.Config, debe crear el enlace al libro en el aplicativo y configurar", "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                MessageBox.Show("No se ha configurado la conexión al libro en el aplicativo", "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            MessageBox.Show("getConfigTable " & ex.TargetSite.Name & LINEBREAK & ex.Message, "LORVAVEX-" & CONFIG.NameApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' getConfigReportBookId returns the BookId stored on the Config row named 'BookReport'. With
    ''' no connection or on error, no branch returns a value, so the result is the default 0.
    ''' </summary>
    Public Shared Function getConfigReportBookId() As Integer
        Try
            If CONFIG IsNot Nothing AndAlso CONFIG.CONN_STRING_BOOK <> String.Empty Then
                Return SqlHelper.ExecuteScalar("select BookId from Config where ConfigName = 'BookReport'", CONFIG.CONN_STRING_BOOK)
            Else
                MessageBox.Show("No se ha configurado la conexión al libro en el aplicativo", "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            MessageBox.Show("getConfigReportBookId " & ex.TargetSite.Name & LINEBREAK & ex.Message, "LORVAVEX-" & CONFIG.NameApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' insertPreguntainReport links one prompt to one report by inserting varFieldID, PromptId and
    ''' a NULL NombreUsuario into the report-variables table named in Config.
    ''' </summary>
    Public Shared Sub insertPreguntainReport(ByVal idReport As Integer, ByVal idPrompt As Integer)
        Dim query, TableEnc As String
        Try

            TableEnc = getConfigReportVarTableName()
            If TableEnc.Trim <> String.Empty Then
                query = "insert into " & TableEnc & " (varFieldID, PromptId, NombreUsuario) select " & idReport & "," & idPrompt & ",NULL"
                SqlHelper.ExecuteNonQuery(query, CONFIG.CONN_STRING_BOOK)
            Else
                MessageBox.Show("Verifique la configuración del libro: Config ConfigName = 'BookReportVariables'", "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Error insertPreguntainReport " & ex.TargetSite.Name & LINEBREAK & ex.Message, "LORVAVEX-" & CONFIG.NameApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' insertPromptsinReport writes one row per prompt of dtRepPrompts into the report-variables
    ''' table. It uses a positional VALUES list: report id, PromptId, prompt text, five flag values,
    ''' the promptinclude flag, and a final NULL. The target table must have exactly these ten
    ''' columns in that order. The input table must have the columns PromptId, prompt,
    ''' promptinclude, ListOrder and one column named prompt&lt;HelpId&gt; for each configured
    ''' HelpId. A missing column throws into the catch, and the rows already inserted remain.
    ''' </summary>
    Public Shared Sub insertPromptsinReport(ByVal idReport As Integer, ByVal dtRepPrompts As DataTable, ByVal templateId As Integer)

        Dim q As String = String.Empty
        Dim row As DataRow
        Dim i As Integer
        Dim TABLA_ENC As String
        Dim tab_configenc As DataTable
        ' These are five fixed slots for flag columns. An empty slot is written as NULL, so a
        ' template with fewer than five configured prompts still fills all five positions.
        Dim arrayCampos() As String = {String.Empty, String.Empty, String.Empty, String.Empty, String.Empty}
        Dim j As Integer
        Try

            If CONFIG IsNot Nothing AndAlso CONFIG.CONN_STRING_BOOK <> String.Empty Then
                If Not dtRepPrompts Is Nothing AndAlso dtRepPrompts.Rows.Count > 0 Then
                    TABLA_ENC = getConfigReportVarTableName()
                    If TABLA_ENC.Trim <> String.Empty Then
                        'busca los campos a almacenar en report Variables
                        tab_configenc = getConfigTable2(templateId)
                        ' Math.Min caps the count at five. With seven configured rows, only the
                        ' first five HelpIds become flag columns. With HelpIds 3 and 7, the slots
                        ' become prompt3, prompt7 and three empty slots.
                        For i = 0 To Math.Min(tab_configenc.Rows.Count, arrayCampos.Length) - 1
                            'llena el array de los campos a db de describe local table
                            arrayCampos(i) = "prompt" & tab_configenc.Rows(i)("HelpId")
                        Next
                        ' An empty filter keeps all current rows, leaving out deleted ones, and
                        ' sorts them by ListOrder, so the inserts follow that order.
                        Dim repPrompts() As DataRow = dtRepPrompts.Select(String.Empty, "ListOrder", DataViewRowState.CurrentRows)
                        For i = 0 To repPrompts.Length - 1
                            row = repPrompts(i)
                            q = String.Empty
                            For j = 0 To arrayCampos.Length - 1
                                'for each campo configenc comprueba si se activo en dttPromptReport el checkbox y lo marca con X
                                If arrayCampos(j).Trim <> String.Empty Then
                                    ' A flag is 'X' when the column holds True and '' when it
                                    ' holds False or DBNull. A comma is added before every value
                                    ' except the first. With prompt3 True and prompt7 DBNull, q
                                    ' becomes 'X','',NULL,NULL,NULL.
                                    q &= IIf(q.Trim = String.Empty, IIf(Not IsDBNull(row(arrayCampos(j))) AndAlso row(arrayCampos(j)) = True, "'X'", "''"), "," & IIf(Not IsDBNull(row(arrayCampos(j))) AndAlso row(arrayCampos(j)) = True, "'X'", "''"))
                                Else
                                    q &= IIf(q.Trim = String.Empty, "NULL", ",NULL")
                                End If
                            Next
                            ' PromptId goes through CLng, so a DBNull or non-numeric value throws
                            ' and stops the remaining rows.
                            SqlHelper.ExecuteNonQuery("insert into " & TABLA_ENC & " VALUES(" &
                                                      idReport & "," & CLng(row("PromptId")) & ",'" & Replace(row("prompt").ToString().Trim, "'", "''") & "'," & q & "," & IIf(Not IsDBNull(row("promptinclude")) AndAlso row("promptinclude") = True, "'X'", "''") & ",NULL" &
                                          ")", CONFIG.CONN_STRING_BOOK)
                        Next

                    Else
                        MessageBox.Show("Verifique la configuración del libro: Config ConfigName = 'BookReportVariables'", "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End If
                End If
            Else
                MessageBox.Show("No se ha configurado la conexión al libro en el aplicativo", "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            MessageBox.Show("insertPromptsinReport " & ex.TargetSite.Name & LINEBREAK & ex.Message, "LORVAVEX-" & CONFIG.NameApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try

    End Sub
    ''' <summary>
    ''' getConfigReportVarTableName returns the trimmed ConfigValue of the first Config row named
    ''' 'BookReportVariables', or an empty string when it is absent, blank, unconfigured or on
    ''' error. Every caller checks for the empty string before building SQL with it.
    ''' </summary>
    Public Shared Function getConfigReportVarTableName() As String
        Dim Configtbl As DataTable
        Dim TableEnc As String = String.Empty

        Try
            If CONFIG IsNot Nothing AndAlso CONFIG.CONN_STRING_BOOK <> String.Empty Then
                Configtbl = SqlHelper.ExecuteDatatable("select * from config where ConfigName = 'BookReportVariables'", CONFIG.CONN_STRING_BOOK)
                If Not Configtbl Is Nothing Then
                    If Configtbl.Rows.Count > 0 Then
                        If Configtbl.Rows(0)("ConfigValue").ToString().Trim() <> String.Empty Then
                            TableEnc = Configtbl.Rows(0)("ConfigValue").ToString().Trim()
                        End If
                    End If
                Else
                    TableEnc = String.Empty
                End If
            Else
                MessageBox.Show("No se ha configurado la conexión al libro en el aplicativo", "MINETRA - LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            MessageBox.Show("getConfigReportVarTableName " & ex.TargetSite.Name & LINEBREAK & ex.Message, "LORVAVEX-" & CONFIG.NameApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return TableEnc
    End Function
    ''' <summary>
    ''' getRecordByKey looks up the description returned by CloushCA.CLS_TAB_EST for helpId. It
    ''' returns Nothing when DESCRIP is blank. Otherwise it selects all rows of the table named by
    ''' TABNOM whose CAMPO1 column equals key, with quotes in key doubled.
    ''' </summary>
    Public Shared Function getRecordByKey(ByVal helpId As Integer, ByVal key As String) As DataTable
        Try
            Dim objTableEst As New CloushCA.CLS_TAB_EST(helpId)
            If Not objTableEst.DESCRIP.Trim.Length > 0 Then Return Nothing
            Dim strTabnom As String = objTableEst.TABNOM
            Dim strKey As String = objTableEst.CAMPO1
            If Not CONFIG Is Nothing AndAlso CONFIG.CONN_STRING_BOOK <> String.Empty Then
                Return SqlHelper.ExecuteDatatable("select * from " & strTabnom & " where " & strKey & "='" & Replace(key, "'", "''") & "'", CONFIG.CONN_STRING_BOOK)
            Else
                MessageBox.Show("No se ha configurado la conexión al libro en el aplicativo", "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return Nothing
            End If

        Catch ex As Exception
            MessageBox.Show("getRecordByKey " & ex.TargetSite.Name & LINEBREAK & ex.Message, "LORVAVEX-" & CONFIG.NameApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' getReportPrompts returns every report-variables row whose varFieldId equals Reportid. It
    ''' returns Nothing, after a warning or an error message, when the connection or the table name
    ''' is not configured or the query throws.
    ''' </summary>
    Public Shared Function getReportPrompts(ByVal Reportid As Integer) As DataTable
        Dim dt As DataTable
        Dim TableEnc As String
        dt = Nothing
        Try
            If CONFIG IsNot Nothing AndAlso CONFIG.CONN_STRING_BOOK <> String.Empty Then
                TableEnc = getConfigReportVarTableName()
                If TableEnc.Trim <> String.Empty Then
                    dt = SqlHelper.ExecuteDatatable("select * from " & TableEnc & " where varFieldId = " & Reportid, CONFIG.CONN_STRING_BOOK)
                    Return dt
                Else
                    MessageBox.Show("Verifique la configuración del libro. Conifg ConfigName = 'BookReportVariables'", "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Else
                MessageBox.Show("No se ha configurado la conexión al libro en el aplicativo", "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            MessageBox.Show("getReportPrompts " & ex.TargetSite.Name & LINEBREAK & ex.Message, "LORVAVEX-" & CONFIG.NameApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return dt
    End Function
End Class
End Namespace
