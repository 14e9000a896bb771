' Loads, saves and queries template configuration stored in a SQL Server database whose connection
' string comes from [GLOBAL].CONFIG, and builds CLS_ControlBase arrays from it. The constructor
' that takes an id reads the stored row through getTemplateConf. Save then picks insert for id 0
' or Update otherwise and, once an id exists, stamps it on each cached page and saves that page.
' Shared functions work without an instance: they list templates and views, fetch a template's
' three field tables, read and write help settings, and merge fixed entries with database rows
' into control arrays. Each method that opens a connection itself catches exceptions, shows a
' MessageBox and returns a failure value: Nothing, 0, False or an empty string.
Imports LORVAVEX.PROCNASA


Namespace eBook
Public Class CLS_PLANTILLA
    ''' <summary>
    ''' Cache behind TEMPLATEPAGESCOLLECTION. Save reads this field directly, so pages are saved
    ''' only if the property was read or set beforehand; while it is Nothing, Save writes no pages.
    ''' </summary>
    Private _templatePages As CLS_TEMPLATEENCPAGES()

    ''' <summary>
    ''' 0 means not yet stored: Save inserts when it is 0 and updates otherwise, and the page
    ''' collection and deletelog also key on this value.
    ''' </summary>
    Public Property CVE_DOC As Integer = 0

    Public Property TIPO_DOC As Integer = 0

    Public Property DESC_DOC As String = String.Empty

    ''' <summary>
    ''' Evaluated as each instance is created, so a new template carries the current user's login
    ''' until getTemplateData overwrites it with the stored value.
    ''' </summary>
    Public Property ULT_PASW As String = [GLOBAL].gUsuario.Login

    ''' <summary>
    ''' 256 stays unless the loaded row has a non-null ALTO_PNLENC; Update writes this number into
    ''' the template_longitud column.
    ''' </summary>
    Public Property ALTO_PNLENC As Integer = 256

    ''' <summary>
    ''' Copied from the loaded row when non-null and sent on insert; Update does not write it.
    ''' </summary>
    Public Property PLANTILLAPADRE As Integer = 0

    ''' <summary>
    ''' Like PLANTILLAPADRE, it is only loaded and inserted, never updated.
    ''' </summary>
    Public Property CVE_BLOQ As Integer = 0

    Public Property ESTATUS As Char = "A"c

    ''' <summary>
    ''' Only insert sends this value. getTemplateData does not read it and Update does not write it,
    ''' so a loaded instance keeps 0.
    ''' </summary>
    Public Property CommonTemplate As Integer = 0

    Public Property TEMPLATEPAGESCOLLECTION As CLS_TEMPLATEENCPAGES()
        Get
            ' The first read loads pages for the CVE_DOC current at that moment and caches them,
            ' so later changes to CVE_DOC do not reload them unless the setter is used. If
            ' getPageCollection returns Nothing, the next read tries again.
            If _templatePages Is Nothing Then
                _templatePages = CLS_TEMPLATEENCPAGES.getPageCollection(Me.CVE_DOC)
            End If
            Return _templatePages
        End Get
        Set(value As CLS_TEMPLATEENCPAGES())
            _templatePages = value
        End Set
    End Property

    ''' <summary>
    ''' Leaves every property at its default, including CVE_DOC 0, so a later Save goes through
    ''' insert.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Loads the stored row at once. If the id is not found or the query fails, a message is shown
    ''' and the other properties keep their defaults, but CVE_DOC keeps the given id, so Save would
    ''' take the Update path.
    ''' </summary>
    Public Sub New(CVE_DOC As Integer)
        Me.CVE_DOC = CVE_DOC
        getTemplateData()
    End Sub
    Private Sub getTemplateData()
        Dim _dt As DataTable
        Try
            _dt = CLS_PLANTILLA.getTemplateConf(Me.CVE_DOC)
            ' Only the first row is read; any extra rows are ignored. A Nothing table (query
            ' error) and an empty one both give the not-found message.
            If Not _dt Is Nothing AndAlso _dt.Rows.Count > 0 Then
                ' Numeric columns are copied only when not DBNull, so their defaults survive
                ' otherwise; the text columns go through ToString, which turns DBNull into an
                ' empty string.
                If Not IsDBNull(_dt.Rows(0)("TIPO_DOC")) Then
                    Me.TIPO_DOC = _dt.Rows(0)("TIPO_DOC")
                End If
                Me.DESC_DOC = _dt.Rows(0)("DESC_DOC").ToString.Trim
                Me.ULT_PASW = _dt.Rows(0)("ULT_PASW").ToString.Trim
                If Not IsDBNull(_dt.Rows(0)("ALTO_PNLENC")) Then
                    Me.ALTO_PNLENC = _dt.Rows(0)("ALTO_PNLENC")
                End If
                If Not IsDBNull(_dt.Rows(0)("PLANTILLAPADRE")) Then
                    Me.PLANTILLAPADRE = _dt.Rows(0)("PLANTILLAPADRE")
                End If
                If Not IsDBNull(_dt.Rows(0)("CVE_BLOQ")) Then
                    Me.CVE_BLOQ = _dt.Rows(0)("CVE_BLOQ")
                End If
                ' A String assigned to the Char property keeps its first character, e.g. "AB"
                ' becomes "A"c.
                Me.ESTATUS = _dt.Rows(0)("ESTATUS").ToString.Trim
            Else
                MessageBox.Show("La plantilla solicitada no existe.", "Error Base de Conocimiento", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            ' ex.TargetSite names the method that threw, which may be a library method rather than
            ' this Sub.
            MessageBox.Show("Error en la función " & ex.TargetSite.Name & ". " & ex.Message, "Error Aplicación", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Public Function Save() As Integer
        Dim _result As Integer
        Try
            ' insert returns the new id or 0, and that value replaces CVE_DOC. Example: insert
            ' returns 57, so CVE_DOC becomes 57 and each page below gets TEMPLATEID 57.
            If Me.CVE_DOC = 0 Then
                _result = insert()
                Me.CVE_DOC = _result
            Else
                _result = Update()
            End If
            ' Update normally returns 0, so the pages are saved whenever the template has an id;
            ' after a failed insert it has none and they are not saved.
            If Me.CVE_DOC > 0 Then
                If _templatePages IsNot Nothing AndAlso _templatePages.Length > 0 Then
                    Dim _pageclass As CLS_TEMPLATEENCPAGES
                    For Each _pageclass In _templatePages
                        ' Null slots in the array are skipped; every other page is pointed at this
                        ' template before its own save.
                        If Not _pageclass Is Nothing Then
                            _pageclass.TEMPLATEID = Me.CVE_DOC
                            _pageclass.save()
                        End If
                    Next
                End If
            End If
            Return _result
        Catch ex As Exception
            ' On any exception the Function ends without a Return, so it yields 0, and pages after
            ' the failing one are not saved.
            MessageBox.Show("Error en la función " & ex.TargetSite.Name & ". " & ex.Message, "Error Aplicación", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    Public Function insert() As Integer
        Dim _result As Integer
        Try
            ' There are two preconditions, each with its own message: the global configuration
            ' must exist with a non-blank connection string, and the description must not be
            ' blank. If either fails, the Function returns 0.
            If Not [GLOBAL].CONFIG Is Nothing AndAlso [GLOBAL].CONFIG.CONN_STRING_BOOK.Trim <> String.Empty Then
                If Me.DESC_DOC.Trim <> String.Empty Then
                    Dim mDT As New System.Data.DataTable
                    Using mConn As New SqlClient.SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
                        ' 'insert' is a literal final argument; the other eight values are passed
                        ' positionally as parameters, in the order written here.
                        Dim mCMD As New SqlClient.SqlCommand("eb_saveplantilla @TIPO_DOC,@DESC_DOC,@ULT_PASW,@ALTO_PNLENC,@PLANTILLAPADRE,@CVE_BLOQ,@ESTATUS,@CommonTemplate,'insert'", mConn)
                        mCMD.CommandType = CommandType.Text
                        mCMD.Parameters.AddWithValue("@TIPO_DOC", Me.TIPO_DOC)
                        ' Mid keeps at most the first 20 characters: a 26-character description is
                        ' sent as its first 20, and shorter ones go unchanged.
                        mCMD.Parameters.AddWithValue("@DESC_DOC", Mid(Me.DESC_DOC, 1, 20))
                        ' An unset ULT_PASW is sent as an empty string.
                        mCMD.Parameters.AddWithValue("@ULT_PASW", If(Me.ULT_PASW, String.Empty))
                        mCMD.Parameters.AddWithValue("@ALTO_PNLENC", Me.ALTO_PNLENC)
                        mCMD.Parameters.AddWithValue("@PLANTILLAPADRE", Me.PLANTILLAPADRE)
                        mCMD.Parameters.AddWithValue("@CVE_BLOQ", Me.CVE_BLOQ)
                        mCMD.Parameters.AddWithValue("@ESTATUS", Me.ESTATUS.ToString)
                        mCMD.Parameters.AddWithValue("@CommonTemplate", Me.CommonTemplate)
                        ' The connection is not opened beforehand, so Fill opens and closes it
                        ' itself; the Using block disposes it afterwards.
                        Dim mAdapter As New SqlClient.SqlDataAdapter(mCMD)
                        mAdapter.Fill(mDT)
                    End Using
                    If Not mDT Is Nothing Then
                        If mDT.Rows.Count > 0 Then
                            ' The new id is taken from the first column of the first returned row.
                            ' It is accepted only when it is non-null, numeric and above 0; a
                            ' result of 0, text or no row at all falls through to the final
                            ' Return.
                            If Not IsDBNull(mDT.Rows(0)(0)) AndAlso IsNumeric(mDT.Rows(0)(0)) AndAlso CInt(mDT.Rows(0)(0)) > 0 Then
                                Return mDT.Rows(0)(0)
                            End If
                        End If
                    End If
                Else
                    MessageBox.Show("Tiene que capturar el nombre de la plantilla.", "Error Base de Conocimiento", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("La clase no ha sido inicializada.", "Error Base de Conocimiento", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' _result is never assigned, so every path that reaches this line returns 0.
            Return _result
        Catch ex2 As Exception
            ' This message has no caption, unlike the other handlers, and the Function returns 0.
            MessageBox.Show("Error en la función insert. " & ex2.Message)
        End Try
    End Function
    ''' <summary>
    ''' Writes only the description and ALTO_PNLENC into ebook.TEMPLATECONFIGS, for the row whose id
    ''' equals CVE_DOC; the other properties are not written.
    ''' </summary>
    Public Function Update() As Integer
        Try
            Dim mResult As Integer
            ' Nothing checks [GLOBAL].CONFIG here first, so a missing configuration ends in the
            ' Catch with a 0 result.
            Using mConn As New SqlClient.SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
                ' The two numbers are concatenated into the text as integers, while the
                ' description goes through @template_desc. For example, ALTO_PNLENC 300 and
                ' CVE_DOC 57 give "template_longitud=300 where id=57".
                Dim mCMD As New SqlClient.SqlCommand("update ebook.TEMPLATECONFIGS set template_desc=@template_desc,template_longitud=" & Me.ALTO_PNLENC & " where id=" & Me.CVE_DOC, mConn)
                mCMD.CommandType = CommandType.Text
                mCMD.Parameters.AddWithValue("@template_desc", If(Me.DESC_DOC, String.Empty))
                mConn.Open()
                ' ExecuteScalar returns Nothing when the statement yields no result set, and
                ' Nothing converts to 0 in the Integer.
                mResult = mCMD.ExecuteScalar()
            End Using
            Return mResult
        Catch ee As Exception
            MessageBox.Show("Error en la función " & ee.TargetSite.Name & ". " & ee.Message, "Error Aplicación", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' For an id above 0 it runs two steps: CLS_CONFIGIMPORTEXCEL.deleteConfig, then
    ''' eb_save_import_configuration with CVE_DOC passed twice and 4 as the third argument. It
    ''' returns that procedure's scalar result converted to Integer.
    ''' </summary>
    Public Function deletelog() As Integer
        Try
            If Me.CVE_DOC > 0 Then
                CLS_CONFIGIMPORTEXCEL.deleteConfig(Me.CVE_DOC)
                ' If deleteConfig throws, the procedure never runs and the Catch leaves the result
                ' at 0.
                Return DataAccess.SqlHelper.ExecuteScalar("eb_save_import_configuration " & Me.CVE_DOC & "," & Me.CVE_DOC & ",4", [GLOBAL].CONFIG.CONN_STRING_BOOK)
            Else
                ' An id of 0 or below only shows this message, and the Function returns 0.
                MessageBox.Show("El identificador no debe ser cero.", "Error Aplicación", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ee As Exception
            MessageBox.Show("Error en la función " & ee.TargetSite.Name & ". " & ee.Message, "Error Aplicación", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Reads one template's configuration through eb_get_template_conf. It returns the filled
    ''' table, which is empty when no row matches, or Nothing after an error.
    ''' </summary>
    Public Shared Function getTemplateConf(CVE_DOC As Integer) As DataTable
        Dim _dt As New DataTable
        Dim mSQL As String
        Dim mCMD As SqlClient.SqlCommand
        Dim _conn As SqlClient.SqlConnection
        Dim mAdapter As SqlClient.SqlDataAdapter
        getTemplateConf = Nothing
        Try
            ' The id is concatenated as an Integer, giving text such as "eb_get_template_conf 57".
            mSQL = "eb_get_template_conf " & CVE_DOC
            _conn = New SqlClient.SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
            _conn.Open()
            mCMD = New SqlClient.SqlCommand
            mCMD.Connection = _conn
            mCMD.CommandType = CommandType.Text
            mCMD.CommandText = mSQL
            mAdapter = New SqlClient.SqlDataAdapter(mCMD)
            mAdapter.Fill(_dt)
            getTemplateConf = _dt
        Catch ee As Exception
            MessageBox.Show("Error en la función " & ee.TargetSite.Name & ". " & ee.Message, "Error Aplicación", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' _conn stays Nothing if creating it threw, so this check keeps Finally from throwing
            ' a second exception.
            If _conn IsNot Nothing Then _conn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Fills one DataSet from three procedures on a single open connection and names the tables
    ''' CAMPOSCAPTURA, IMAGENES and TEXTOS, in that order. getControlCollection's Select Case
    ''' depends on these names. Returns Nothing after any error.
    ''' </summary>
    Public Shared Function getTemplateFieldsInfo(CVE_DOC As Integer) As DataSet
        Dim _myConn As SqlClient.SqlConnection
        Dim mCMD As SqlClient.SqlCommand
        Dim mSql As String
        Dim mDs As New DataSet
        getTemplateFieldsInfo = Nothing
        Try
            _myConn = New SqlClient.SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
            _myConn.Open()
            mCMD = New SqlClient.SqlCommand
            mCMD.Connection = _myConn
            mCMD.CommandType = System.Data.CommandType.Text
            mSql = "eb_getTemplateFields " & CVE_DOC
            mCMD.CommandText = mSql
            Dim mAdapter As New SqlClient.SqlDataAdapter(mCMD)
            mAdapter.Fill(mDs, "CAMPOSCAPTURA")
            mSql = "eb_getTemplateImage " & CVE_DOC
            ' The same command object is reused; setting CommandText before each new adapter
            ' points it at the next procedure.
            mCMD.CommandText = mSql
            Dim mAdapter2 As New SqlClient.SqlDataAdapter(mCMD)
            mAdapter2.Fill(mDs, "IMAGENES")
            mSql = "eb_getTemplateText " & CVE_DOC
            mCMD.CommandText = mSql
            Dim mAdapter1 As New SqlClient.SqlDataAdapter(mCMD)
            mAdapter1.Fill(mDs, "TEXTOS")
            Return mDs
        Catch ee As Exception
            MessageBox.Show("Error en la función " & ee.TargetSite.Name & ". " & ee.Message, "Error Aplicación", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If _myConn IsNot Nothing Then _myConn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Does the same three reads as the one-argument overload, each also given tipo_sec as a second
    ''' argument; getControlCollection calls it with "ENCABEZADO".
    ''' </summary>
    Public Shared Function getTemplateFieldsInfo(CVE_DOC As Integer, tipo_sec As String) As DataSet
        Dim _myConn As SqlClient.SqlConnection
        Dim mCMD As SqlClient.SqlCommand
        Dim mSql As String
        Dim mDs As New DataSet
        getTemplateFieldsInfo = Nothing
        Try
            _myConn = New SqlClient.SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
            _myConn.Open()
            mCMD = New SqlClient.SqlCommand
            mCMD.Connection = _myConn
            mCMD.CommandType = System.Data.CommandType.Text
            ' The parameter is added once and stays on the reused command, so all three procedure
            ' texts can refer to @tipo_sec. A Nothing argument is sent as an empty string.
            mCMD.Parameters.AddWithValue("@tipo_sec", If(tipo_sec, String.Empty))
            mSql = "eb_getTemplateFields " & CVE_DOC & ",@tipo_sec"
            mCMD.CommandText = mSql
            Dim mAdapter As New SqlClient.SqlDataAdapter(mCMD)
            mAdapter.Fill(mDs, "CAMPOSCAPTURA")
            mSql = "eb_getTemplateImage " & CVE_DOC & ",@tipo_sec"
            mCMD.CommandText = mSql
            Dim mAdapter2 As New SqlClient.SqlDataAdapter(mCMD)
            mAdapter2.Fill(mDs, "IMAGENES")
            mSql = "eb_getTemplateText " & CVE_DOC & ",@tipo_sec"
            mCMD.CommandText = mSql
            Dim mAdapter1 As New SqlClient.SqlDataAdapter(mCMD)
            mAdapter1.Fill(mDs, "TEXTOS")
            Return mDs
        Catch ee As Exception
            MessageBox.Show("Error en la función " & ee.TargetSite.Name & ". " & ee.Message, "Error Aplicación", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If _myConn IsNot Nothing Then _myConn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Lists template_id and template_desc for templates whose parent_template_id is null or 0,
    ''' sorted by description. isNull maps null to 0, so both cases count as having no parent.
    ''' </summary>
    Public Shared Function GetAllPlantillas() As DataTable
        Dim _dt As New DataTable
        Dim mSQL As String
        Dim mCMD As SqlClient.SqlCommand
        Dim _conn As SqlClient.SqlConnection
        Dim mAdapter As SqlClient.SqlDataAdapter
        GetAllPlantillas = Nothing
        Try
            mSQL = "select template_id,template_desc from ebook.TEMPLATECONFIGS where isNull(parent_template_id,0)=0 order by template_desc"
            _conn = New SqlClient.SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
            _conn.Open()
            mCMD = New SqlClient.SqlCommand
            mCMD.Connection = _conn
            mCMD.CommandType = CommandType.Text
            mCMD.CommandText = mSQL
            mAdapter = New SqlClient.SqlDataAdapter(mCMD)
            mAdapter.Fill(_dt)
            GetAllPlantillas = _dt
        Catch ee As Exception
            MessageBox.Show("Error en la función " & ee.TargetSite.Name & ". " & ee.Message, "Error Aplicación", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If _conn IsNot Nothing Then _conn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Returns only the descriptions, sorted, of every row whose id is not 0, with or without a
    ''' parent; returns Nothing after an error.
    ''' </summary>
    Public Shared Function GetAllDescPlantillas() As DataTable
        Dim _dt As New DataTable
        Dim mSQL As String
        Dim mCMD As SqlClient.SqlCommand
        Dim _conn As SqlClient.SqlConnection
        Dim mAdapter As SqlClient.SqlDataAdapter
        GetAllDescPlantillas = Nothing
        Try
            mSQL = "select template_desc from ebook.TEMPLATECONFIGS where id<>0 order by template_desc"
            _conn = New SqlClient.SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
            _conn.Open()
            mCMD = New SqlClient.SqlCommand
            mCMD.Connection = _conn
            mCMD.CommandType = CommandType.Text
            mCMD.CommandText = mSQL
            mAdapter = New SqlClient.SqlDataAdapter(mCMD)
            mAdapter.Fill(_dt)
            GetAllDescPlantillas = _dt
        Catch ee As Exception
            MessageBox.Show("Error en la función " & ee.TargetSite.Name & ". " & ee.Message, "Error Aplicación", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If _conn IsNot Nothing Then _conn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Looks up the help entry for one field of a template through eb_getHelpInfo. It returns the
    ''' trimmed HELP_DESC of the first row and passes HELP_TAB_ID back through tabId.
    ''' </summary>
    Public Shared Function getHelpConf(templateCode As Integer, fieldName As String, ByRef tabId As Integer) As String
        ' templateCode goes into the text as a number, and fieldName goes in as the @fieldName
        ' parameter.
        Dim mSql As String = "eb_getHelpInfo " & templateCode & ",@fieldName"
        Dim mCMD As SqlClient.SqlCommand
        Dim mConn As SqlClient.SqlConnection
        Dim mTable As New DataTable
        Dim mRow As DataRow
        Try
            ' tabId is reset before anything can fail, so an error or no row leaves it at 0 with
            ' an empty result. A DBNull HELP_TAB_ID fails the Integer conversion and lands in the
            ' Catch, which gives the same 0 and empty string.
            tabId = 0
            mConn = New SqlClient.SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
            mConn.Open()
            mCMD = New SqlClient.SqlCommand
            mCMD.Connection = mConn
            mCMD.CommandType = CommandType.Text
            mCMD.CommandText = mSql
            mCMD.Parameters.AddWithValue("@fieldName", If(fieldName, String.Empty))
            Dim mAdapter As New SqlClient.SqlDataAdapter(mCMD)
            mAdapter.Fill(mTable)
            If mTable.Rows.Count > 0 Then
                mRow = mTable.Rows(0)
                tabId = mRow("HELP_TAB_ID")
                getHelpConf = mRow("HELP_DESC").ToString.Trim
            Else
                getHelpConf = String.Empty
            End If
        Catch ex As Exception
            MessageBox.Show("Error en la función " & ex.TargetSite.Name & ". " & ex.Message, "Error Aplicación", MessageBoxButtons.OK, MessageBoxIcon.Error)
            getHelpConf = String.Empty
        Finally
            If mConn IsNot Nothing Then mConn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Calls eb_saveHelpInfo with tabId, template code and field name, in that order. The two
    ''' numbers are written into the text; the field name goes in as a parameter.
    ''' </summary>
    Public Shared Function SaveHelpConf(templateCode As Integer, fieldName As String, tabId As Integer) As Boolean
        Dim mSql As String = "eb_saveHelpInfo  " & tabId & "," & templateCode & ",@fieldName"
        Dim mCMD As SqlClient.SqlCommand
        Dim mConn As SqlClient.SqlConnection
        Dim mTable As New DataTable
        Try
            mConn = New SqlClient.SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
            mConn.Open()
            mCMD = New SqlClient.SqlCommand
            mCMD.Connection = mConn
            mCMD.CommandType = CommandType.Text
            mCMD.CommandText = mSql
            mCMD.Parameters.AddWithValue("@fieldName", If(fieldName, String.Empty))
            Dim mAdapter As New SqlClient.SqlDataAdapter(mCMD)
            ' Fill only runs the procedure and any returned rows are ignored, so True means only
            ' that no exception occurred.
            mAdapter.Fill(mTable)
            Return True
        Catch ex As Exception
            MessageBox.Show("Error en la función " & ex.TargetSite.Name & ". " & ex.Message, "Error Aplicación", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            If mConn IsNot Nothing Then mConn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Checks whether value appears in the source column of help table tabId. It works in three
    ''' steps on one open connection: read the help configuration, resolve the table and column
    ''' names in SQL Server, then query that table.
    ''' </summary>
    Public Shared Function isInHelpTable(value As String, tabId As Integer) As Boolean
        Dim mSql As String = "eb_getHelpTableData " & tabId & ",1000"
        Dim mCMD As SqlClient.SqlCommand
        Dim mConn As SqlClient.SqlConnection
        Dim mTable As New DataTable
        Dim mFilterTable As New DataTable
        Try
            mConn = New SqlClient.SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
            mConn.Open()
            mCMD = New SqlClient.SqlCommand
            mCMD.Connection = mConn
            mCMD.CommandType = CommandType.Text
            mCMD.CommandText = mSql
            Dim mAdapter As New SqlClient.SqlDataAdapter(mCMD)
            mAdapter.Fill(mTable)
            ' Only the first configuration row is read; with no row the answer is False.
            If mTable.Rows.Count > 0 Then
                Dim mRow As DataRow = mTable.Rows(0)
                Dim mTableName As String = mRow("HELP_TABLE_SOURCE").ToString.Trim
                Dim mFieldName As String = mRow("HELP_SOURCE_FIELD").ToString.Trim
                ' ToString turns DBNull into an empty string, so a missing source table or field
                ' also gives False. Or evaluates both sides, which is harmless since both are
                ' Strings.
                If mTableName.Length = 0 Or mFieldName.Length = 0 Then
                    Return False
                Else
                    Dim mNameTable As New DataTable
                    Dim mCMD2 As New SqlClient.SqlCommand
                    mCMD2.Connection = mConn
                    mCMD2.CommandType = CommandType.Text
                    ' OBJECT_ID resolves the stored table name and QUOTENAME brackets each part,
                    ' while sys.columns confirms the column exists on that table.
                    ' PARSENAME(@fieldName, 1) keeps the last dotted part. Example: source
                    ' dbo.Items and field Items.Code give TABLE_NAME [dbo].[Items] and FIELD_NAME
                    ' [Code].
                    mCMD2.CommandText = "select QUOTENAME(OBJECT_SCHEMA_NAME(OBJECT_ID(@tableName))) + '.' + QUOTENAME(OBJECT_NAME(OBJECT_ID(@tableName))) as TABLE_NAME, " &
                        "(select QUOTENAME(c.name) from sys.columns c where c.object_id = OBJECT_ID(@tableName) and c.name = PARSENAME(@fieldName, 1)) as FIELD_NAME"
                    mCMD2.Parameters.AddWithValue("@tableName", mTableName)
                    mCMD2.Parameters.AddWithValue("@fieldName", mFieldName)
                    Dim mAdapter2 As New SqlClient.SqlDataAdapter(mCMD2)
                    mAdapter2.Fill(mNameTable)
                    ' A table that does not exist makes TABLE_NAME null, and a column absent from
                    ' it makes FIELD_NAME null. Either case returns False before the table is
                    ' queried.
                    If mNameTable.Rows.Count = 0 OrElse IsDBNull(mNameTable.Rows(0)("TABLE_NAME")) OrElse IsDBNull(mNameTable.Rows(0)("FIELD_NAME")) Then
                        Return False
                    End If
                    mTableName = mNameTable.Rows(0)("TABLE_NAME").ToString
                    mFieldName = mNameTable.Rows(0)("FIELD_NAME").ToString
                    ' Only the bracketed names from the lookup enter the text, while value stays a
                    ' parameter, e.g. select * from [dbo].[Items] where [Code]=@value.
                    mSql = "select * from " & mTableName & " where " & mFieldName & "=@value"
                    Dim mCMD1 As New SqlClient.SqlCommand
                    mCMD1.Connection = mConn
                    mCMD1.CommandType = CommandType.Text
                    mCMD1.CommandText = mSql
                    ' A Nothing value is compared as an empty string.
                    mCMD1.Parameters.AddWithValue("@value", If(value, String.Empty))
                    Dim mAdapter1 As New SqlClient.SqlDataAdapter(mCMD1)
                    mAdapter1.Fill(mFilterTable)
                    ' One matching row is enough; further matches do not change the result.
                    If mFilterTable.Rows.Count > 0 Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Else
                Return False
            End If

        Catch ex As Exception
            MessageBox.Show("Error en la función " & ex.TargetSite.Name & ". " & ex.Message, "Error Aplicación", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            If mConn IsNot Nothing Then mConn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Returns the table from eb_views_fromTemplate for the given id, or Nothing after an error.
    ''' </summary>
    Public Shared Function getAllVistasfromTemplate(TemplateID As Integer) As DataTable
        Dim mDatatable As New DataTable
        Dim mConn As SqlClient.SqlConnection
        Dim mCmd As SqlClient.SqlCommand
        Dim mSQL As String = String.Empty
        getAllVistasfromTemplate = Nothing
        Try
            mSQL = "eb_views_fromTemplate " & TemplateID
            mConn = New SqlClient.SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
            mConn.Open()
            mCmd = New SqlClient.SqlCommand
            mCmd.Connection = mConn
            mCmd.CommandType = CommandType.Text
            mCmd.CommandText = mSQL
            Dim mAdapter As New SqlClient.SqlDataAdapter(mCmd)
            mAdapter.Fill(mDatatable)
            getAllVistasfromTemplate = mDatatable
        Catch ex As Exception
            MessageBox.Show("Error en la función " & ex.TargetSite.Name & ". " & ex.Message, "Error Aplicación", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If mConn IsNot Nothing Then mConn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Builds the fixed entries that getControlCollection puts before the database fields.
    ''' _result(8) declares nine slots, indexes 0 to 8. The loop fills each slot with a new
    ''' CLS_ControlBase whose Descripcion, Nombre and TipoCampo come from the matching Case; the
    ''' other properties keep their defaults.
    ''' </summary>
    Shared Function getEncFixedFields() As CLS_ControlBase()
        Dim mControl As CLS_ControlBase
        Dim _result(8) As CLS_ControlBase
        Dim i As Integer
        Dim j As Integer
        getEncFixedFields = Nothing
        Try
            ' j is the last index, 8, taken from the array length so the loop covers every slot.
            j = _result.Length - 1
            For i = 0 To j
                _result(i) = New CLS_ControlBase
                mControl = _result(i)
                Select Case i
                    Case 0
                        mControl.Descripcion = "Descripción"
                        mControl.Nombre = "DESC_DOC"
                        ' These TipoCampo strings are the same ones getControlCollection assigns
                        ' to database rows.
                        mControl.TipoCampo = "TEXTOS"
                    Case 1
                        mControl.Descripcion = "Estatus (Liberado/En Desarrollo)"
                        mControl.Nombre = "ESTATUS_DOC"
                        mControl.TipoCampo = "TEmpLista"
                    Case 2
                        mControl.Descripcion = "Tipo (Factibilidad/Cambios)"
                        mControl.Nombre = "TIPO_DOC"
                        mControl.TipoCampo = "TEmpLista"
                    Case 3
                        mControl.Descripcion = "Plantilla Padre (SOLO PROGRAMADORES)"
                        mControl.Nombre = "PARENTTID"
                        mControl.TipoCampo = "CAMPOSCAPTURA"
                    Case 4
                        mControl.Descripcion = "Bloqueo (SOLO PROGRAMADORES)"
                        mControl.Nombre = "ESTA_BLOQ"
                        mControl.TipoCampo = "CAMPOSCAPTURA"
                    Case 5
                        mControl.Descripcion = "Altura Panel de Encabezado"
                        mControl.Nombre = "ALTO_PNLENC"
                        mControl.TipoCampo = "TEXTOS"
                    Case 6
                        mControl.Descripcion = "Versión (Solo Programadores)"
                        mControl.Nombre = "VERSION"
                        mControl.TipoCampo = "TEXTOS"
                    Case 7
                        mControl.Descripcion = "FecIni (Solo Programadores)"
                        mControl.Nombre = "FCH_INIDES"
                        mControl.TipoCampo = "TEXTOS"
                    Case 8
                        mControl.Descripcion = "FecFin (Solo Programadores)"
                        mControl.Nombre = "FCH_FINDES"
                        mControl.TipoCampo = "TEXTOS"
                End Select
                ' This clears only the local reference; the array slot still holds the object.
                mControl = Nothing
            Next
            Return _result
        Catch ex As Exception
            MessageBox.Show("Error en la función " & ex.TargetSite.Name & ". " & ex.Message, "Error Aplicación", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Builds the control list for a template's ENCABEZADO section: optionally the nine fixed
    ''' entries, then one CLS_ControlBase per row of the CAMPOSCAPTURA, IMAGENES and TEXTOS tables,
    ''' in the order the DataSet holds them. Returns Nothing after an error, including when
    ''' getTemplateFieldsInfo returned Nothing and the loop over mDs.Tables throws.
    ''' </summary>
    Public Shared Function getControlCollection(template_id As Integer, withFixedFields As Boolean) As CLS_ControlBase()
        ' mList(-1) is an empty array of length 0, so without fixed entries the first appended row
        ' lands at index 0.
        Dim mList(-1) As CLS_ControlBase
        ' CurrIDX numbers only database rows and keeps counting across all three tables: three
        ' capture rows get 0 to 2 and the first image gets 3. The fixed entries keep their default
        ' ID.
        Dim CurrIDX As Integer = 0
        getControlCollection = Nothing
        Try
            Dim _mdt As New DataTable
            _mdt.Columns.Add("Id", GetType(Integer))
            _mdt.Columns.Add("TipoCampo", GetType(String))     ''0
            _mdt.Columns.Add("Obligatorio", GetType(Boolean))   ''1
            _mdt.Columns.Add("Tamano", GetType(Integer))        ''2
            _mdt.Columns.Add("Posicion", GetType(Integer))      ''3
            _mdt.Columns.Add("Color", GetType(String))          ''4
            _mdt.Columns.Add("Fuente", GetType(String))         ''5
            _mdt.Columns.Add("Seccion", GetType(Integer))       ''6
            _mdt.Columns.Add("DefValue", GetType(String))       ''7
            _mdt.Columns.Add("HourType", GetType(Boolean))      ''8
            _mdt.Columns.Add("BNGTABLE", GetType(Integer))      ''9
            _mdt.Columns.Add("CAMPAPARTIR", GetType(String))    ''10
            _mdt.Columns.Add("ESLIBRERIA", GetType(Boolean))    ''11
            _mdt.Columns.Add("ESESTRUCTURA", GetType(Boolean))    ''12
            _mdt.Columns.Add("NIVELARBOL", GetType(Integer))    ''13
            _mdt.Columns.Add("CVE_CAMPO", GetType(Integer))     ''14
            _mdt.Columns.Add("CAMPOPADRE", GetType(String))     ' 15
            _mdt.Columns.Add("TABLAVALPADRE", GetType(Integer)) ' 16 NOMBRE DE LA TABLA DE VALORES DEL CAMPO PADRE.
            _mdt.Columns.Add("DESCTABPADRE", GetType(String)) ' 17 NOMBRE DE LA DESCRIPCION DE LA TABLA PADRE.
            _mdt.Columns.Add("WIDTH", GetType(String))          ' 18
            _mdt.Columns.Add("OCULTO", GetType(Boolean))        ' 19
            _mdt.Columns.Add("SOLOLECTURA", GetType(Boolean))   '20
            _mdt.Columns.Add("LABEL", GetType(String))          ''21
            _mdt.Columns.Add("TOOLTIP", GetType(String))        ''22
            _mdt.Columns.Add("TABINDEX", GetType(Integer))      ''23
            _mdt.Columns.Add("HASHELP", GetType(Boolean))       ''24
            _mdt.Columns.Add("ESMULTIPLE", GetType(Boolean))    ''25
            _mdt.Columns.Add("TESTVALUE", GetType(String))       ''26
            _mdt.Columns.Add("HELP_TABLEID", GetType(String))   ''27
            _mdt.Columns.Add("HELP_TABLENAME", GetType(String))   ''28
            _mdt.Columns.Add("HELP_TABLEFIELD", GetType(String))   ''29
            _mdt.Columns.Add("DUPLICADO", GetType(Boolean))   ''30
            _mdt.Columns.Add("LONGITUD", GetType(Integer))   ''31
            _mdt.Columns.Add("TEXTPLAIN", GetType(String))   ''32
            _mdt.Columns.Add("NEXTLINE", GetType(Boolean))   ''33
            _mdt.Columns.Add("FIELD_ORDEN", GetType(Integer))   ''34
            Dim mDs As DataSet = CLS_PLANTILLA.getTemplateFieldsInfo(template_id, "ENCABEZADO")
            If withFixedFields Then
                mList = getEncFixedFields()
            End If
            For Each dt As DataTable In mDs.Tables
                Dim mRow As DataRow
                Dim tableName As String = dt.TableName.Trim.ToUpper
                ' Table names are compared trimmed and upper-cased, and a table with any other
                ' name is skipped.
                Select Case tableName
                    Case "CAMPOSCAPTURA"
                        For Each mRow In mDs.Tables(dt.TableName).Rows
                            ' ReDim Preserve to upper bound Length grows the array by one: 9
                            ' entries become 10, and the new row goes at index 9.
                            ReDim Preserve mList(mList.Length)
                            mList(mList.Length - 1) = New CLS_ControlBase
                            With mList(mList.Length - 1)
                                .ID = CurrIDX
                                ' A row is "TEmpLista" only when ESLIBRERIA is non-null and equals
                                ' 1; null or any other value gives "CAMPOSCAPTURA".
                                .TipoCampo = IIf(CBool(Not IsDBNull(mRow("ESLIBRERIA")) AndAlso mRow("ESLIBRERIA") = 1), "TEmpLista", "CAMPOSCAPTURA")
                                .Descripcion = mRow("NOMBRE").ToString.Trim
                                .Obligatorio = mRow("OBLIGATORIO").ToString.Trim
                                ' Each IIf falls back to a fixed default when the column is
                                ' DBNull. IIf evaluates both branches, which is harmless here
                                ' because neither has side effects.
                                .Configuracion = IIf(Not IsDBNull(mRow("CONFIGURACION")), mRow("CONFIGURACION"), 0)
                                .Campo_Padre = mRow("CAMPOPADRE").ToString.Trim
                                .Campo_Filtro = mRow("CAMPOFILTRO").ToString.Trim
                                .Tabla_BNG = IIf(Not IsDBNull(mRow("TABLA_BNG")), mRow("TABLA_BNG"), 0)
                                .Nombre_Campo_BNG = mRow("NOMBRE_CAMPO_BNG").ToString.Trim
                                .Es_Campo_Llave_BNG = mRow("ES_CAMPO_LLAVE_BNG").ToString.Trim
                                .ID_Plantilla = IIf(Not IsDBNull(mRow("Id_Template")), mRow("Id_Template"), 0)
                                .Oculto = mRow("Oculto").ToString.Trim
                                .SoloLectura = mRow("SoloLectura").ToString.Trim
                                ' Capture fields default to Longitud 50 and Width 112 when those
                                ' columns are null.
                                .Longitud = IIf(Not IsDBNull(mRow("Longitud")), mRow("Longitud"), 50)
                                .Width = IIf(Not IsDBNull(mRow("WIDTH")), mRow("WIDTH"), 112)
                                ' Without a stored TABINDEX the value is CurrIDX * 4, so the third
                                ' database row (CurrIDX 2) gets 8.
                                .TabIndex = IIf(Not IsDBNull(mRow("TABINDEX")), mRow("TABINDEX"), CurrIDX * 4)
                                .ID_Datos = IIf(Not IsDBNull(mRow("ID_Datos")), mRow("ID_Datos"), 0)
                                .Duplicado = mRow("Duplicado").ToString.Trim
                                .Multiple = mRow("ESMULTIPLE").ToString.Trim
                                .esCampoBase = mRow("ESCAMPOBASE").ToString.Trim
                                .Relacional = mRow("RELACIONADO").ToString.Trim
                                .Nombre = mRow("CLAVE").ToString.Trim
                                .Documentacion = mRow("DOCUMENTACION").ToString.Trim
                                .ValidacionEspecial = mRow("VALIDACIONESP").ToString.Trim
                                .FuncionEspecial = mRow("FUNCIONESP").ToString.Trim
                                .FuncionAutomatica = mRow("FUNCIONAUTO").ToString.Trim
                                .DefValue = mRow("DefValue").ToString.Trim
                                .HourType = IIf(Not IsDBNull(mRow("UseTime")), mRow("UseTime"), 0)
                                CurrIDX += 1
                            End With
                        Next
                    Case "IMAGENES"
                        For Each mRow In mDs.Tables(dt.TableName).Rows
                            ReDim Preserve mList(mList.Length)
                            mList(mList.Length - 1) = New CLS_ControlBase
                            With mList(mList.Length - 1)
                                .ID = CurrIDX
                                .TipoCampo = "IMAGENES"
                                ' Image rows take their description from the IMAGENES column and
                                ' Obligatorio from Mandatory instead of OBLIGATORIO.
                                .Descripcion = mRow("IMAGENES").ToString.Trim
                                .Obligatorio = mRow("Mandatory").ToString.Trim
                                .Configuracion = IIf(Not IsDBNull(mRow("CONFIGURACION")), mRow("CONFIGURACION"), 0)
                                .Campo_Padre = mRow("CAMPOPADRE").ToString.Trim
                                .Campo_Filtro = mRow("CAMPOFILTRO").ToString.Trim
                                .Tabla_BNG = IIf(Not IsDBNull(mRow("TABLA_BNG")), mRow("TABLA_BNG"), 0)
                                .Nombre_Campo_BNG = mRow("NOMBRE_CAMPO_BNG").ToString.Trim
                                .Es_Campo_Llave_BNG = mRow("ES_CAMPO_LLAVE_BNG").ToString.Trim
                                .ID_Plantilla = IIf(Not IsDBNull(mRow("Id_Template")), mRow("Id_Template"), 0)
                                .Oculto = mRow("Oculto").ToString.Trim
                                .SoloLectura = mRow("SoloLectura").ToString.Trim
                                ' Longitud is always 12 for images, whatever the row holds, and
                                ' Width is not set.
                                .Longitud = 12
                                .TabIndex = IIf(Not IsDBNull(mRow("TABINDEX")), mRow("TABINDEX"), CurrIDX * 4)
                                ' Only image rows fill Password, TablaPassword and WebService.
                                .Password = mRow("Password").ToString.Trim
                                .TablaPassword = IIf(Not IsDBNull(mRow("TABLAPASSW")), mRow("TABLAPASSW"), 0)
                                .ID_Datos = IIf(Not IsDBNull(mRow("ID_Datos")), mRow("ID_Datos"), 0)
                                .WebService = mRow("WebService").ToString.Trim
                                .Duplicado = mRow("Duplicado").ToString.Trim
                                .esCampoBase = mRow("ESCAMPOBASE").ToString.Trim
                                .Relacional = mRow("RELACIONADO").ToString.Trim
                                .Nombre = mRow("CLAVE").ToString.Trim
                                .Documentacion = mRow("DOCUMENTACION").ToString.Trim
                                .ValidacionEspecial = mRow("VALIDACIONESP").ToString.Trim
                                .FuncionEspecial = mRow("FUNCIONESP").ToString.Trim
                                .FuncionAutomatica = mRow("FUNCIONAUTO").ToString.Trim
                                CurrIDX += 1
                            End With
                        Next
                    Case "TEXTOS"
                        For Each mRow In mDs.Tables(dt.TableName).Rows
                            ReDim Preserve mList(mList.Length)
                            mList(mList.Length - 1) = New CLS_ControlBase
                            With mList(mList.Length - 1)
                                .ID = CurrIDX
                                .TipoCampo = "TEXTOS"
                                .Descripcion = mRow("TEMPLATETEXT_DESC").ToString.Trim
                                .Obligatorio = mRow("Mandatory").ToString.Trim
                                .Configuracion = IIf(Not IsDBNull(mRow("CONFIGURACION")), mRow("CONFIGURACION"), 0)
                                .Campo_Padre = mRow("CAMPOPADRE").ToString.Trim
                                .Campo_Filtro = mRow("CAMPOFILTRO").ToString.Trim
                                .Tabla_BNG = IIf(Not IsDBNull(mRow("TABLA_BNG")), mRow("TABLA_BNG"), 0)
                                .Nombre_Campo_BNG = mRow("NOMBRE_CAMPO_BNG").ToString.Trim
                                .Es_Campo_Llave_BNG = mRow("ES_CAMPO_LLAVE_BNG").ToString.Trim
                                .ID_Plantilla = IIf(Not IsDBNull(mRow("Id_Template")), mRow("Id_Template"), 0)
                                .Oculto = mRow("Oculto").ToString.Trim
                                .SoloLectura = mRow("SoloLectura").ToString.Trim
                                ' Text rows default TabIndex to 0 rather than to CurrIDX * 4.
                                .TabIndex = IIf(Not IsDBNull(mRow("TABINDEX")), mRow("TABINDEX"), 0)
                                .Validacion = mRow("Validacion").ToString.Trim
                                ' For text rows, ID_Datos comes from TABLEDATAID rather than from
                                ' an ID_Datos column.
                                .ID_Datos = IIf(Not IsDBNull(mRow("TABLEDATAID")), mRow("TABLEDATAID"), 0)
                                ' Only text rows carry Formula, OrdenCalculo, Letra, Validacion
                                ' and LinkaVista.
                                .Formula = mRow("Formula").ToString.Trim
                                .OrdenCalculo = IIf(Not IsDBNull(mRow("ORDENCALCULO")), mRow("ORDENCALCULO"), 0)
                                .Letra = mRow("Letra").ToString.Trim
                                .esCampoBase = mRow("ESCAMPOBASE").ToString.Trim
                                .Relacional = mRow("RELACIONADO").ToString.Trim
                                .Nombre = mRow("CLAVE").ToString.Trim
                                .Documentacion = mRow("DOCUMENTACION").ToString.Trim
                                .ValidacionEspecial = mRow("VALIDACIONESP").ToString.Trim
                                .FuncionEspecial = mRow("FUNCIONESP").ToString.Trim
                                .FuncionAutomatica = mRow("FUNCIONAUTO").ToString.Trim
                                .LinkaVista = IIf(Not IsDBNull(mRow("LINKAVISTA")), mRow("LINKAVISTA"), 0)
                                .DefValue = mRow("DefValue").ToString.Trim
                                CurrIDX += 1
                            End With
                        Next
                End Select
            Next
            Return mList
        Catch ex As Exception
            MessageBox.Show("Error en la función " & ex.TargetSite.Name & ". " & ex.Message, "Error Aplicación", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Counts the rows of ebook.TEMPLATECONFIGS whose upper-cased TEMPLATE_DESC equals the
    ''' argument. The argument itself is not upper-cased, so a name with lower-case letters matches
    ''' only under a case-insensitive collation. A Nothing name is compared as an empty string, and
    ''' after an error the Function returns False.
    ''' </summary>
    Public Shared Function chkIfTemplateExists(TemplateName As String) As Boolean
        Try
            Dim mResult As Integer
            Using mConn As New SqlClient.SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
                Dim mCMD As New SqlClient.SqlCommand("select Count(*) from ebook.TEMPLATECONFIGS where upper(TEMPLATE_DESC)=@TemplateName", mConn)
                mCMD.CommandType = CommandType.Text
                mCMD.Parameters.AddWithValue("@TemplateName", If(TemplateName, String.Empty))
                mConn.Open()
                ' Count(*) always returns one row, so the scalar is a number here.
                mResult = mCMD.ExecuteScalar()
            End Using
            ' This is True when one or more templates carry the name.
            If mResult >= 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show("Error en la función " & ex.TargetSite.Name & ". " & ex.Message, "Error Aplicación", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
End Class
End Namespace
