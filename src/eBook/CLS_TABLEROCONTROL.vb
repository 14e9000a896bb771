Imports System.IO
Imports LORVAVEX.PROCNASA
Imports Data = System.Data
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.BusinessLayer

Namespace eBook
''' <summary>
''' Holds one dashboard definition, keyed by the id passed to the constructor. The definition is its
''' header record, its level rows and its configuration-file rows, all read from the book
''' connection. getDashBoardPresentation turns these into a presentation DataTable with running
''' arithmetic. The shared helpers generate the dashboard's stored procedure, export dashboards to
''' Excel and check names against the database.
''' </summary>
Public Class CLS_TABLEROCONTROL
    ''' <summary>
    ''' Id given to the constructor. Every query about this dashboard appends it as digits. Loading,
    ''' deleting and updating run only when it is greater than 0.
    ''' </summary>
    Private _Id_In_CONFIGNAME As Integer
    ''' <summary>
    ''' _CONFIGNAME holds the header query result, and only row 0 is read. _NIVELES holds the level
    ''' definition rows that the getTabla* methods filter. _Ayuda caches GetAyudaTableros so its
    ''' query runs until it first succeeds.
    ''' </summary>
    Private _CONFIGNAME, _NIVELES, _Ayuda As Data.DataTable
    ''' <summary>
    ''' Id read back from the header row. It stays 0 when no header row was found or the
    ''' two-argument constructor was not used.
    ''' </summary>
    Private _Id As Integer
    Private _nombre As String = String.Empty
    Private _ALLOWZEROS As Boolean
    Private _ARCHIVOCONFIGURACION As String = String.Empty
    Private _CVEAREATRABAJO As Integer
    Private _STOREDPROCEDURE As String = String.Empty
    Private _MENU As Integer
    ''' <summary>
    ''' Starts as the same n.a(396814607) text that getTotals writes into the fifth dashboard
    ''' column. getConfTablero replaces it with the stored value and turns a null into an empty
    ''' string.
    ''' </summary>
    Private _ESTATUS As String = n.a(396814607)
    Private _TIPO As String = String.Empty
    Private _RUTAXLS As String = String.Empty
    Private _XLSFORMATEADO As String = String.Empty
    Private _USE_CrystalReports As Boolean = False
    Private _BLOQUEDETALLE, _VISTADETALLE As Integer
    Private _COLUMNANUMDOC As String = String.Empty
    Private _DESCRIPCION As String = String.Empty
    Private _TITLE_XLS As String = String.Empty
    Private _CrystalReports As String = String.Empty
    Private _USE_maximoDetalleElnoroERP As Boolean = False
    Private _idReport_ElnoroERP As Integer
    ''' <summary>
    ''' Configuration-file rows, filled by getConfigTable. Once set, they are reused even if
    ''' ARCHIVOCONFIGURACION changes later, because getConfigTable queries only while this is
    ''' Nothing.
    ''' </summary>
    Private _CONFIGTABLEDATA As Data.DataTable
    ''' <summary>
    ''' Built from _CVEAREATRABAJO at the end of a successful getConfTablero. It stays Nothing
    ''' otherwise, yet getBaseStatement, getDetalleLink, SaveaCopy and generateExcelFile dereference
    ''' it.
    ''' </summary>
    Private _WorkSpace As CLS_WORKSPACE
    ''' <summary>
    ''' Result of running the dashboard's stored procedure in getBaseStatement. getFilaSup searches
    ''' it instead of computing totals whenever _STOREDPROCEDURE is non-empty.
    ''' </summary>
    Private _STRUCTURE As Data.DataTable

    ''' <summary>
    ''' Returns the id read from the header row, not the constructor argument. The two match only
    ''' after a successful load.
    ''' </summary>
    Public ReadOnly Property Id As Integer
        Get
            Return _Id
        End Get
    End Property
    ''' <summary>
    ''' Lazily loads the configuration-file rows through getConfigTable. The result can still be
    ''' Nothing when ARCHIVOCONFIGURACION is blank or the query fails.
    ''' </summary>
    ReadOnly Property dtCONFIGURACION As Data.DataTable
        Get
            If (_CONFIGTABLEDATA Is Nothing) Then
                Return getConfigTable()
            Else
                Return _CONFIGTABLEDATA
            End If
        End Get
    End Property
    ''' <summary>
    ''' Get StructConfigurationFile
    ''' </summary>
    Public Property ARCHIVOCONFIGURACION As String
        Get
            Return _ARCHIVOCONFIGURACION
        End Get
        Set(value As String)
            _ARCHIVOCONFIGURACION = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the raw level rows with no filtering. Use the getTabla* methods to get the subsets
    ''' that the dashboard logic works on.
    ''' </summary>
    ReadOnly Property GetNiveles As Data.DataTable
        Get
            Return _NIVELES
        End Get
    End Property
    Public Property NOMBRE As String
        Get
            Return _nombre
        End Get
        Set(value As String)
            _nombre = value
        End Set
    End Property
    ''' <summary>
    ''' Reads the area straight from the loaded header row rather than from _CVEAREATRABAJO. A
    ''' setter call on CVEAREATRABAJO is therefore not reflected here.
    ''' </summary>
    Public ReadOnly Property getAreaTrabajo As Integer
        Get
            If Not _CONFIGNAME Is Nothing AndAlso _CONFIGNAME.Rows.Count > 0 AndAlso Not IsDBNull(_CONFIGNAME.Rows(0)(n.a(396819155))) Then
                Return CInt(_CONFIGNAME.Rows(0)(n.a(396819155)))
            End If
            ' Nothing converted to Integer is 0, so a missing header row, a null area and an area
            ' of 0 all look the same to callers.
            Return Nothing
        End Get
    End Property
    Public Property CVEAREATRABAJO As Integer
        Get
            Return _CVEAREATRABAJO
        End Get
        Set(value As Integer)
            _CVEAREATRABAJO = value
        End Set
    End Property
    Public Property MENU As Integer
        Get
            Return _MENU
        End Get
        Set(value As Integer)
            _MENU = value
        End Set
    End Property
    Public Property TIPO As String
        Get
            Return _TIPO
        End Get
        Set(value As String)
            _TIPO = value
        End Set
    End Property
    Public Property ESTATUS As String
        Get
            Return _ESTATUS
        End Get
        Set(value As String)
            _ESTATUS = value
        End Set
    End Property
    Public Property RUTAXLS As String
        Get
            Return _RUTAXLS
        End Get
        Set(value As String)
            _RUTAXLS = value
        End Set
    End Property
    Public Property XLSFORMATEADO As String
        Get
            Return _XLSFORMATEADO
        End Get
        Set(value As String)
            _XLSFORMATEADO = value
        End Set
    End Property
    Public Property CrystalReports As String
        Get
            Return _CrystalReports
        End Get
        Set(value As String)
            _CrystalReports = value
        End Set
    End Property
    Public Property maximoDetalleElnoroERP As Boolean
        Get
            Return _USE_maximoDetalleElnoroERP
        End Get
        Set(value As Boolean)
            _USE_maximoDetalleElnoroERP = value
        End Set
    End Property
    Public Property idReportElnoroERP As Integer
        Get
            Return _idReport_ElnoroERP
        End Get
        Set(value As Integer)
            _idReport_ElnoroERP = value
        End Set
    End Property
    Public Property STOREDPROCEDURE As String
        Get
            Return _STOREDPROCEDURE
        End Get
        Set(value As String)
            _STOREDPROCEDURE = value
        End Set
    End Property
    Public Property BLOQUEDETALLE As Integer
        Get
            Return _BLOQUEDETALLE
        End Get
        Set(value As Integer)
            _BLOQUEDETALLE = value
        End Set
    End Property
    Public Property VISTADETALLE As Integer
        Get
            Return _VISTADETALLE
        End Get
        Set(value As Integer)
            _VISTADETALLE = value
        End Set
    End Property
    Public Property COLUMNANUMDOC As String
        Get
            Return _COLUMNANUMDOC
        End Get
        Set(value As String)
            _COLUMNANUMDOC = value
        End Set
    End Property
    Public Property ALLOWZEROS As Boolean
        Get
            Return _ALLOWZEROS
        End Get
        Set(value As Boolean)
            _ALLOWZEROS = value
        End Set
    End Property
    ''' <summary>
    ''' Nothing until getConfTablero has found the header row.
    ''' </summary>
    Public ReadOnly Property WorkSpace As CLS_WORKSPACE
        Get
            Return _WorkSpace
        End Get
    End Property
    ''' <summary>
    ''' Stores only the id; nothing is loaded. Properties keep their defaults and _NIVELES and
    ''' WorkSpace stay Nothing. Id-based methods such as deletelogic and update_AllowZeros still
    ''' work, but dashboard generation has no levels or workspace to use.
    ''' </summary>
    Public Sub New(ByVal IDTABLERO As Integer)
        _Id_In_CONFIGNAME = IDTABLERO
    End Sub

    ''' <summary>
    ''' Loads the header first and the levels second. getConfTablero must run first because it
    ''' builds _WorkSpace, which later steps need.
    ''' </summary>
    Public Sub New(ByVal IDTABLERO As Integer, ByVal bObtenDatos As Boolean)
        _Id_In_CONFIGNAME = IDTABLERO
        If bObtenDatos Then
            ' This named empty table survives when the id is 0 or less, or when the query throws,
            ' because getConfTablero then never reassigns it. getAreaTrabajo then sees zero rows
            ' and returns 0.
            _CONFIGNAME = New Data.DataTable(n.a(396819076))
            getConfTablero()
            ' Placeholder that cargaNiveles replaces with the query result. If that result is
            ' Nothing, _NIVELES becomes Nothing and the getTabla* methods return Nothing.
            _NIVELES = New Data.DataTable(n.a(396819169))
            cargaNiveles()
        End If
    End Sub
    ''' <summary>
    ''' Reads row 0 of the header query into the private fields. String columns go through
    ''' ToString.Trim, so nulls become empty strings. Numeric and Boolean columns are read only when
    ''' not DBNull, otherwise they keep their defaults. Errors are shown in a message box and never
    ''' rethrown, so a partial load is possible.
    ''' </summary>
    Sub getConfTablero()
        Dim sqlstring As String
        Try
            If _Id_In_CONFIGNAME > 0 Then
                ' The id is an Integer, so concatenating it appends plain digits. Ids of 0 or less
                ' skip the query entirely.
                sqlstring = n.a(396819139) & CStr(_Id_In_CONFIGNAME)
                _CONFIGNAME = SqlHelper.ExecuteDatatable(sqlstring, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                If Not _CONFIGNAME Is Nothing AndAlso _CONFIGNAME.Rows.Count > 0 Then
                    ' This CInt has no DBNull guard. A null here raises an exception that the
                    ' Catch below reports, leaving this and every later field at its default and
                    ' _WorkSpace Nothing.
                    _Id = CInt(_CONFIGNAME.Rows(0)(n.a(396819052)))
                    _nombre = _CONFIGNAME.Rows(0)(n.a(396819035)).ToString.Trim
                    _ARCHIVOCONFIGURACION = _CONFIGNAME.Rows(0)(n.a(396819012)).ToString.Trim
                    _STOREDPROCEDURE = _CONFIGNAME.Rows(0)(n.a(396818869)).ToString.Trim
                    ' When the area is null, _CVEAREATRABAJO stays 0, and that 0 is what
                    ' CLS_WORKSPACE receives below.
                    If Not IsDBNull(_CONFIGNAME.Rows(0)(n.a(396819155))) Then
                        _CVEAREATRABAJO = CInt(_CONFIGNAME.Rows(0)(n.a(396819155)))
                    End If
                    If Not IsDBNull(_CONFIGNAME.Rows(0)(n.a(396818859))) Then
                        _MENU = CInt(_CONFIGNAME.Rows(0)(n.a(396818859)))
                    End If
                    ' Replaces the constructor default even when the column is null, in which case
                    ' ESTATUS becomes an empty string.
                    _ESTATUS = _CONFIGNAME.Rows(0)(n.a(396779689)).ToString.Trim
                    _TIPO = _CONFIGNAME.Rows(0)(n.a(396818838)).ToString.Trim
                    _RUTAXLS = _CONFIGNAME.Rows(0)(n.a(396818823)).ToString.Trim
                    _XLSFORMATEADO = _CONFIGNAME.Rows(0)(n.a(396818935)).ToString.Trim
                    If Not IsDBNull(_CONFIGNAME.Rows(0)(n.a(396818921))) Then
                        _USE_CrystalReports = CBool(_CONFIGNAME.Rows(0)(n.a(396818921)))
                    End If
                    If Not IsDBNull(_CONFIGNAME.Rows(0)(n.a(396818880))) Then
                        _BLOQUEDETALLE = CInt(_CONFIGNAME.Rows(0)(n.a(396818880)))
                    End If
                    If Not IsDBNull(_CONFIGNAME.Rows(0)(n.a(396818736))) Then
                        _VISTADETALLE = CInt(_CONFIGNAME.Rows(0)(n.a(396818736)))
                    End If
                    _COLUMNANUMDOC = _CONFIGNAME.Rows(0)(n.a(396818727)).ToString.Trim
                    If Not IsDBNull(_CONFIGNAME.Rows(0)(n.a(396818709))) Then
                        _ALLOWZEROS = CBool(_CONFIGNAME.Rows(0)(n.a(396818709)))
                    End If
                    _TITLE_XLS = _CONFIGNAME.Rows(0)(n.a(396787640)).ToString.Trim
                    _CrystalReports = _CONFIGNAME.Rows(0)(n.a(396770177)).ToString.Trim
                    If Not IsDBNull(_CONFIGNAME.Rows(0)(n.a(396770293))) Then
                        _USE_maximoDetalleElnoroERP = CBool(_CONFIGNAME.Rows(0)(n.a(396770293)))
                    End If
                    If Not IsDBNull(_CONFIGNAME.Rows(0)(n.a(396770256))) Then
                        _idReport_ElnoroERP = CInt(_CONFIGNAME.Rows(0)(n.a(396770256)))
                    End If
                    ' Created last so that it uses the area just read. It is only reached when a
                    ' header row exists.
                    _WorkSpace = New CLS_WORKSPACE(_CVEAREATRABAJO)
                Else
                    ' No header row: the user is warned and all fields keep their defaults,
                    ' including a Nothing _WorkSpace.
                    MessageBox.Show(n.a(396818692), n.a(396778528), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If
        Catch ex As Exception
            ' TargetSite names the method where the exception was raised, which may be inside
            ' SqlHelper rather than this class.
            MessageBox.Show(n.a(396818763) & ex.TargetSite.Name & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Checks that a book connection string is configured and that both NOMBRE and
    ''' ARCHIVOCONFIGURACION are non-blank, showing an information message when either check fails.
    ''' </summary>
    Public Function Insert() As Integer
        Dim Ret As Integer
        Try
            If Not [GLOBAL].CONFIG Is Nothing AndAlso [GLOBAL].CONFIG.CONN_STRING_BOOK.Trim <> String.Empty Then
                If _nombre.Trim = String.Empty OrElse _ARCHIVOCONFIGURACION.Trim = String.Empty Then
                    MessageBox.Show(n.a(396811307), n.a(396784139), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show(n.a(396811377), n.a(396784139), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(n.a(396811341) & ex.Message)
        End Try
        Return Ret
    End Function
    ''' <summary>
    ''' Fills _NIVELES with the level rows of this dashboard, selected by the constructor id.
    ''' </summary>
    Private Sub cargaNiveles()
        Dim sql As String
        Try
            If _Id_In_CONFIGNAME > 0 Then
                sql = n.a(396818577) & CStr(_Id_In_CONFIGNAME)
                _NIVELES = SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                ' An empty or missing result only triggers a warning. Whatever came back,
                ' including Nothing, stays in _NIVELES for later calls.
                If _NIVELES Is Nothing OrElse _NIVELES.Rows.Count = 0 Then
                    MessageBox.Show(n.a(396818663), n.a(396778528), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(n.a(396818467) & ex.TargetSite.Name & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the level rows that match filter n.a(396818445), sorted by n.a(396781138), into a new
    ''' table. Clone copies only the schema, so ImportRow supplies the rows. The same filter
    ''' identifies the level columns in validateInDeptos, getFilaSup and getDetalleLink. It returns
    ''' Nothing when _NIVELES is Nothing and a table with no rows when nothing matches.
    ''' </summary>
    Public Function getTablaNiveles() As Data.DataTable
        Dim StructTable As New Data.DataTable
        Dim filas() As DataRow
        Dim i As Integer
        Dim ret As Data.DataTable = Nothing
        Try
            If Not _NIVELES Is Nothing Then
                StructTable = _NIVELES.Clone
                ' DataViewRowState.CurrentRows skips deleted rows, so rows removed from _NIVELES
                ' in memory are not copied.
                filas = _NIVELES.Select(n.a(396818445), n.a(396781138), DataViewRowState.CurrentRows)
                i = 0
                While i < filas.Length
                    Dim row As DataRow = filas(i)
                    StructTable.ImportRow(row)
                    i += 1
                End While
                ret = StructTable
            End If
        Catch ex As Exception
            MessageBox.Show(n.a(396818528) & ex.TargetSite.Name & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Same copy pattern as getTablaNiveles with filter n.a(396818509). getFilaSup and
    ''' getDetalleLink use this same filter to find the column that RIF_SC is matched against.
    ''' CreateDashBoardBaseSP reads only the first of these rows.
    ''' </summary>
    Public Function getTablaDeptos() As Data.DataTable
        Dim StructTable As New Data.DataTable
        Dim filas() As DataRow
        Dim i As Integer
        Dim ret As Data.DataTable = Nothing
        Try
            If Not _NIVELES Is Nothing Then
                StructTable = _NIVELES.Clone
                filas = _NIVELES.Select(n.a(396818509), n.a(396781138), DataViewRowState.CurrentRows)
                i = 0
                While i < filas.Length
                    Dim row As DataRow = filas(i)
                    StructTable.ImportRow(row)
                    i += 1
                End While
                ret = StructTable
            End If
        Catch ex As Exception
            MessageBox.Show(n.a(396820384) & ex.TargetSite.Name & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Same copy pattern with filter n.a(396820366). getStructDashBoard uses these rows to create
    ''' one pair of Double dashboard columns, plus one accumulator column, per row.
    ''' </summary>
    Public Function getTablaDatos() As Data.DataTable
        Dim StructTable As New Data.DataTable
        Dim filas() As DataRow
        Dim i As Integer
        Dim ret As Data.DataTable = Nothing
        Try
            If Not _NIVELES Is Nothing Then
                StructTable = _NIVELES.Clone
                filas = _NIVELES.Select(n.a(396820366), n.a(396781138), DataViewRowState.CurrentRows)
                i = 0
                While i < filas.Length
                    Dim row As DataRow = filas(i)
                    StructTable.ImportRow(row)
                    i += 1
                End While
                ret = StructTable
            End If
        Catch ex As Exception
            MessageBox.Show(n.a(396820450) & ex.TargetSite.Name & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Same copy pattern with filter n.a(396820425). getStructDashBoard uses this same filter to
    ''' turn the matching rows into computed expression columns.
    ''' </summary>
    Public Function getTablaFormulas() As Data.DataTable
        Dim StructTable As New Data.DataTable
        Dim filas() As DataRow
        Dim i As Integer
        Dim ret As Data.DataTable = Nothing
        Try
            If Not _NIVELES Is Nothing Then
                StructTable = _NIVELES.Clone
                filas = _NIVELES.Select(n.a(396820425), n.a(396781138), DataViewRowState.CurrentRows)
                i = 0
                While i < filas.Length
                    Dim row As DataRow = filas(i)
                    StructTable.ImportRow(row)
                    i += 1
                End While
                ret = StructTable
            End If
        Catch ex As Exception
            MessageBox.Show(n.a(396820258) & ex.TargetSite.Name & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Caches the result on the instance. After the first non-Nothing result, later calls return
    ''' the same table without querying. A failed or Nothing result leaves _Ayuda empty, so the next
    ''' call queries again.
    ''' </summary>
    Public Function GetAyudaTableros() As Data.DataTable
        Dim Ret As Data.DataTable = Nothing
        Try
            If _Ayuda Is Nothing Then
                _Ayuda = SqlHelper.ExecuteDatatable(n.a(396820239), [GLOBAL].CONFIG.CONN_STRING_BOOK)
            End If
            Ret = _Ayuda
        Catch ex As Exception
            MessageBox.Show(n.a(396820158) & ex.TargetSite.Name & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return Ret
    End Function

    ''' <summary>
    ''' Concatenates several statement fragments, three of them carrying the id, and runs them as
    ''' one batch. It returns True only when the batch reports more than zero affected rows. An id
    ''' of 0 or less, zero affected rows, or any error ends the function, which returns the Boolean
    ''' default False.
    ''' </summary>
    Public Function deletelogic() As Boolean
        Dim sql As String = String.Empty
        Try
            If _Id_In_CONFIGNAME > 0 Then
                sql = n.a(396820105)
                ' Each of these three fragments is followed by the same terminator n.a(396785348),
                ' so the id appears three times in the batch.
                sql += n.a(396820223) & CStr(_Id_In_CONFIGNAME) & n.a(396785348)
                sql += n.a(396820001) & CStr(_Id_In_CONFIGNAME) & n.a(396785348)
                sql += n.a(396820092) & CStr(_Id_In_CONFIGNAME) & n.a(396785348)
                sql += n.a(396819894)
                Try
                    ' The count is whatever ExecuteNonQuery reports for the whole batch, so a
                    ' batch that affects rows in any one of its statements counts as success.
                    If SqlHelper.ExecuteNonQuery(sql, [GLOBAL].CONFIG.CONN_STRING_BOOK) > 0 Then
                        Return True
                    End If
                Catch ex As Exception
                    MessageBox.Show(n.a(396819883) & ex.Message, n.a(396786573))
                    Return False
                End Try
            End If
        Catch ex As Exception
            MessageBox.Show(n.a(396819966) & ex.TargetSite.Name & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Sets the in-memory flag before writing it. If the write throws, the object keeps the new
    ''' value while the stored value is unchanged. The Boolean is written as 1 or 0, and the scalar
    ''' result is ignored.
    ''' </summary>
    Public Sub update_AllowZeros(ByVal value As Boolean)
        Try
            _ALLOWZEROS = value
            SqlHelper.ExecuteScalar(n.a(396819764) & IIf(value, 1, 0) & n.a(396819714) & _Id_In_CONFIGNAME, [GLOBAL].CONFIG.CONN_STRING_BOOK)
        Catch ex As Exception
            MessageBox.Show(n.a(396819831) & ex.TargetSite.Name & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Obtiene Config File
    ''' </summary>
    Function getConfigTable() As Data.DataTable
        ' Builds the query by wrapping the trimmed configuration-file name between two fixed
        ' fragments. Rows come back in whatever order that query returns, and getTotals processes
        ' them in that order.
        Dim sql As String
        Dim ret As Data.DataTable = Nothing
        Try
            ' Queries only while nothing is cached and a file name is set. With a blank name it
            ' returns the current cache, which is Nothing on first use.
            If Me._ARCHIVOCONFIGURACION.Trim <> String.Empty AndAlso _CONFIGTABLEDATA Is Nothing Then
                sql = n.a(396755453) & _ARCHIVOCONFIGURACION.Trim & n.a(396819639)
                _CONFIGTABLEDATA = SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.CONN_STRING_BOOK)
            End If
            ret = _CONFIGTABLEDATA
        Catch ex As Exception
            MessageBox.Show(n.a(396819631) & ex.TargetSite.Name & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Schema with one Double column per data row, created by getStructDashBoard. getFilaSup and
    ''' getDetalleLink clone it for their single-row results, and generateDashboard copies it to
    ''' make the working accumulator.
    ''' </summary>
    Dim _STRUCTACUMULATOR As Data.DataTable
    Public ReadOnly Property StructAcumulator As Data.DataTable
        Get
            Return _STRUCTACUMULATOR
        End Get
    End Property
    ''' <summary>
    ''' Output table. It is built once per instance by getStructDashBoard, and getTotals clears and
    ''' refills it on every presentation call.
    ''' </summary>
    Dim _DASHBOARD As Data.DataTable
    ''' <summary>
    ''' _DTDETALLETEMP holds the working accumulator at table index 0, recreated by
    ''' generateDashboard. _DTBASESTATEMENT holds results saved by name through
    ''' saveNeedResultInStack, which getFilaSup checks first.
    ''' </summary>
    Dim _DTDETALLETEMP, _DTBASESTATEMENT As Data.DataSet
    ''' <summary>
    ''' Cache of one-row value tables keyed by RIF_CF, the separator n.a(396787967) and RIF_SC.
    ''' getFilaSup and getDetalleLink both read and add to it.
    ''' </summary>
    Dim _DTBASETOTALS As Data.DataSet
    ''' <summary>
    ''' Table that getFilaSup aggregates with Compute when no stored procedure is configured.
    ''' getTotals replaces it with a copy of the finished dashboard.
    ''' </summary>
    Dim _SOURCEPRINCIPAL As Data.DataTable
    ''' <summary>
    ''' Runs the pipeline in the order it needs. getConfigTable loads the rows to walk, and
    ''' validateInDeptos only warns because its result is ignored. getBaseStatement fills
    ''' _STRUCTURE, and getStructDashBoard creates the columns and the accumulator schema.
    ''' generateDashboard then copies that schema into the working set, which is why it must come
    ''' after getStructDashBoard. Finally getTotals fills the rows.
    ''' </summary>
    Public Function getDashBoardPresentation() As Data.DataTable
        Dim ret As Data.DataTable = Nothing

        ' Only the cache matters here. The return value is ignored and _CONFIGTABLEDATA is tested
        ' directly.
        getConfigTable()

        If Not _CONFIGTABLEDATA Is Nothing Then
            validateInDeptos()
            getBaseStatement()
            getStructDashBoard()
            generateDashboard()
            getTotals()
            ret = _DASHBOARD
        Else
            MessageBox.Show(n.a(396819690), n.a(396784139), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        Return ret
    End Function
    ''' <summary>
    ''' Seeds the working state before running the same pipeline. Variables answers RIF_CF lookups,
    ''' SaldosCalculados answers RIF_CF plus RIF_SC lookups, and SourcePrincipal is the Compute
    ''' source. These are references, so the tables getTotals saves or caches are added to the
    ''' caller's DataSets. getStructDashBoard creates empty replacements only for arguments passed
    ''' as Nothing.
    ''' </summary>
    Public Function getDashBoardPresentation(ByVal Variables As Data.DataSet, ByVal SaldosCalculados As Data.DataSet, ByVal SourcePrincipal As Data.DataTable) As Data.DataTable
        Dim ret As Data.DataTable = Nothing

        _DTBASESTATEMENT = Variables
        _DTBASETOTALS = SaldosCalculados
        ' getTotals rebinds this field to a copy of the dashboard at its end. The caller's
        ' SourcePrincipal table itself is left unchanged.
        _SOURCEPRINCIPAL = SourcePrincipal
        getConfigTable()

        If Not _CONFIGTABLEDATA Is Nothing Then
            validateInDeptos()
            getBaseStatement()
            getStructDashBoard()
            generateDashboard()
            getTotals()
            ret = _DASHBOARD
        Else
            MessageBox.Show(n.a(396819690), n.a(396784139), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Warns when there are no level rows at all, when none match the getTablaNiveles filter, or
    ''' when none match the getTablaDatos filter. The caller ignores the result, so generation
    ''' continues after the warning. Nothing is checked when _NIVELES is Nothing.
    ''' </summary>
    Private Function validateInDeptos() As Boolean
        Try
            If Not _NIVELES Is Nothing Then
                If _NIVELES Is Nothing OrElse _NIVELES.Rows.Count <= 0 Then
                    MessageBox.Show(n.a(396819474), n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Function
                End If
                If _NIVELES.Select(n.a(396818445)).Length = 0 Then
                    MessageBox.Show(n.a(396819474), n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
                If _NIVELES.Select(n.a(396820366)).Length = 0 Then
                    MessageBox.Show(n.a(396819548), n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(n.a(396788721) & ex.TargetSite.Name.Trim & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Controla generación de querys base para dashboard
    ''' </summary>
    Private Sub getBaseStatement()
        Try
            ' If a table named from the workspace book's TAB_ENC, n.a(396815417) and the user's
            ' initials exists, a per-user stored procedure is regenerated from the current level
            ' tables and then executed. Otherwise the configured procedure runs as it is.
            If ModFunciones.chkifTableExists(_WorkSpace.Book.TAB_ENC & n.a(396815417) & [GLOBAL].gUsuario.Iniciales) Then
                ' CreateDashBoardBaseSP returns 0 after issuing the procedure and -1 on failure.
                ' On failure _STRUCTURE keeps its previous value.
                If CreateDashBoardBaseSP(getTablaNiveles(), getTablaDeptos(), getTablaDatos(), _WorkSpace.TableName, _ARCHIVOCONFIGURACION, _STOREDPROCEDURE & n.a(396815417) & [GLOBAL].gUsuario.Iniciales) >= 0 Then
                    _STRUCTURE = GetTablefromStoredProcedure(_STOREDPROCEDURE & n.a(396815417) & [GLOBAL].gUsuario.Iniciales)
                End If
            Else
                _STRUCTURE = GetTablefromStoredProcedure(_STOREDPROCEDURE.Trim)
            End If
        Catch ex As Exception
            MessageBox.Show(n.a(396788679) & ex.TargetSite.Name & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' genera estructura de tabla para recolectar totales
    ''' </summary>
    Private Sub getStructDashBoard()
        ' Builds the dashboard and accumulator schemas once per instance. A later call finds
        ' _DASHBOARD already set and changes nothing, so level edits made after the first
        ' presentation are not reflected.
        Try
            Dim Loop1 As Integer
            Dim filasAux() As DataRow
            Dim cn As DataColumn
            If _DASHBOARD Is Nothing Then
                _DASHBOARD = New Data.DataTable(n.a(396788481))
                _STRUCTACUMULATOR = New Data.DataTable(n.a(396788592))
                ' Creates empty holders only for the data sets and table not supplied through the
                ' three-argument overload, so caller-supplied ones are kept.
                If _DTBASESTATEMENT Is Nothing Then
                    _DTBASESTATEMENT = New Data.DataSet(n.a(396783168))
                End If
                If _DTBASETOTALS Is Nothing Then
                    _DTBASETOTALS = New Data.DataSet(n.a(396788583))
                End If
                If _SOURCEPRINCIPAL Is Nothing Then
                    _SOURCEPRINCIPAL = New Data.DataTable(n.a(396788568))
                End If
                'recolecta columnas para dashboard
                With _DASHBOARD
                    ' Five text columns, in this order: description, RIF_CF, RIF_SC, a value
                    ' copied from the configuration row, and a marker set to n.a(396814607) when
                    ' that copied value is non-empty. generateExcelFile renames the first and
                    ' removes the other four.
                    .Columns.Add(n.a(396788401), GetType(String))
                    .Columns.Add(n.a(396788389), GetType(String))
                    .Columns.Add(n.a(396788379), GetType(String))
                    .Columns.Add(n.a(396788361), GetType(String))
                    .Columns.Add(n.a(396788469), GetType(String))
                    ' Each data row named, say, A adds dashboard columns A and A plus suffix
                    ' n.a(396788452), but only A to the accumulator. fillInfodashBoard fills A
                    ' from the values and the suffixed column from the ratio of A to the reference
                    ' value.
                    filasAux = _NIVELES.Select(n.a(396820366), n.a(396781138))
                    If filasAux.Length > 0 Then
                        For Loop1 = 0 To filasAux.Length - 1
                            .Columns.Add(New DataColumn(filasAux(Loop1)(n.a(396781077)).ToString.Trim, GetType(Double)))
                            .Columns.Add(New DataColumn(filasAux(Loop1)(n.a(396781077)).ToString.Trim & n.a(396788452), GetType(Double)))
                            _STRUCTACUMULATOR.Columns.Add(New DataColumn(filasAux(Loop1)(n.a(396781077)).ToString.Trim, GetType(Double)))
                        Next
                    End If
                    ' Each row matching the getTablaFormulas filter becomes an expression column.
                    ' Its type comes from Type.GetType on a stored type name, its default is 0,
                    ' and its Expression comes from the row. DataTable evaluates the expression
                    ' from other columns of the same dashboard row. Rows whose name or expression
                    ' is blank are skipped.
                    filasAux = _NIVELES.Select(n.a(396820425), n.a(396781138))
                    If filasAux.Length > 0 Then
                        For Loop1 = 0 To filasAux.Length - 1
                            'recupera especiales
                            If filasAux(Loop1)(n.a(396781077)).ToString.Trim <> String.Empty AndAlso filasAux(Loop1)(n.a(396788435)).ToString.Trim <> String.Empty Then
                                cn = New DataColumn
                                cn.DataType = Type.GetType(n.a(396788418))
                                cn.DefaultValue = 0
                                cn.Caption = filasAux(Loop1)(n.a(396781077)).ToString.Trim
                                cn.ColumnName = filasAux(Loop1)(n.a(396781077)).ToString.Trim
                                cn.Expression = filasAux(Loop1)(n.a(396788435)).ToString.Trim
                                Try
                                    ' Add throws on a duplicate name or an expression DataTable
                                    ' cannot parse. Only that column is dropped, with a message
                                    ' naming it, and the remaining rows continue.
                                    .Columns.Add(cn)
                                Catch
                                    MessageBox.Show(n.a(396788277) & filasAux(Loop1)(n.a(396781077)).ToString.Trim & n.a(396811808), n.a(396788233), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                End Try
                            End If
                        Next
                    End If
                End With
            End If
        Catch ex As Exception
            MessageBox.Show(n.a(396788346) & ex.TargetSite.Name.Trim & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Walks the configuration rows in order and branches on the upper-cased, trimmed type column.
    ''' Arithmetic cases combine a row's own values into the single accumulator. Accumulating-total
    ''' cases show and then reset that accumulator, and any case can save the current values under a
    ''' name for later rows. Because rows depend on earlier saved and accumulated values, reordering
    ''' configuration rows changes results.
    ''' </summary>
    Private Sub getTotals()
        Dim FilaGral, filasTmp As DataRow
        Dim niveltmp As Integer
        Dim filasInferior As Data.DataTable
        Try
            ' Clear removes the previous run's rows but keeps the columns built by
            ' getStructDashBoard.
            _DASHBOARD.Clear()
            If _DASHBOARD.Rows.Count = 0 AndAlso Not _CONFIGTABLEDATA Is Nothing Then
                For Each filasTmp In _CONFIGTABLEDATA.Rows
                    Select Case UCase(filasTmp(n.a(396788292)).ToString.Trim)
                        ' Every case sets niveltmp to 1, so all arithmetic, saving and clearing
                        ' uses table 0 of _DTDETALLETEMP, the single table generateDashboard adds.
                        Case n.a(396788144)
                            niveltmp = 1
                            ' This row is shown unless the visibility column exists and is
                            ' explicitly False. It has no numbers of its own: it only saves the
                            ' running accumulator under the name in the save column.
                            If Not _CONFIGTABLEDATA.Columns.Contains(n.a(396788208)) OrElse IsDBNull(filasTmp(n.a(396788208))) OrElse filasTmp(n.a(396788208)) = True Then
                                FilaGral = _DASHBOARD.NewRow
                                ' The description falls back to the RIF_CF column when the
                                ' description column is blank.
                                FilaGral(n.a(396788401)) = IIf(filasTmp(n.a(396788192)).ToString.Trim <> String.Empty, filasTmp(n.a(396788192)).ToString.Trim, filasTmp(n.a(396788183)).ToString.Trim)
                                FilaGral(n.a(396788389)) = String.Empty
                                FilaGral(n.a(396788379)) = String.Empty
                                If _CONFIGTABLEDATA.Columns.Contains(n.a(396788361)) Then
                                    FilaGral(n.a(396788361)) = filasTmp(n.a(396788361)).ToString.Trim
                                End If
                                If FilaGral(n.a(396788361)).ToString.Trim <> String.Empty Then
                                    FilaGral(n.a(396788469)) = n.a(396814607)
                                End If
                                If Not IsDBNull(filasTmp(n.a(396788161))) Then
                                    ' Saves table 0 of _DTDETALLETEMP under this name, so later
                                    ' rows whose RIF_CF equals that name get these values from
                                    ' getFilaSup's first lookup.
                                    saveNeedResultInStack(_DTDETALLETEMP.Tables(niveltmp - 1), filasTmp(n.a(396788161)).ToString.Trim)
                                End If
                                _DASHBOARD.Rows.Add(FilaGral)
                            End If
                        Case n.a(396788152)
                            niveltmp = 1
                            ' filasInferior holds the values for this row's own RIF_CF and RIF_SC
                            ' pair. FilasSup holds those of the pair in two other columns and
                            ' serves as the divisor for the ratio columns.
                            filasInferior = getFilaSup(filasTmp(n.a(396788183)).ToString.Trim, filasTmp(n.a(396788174)).ToString.Trim)
                            Dim FilasSup As Data.DataTable = getFilaSup(filasTmp(n.a(396788003)).ToString.Trim, filasTmp(n.a(396788008)).ToString.Trim)
                            ' Adds this row's values into the accumulator before the optional row
                            ' is built, so the accumulator changes even when the row is hidden.
                            getDetalle(niveltmp, filasInferior)
                            If Not IsDBNull(filasTmp(n.a(396788161))) Then
                                saveNeedResultInStack(filasInferior, filasTmp(n.a(396788161)).ToString.Trim)
                            End If
                            ' Unlike the saving case above, this row is shown only when the
                            ' visibility column exists, is not null and is True.
                            If _CONFIGTABLEDATA.Columns.Contains(n.a(396788208)) AndAlso Not IsDBNull(filasTmp(n.a(396788208))) AndAlso filasTmp(n.a(396788208)) = True Then
                                FilaGral = _DASHBOARD.NewRow
                                FilaGral(n.a(396788401)) = IIf(filasTmp(n.a(396788192)).ToString.Trim <> String.Empty, filasTmp(n.a(396788192)).ToString.Trim, filasTmp(n.a(396788183)).ToString.Trim)
                                FilaGral(n.a(396788389)) = filasTmp(n.a(396788183)).ToString.Trim
                                FilaGral(n.a(396788379)) = filasTmp(n.a(396788174)).ToString.Trim
                                If _CONFIGTABLEDATA.Columns.Contains(n.a(396788361)) Then
                                    FilaGral(n.a(396788361)) = filasTmp(n.a(396788361)).ToString.Trim
                                End If
                                If FilaGral(n.a(396788361)).ToString.Trim <> String.Empty Then
                                    FilaGral(n.a(396788469)) = n.a(396814607)
                                End If
                                ' The row shows this entry's own values, not the accumulator.
                                fillInfodashBoard(FilaGral, filasInferior, FilasSup)
                                _DASHBOARD.Rows.Add(FilaGral)
                            End If
                        Case n.a(396783695)
                            niveltmp = 1
                            filasInferior = getFilaSup(filasTmp(n.a(396788183)).ToString.Trim, filasTmp(n.a(396788174)).ToString.Trim)
                            Dim FilasSup As Data.DataTable = getFilaSup(filasTmp(n.a(396788003)).ToString.Trim, filasTmp(n.a(396788008)).ToString.Trim)
                            ' Subtracts this row's values from the accumulator. On an empty
                            ' accumulator getSubtraction starts from the negated values: for
                            ' example 30 becomes -30.
                            getSubtraction(niveltmp, filasInferior)
                            If Not IsDBNull(filasTmp(n.a(396788161))) Then
                                saveNeedResultInStack(filasInferior, filasTmp(n.a(396788161)).ToString.Trim)
                            End If
                            If _CONFIGTABLEDATA.Columns.Contains(n.a(396788208)) AndAlso Not IsDBNull(filasTmp(n.a(396788208))) AndAlso filasTmp(n.a(396788208)) = True Then
                                FilaGral = _DASHBOARD.NewRow
                                FilaGral(n.a(396788401)) = IIf(filasTmp(n.a(396788192)).ToString.Trim <> String.Empty, filasTmp(n.a(396788192)).ToString.Trim, filasTmp(n.a(396788183)).ToString.Trim)
                                FilaGral(n.a(396788389)) = filasTmp(n.a(396788183)).ToString.Trim
                                FilaGral(n.a(396788379)) = filasTmp(n.a(396788174)).ToString.Trim
                                If _CONFIGTABLEDATA.Columns.Contains(n.a(396788361)) Then
                                    FilaGral(n.a(396788361)) = filasTmp(n.a(396788361)).ToString.Trim
                                End If
                                If FilaGral(n.a(396788361)).ToString.Trim <> String.Empty Then
                                    FilaGral(n.a(396788469)) = n.a(396814607)
                                End If
                                fillInfodashBoard(FilaGral, filasInferior, FilasSup)
                                _DASHBOARD.Rows.Add(FilaGral)
                            End If
                        Case n.a(396788128)
                            niveltmp = 1
                            filasInferior = getFilaSup(filasTmp(n.a(396788183)).ToString.Trim, filasTmp(n.a(396788174)).ToString.Trim)
                            Dim FilasSup As Data.DataTable = getFilaSup(filasTmp(n.a(396788003)).ToString.Trim, filasTmp(n.a(396788008)).ToString.Trim)
                            ' Multiplies the accumulator by this row's values. An empty
                            ' accumulator just takes the values, so 4 then 2.5 gives 10.
                            getMultiplication(niveltmp, filasInferior)
                            If Not IsDBNull(filasTmp(n.a(396788161))) Then
                                saveNeedResultInStack(filasInferior, filasTmp(n.a(396788161)).ToString.Trim)
                            End If
                            If _CONFIGTABLEDATA.Columns.Contains(n.a(396788208)) AndAlso Not IsDBNull(filasTmp(n.a(396788208))) AndAlso filasTmp(n.a(396788208)) = True Then
                                FilaGral = _DASHBOARD.NewRow
                                FilaGral(n.a(396788401)) = IIf(filasTmp(n.a(396788192)).ToString.Trim <> String.Empty, filasTmp(n.a(396788192)).ToString.Trim, filasTmp(n.a(396788183)).ToString.Trim)
                                FilaGral(n.a(396788389)) = filasTmp(n.a(396788183)).ToString.Trim
                                FilaGral(n.a(396788379)) = filasTmp(n.a(396788174)).ToString.Trim
                                If _CONFIGTABLEDATA.Columns.Contains(n.a(396788361)) Then
                                    FilaGral(n.a(396788361)) = filasTmp(n.a(396788361)).ToString.Trim
                                End If
                                If FilaGral(n.a(396788361)).ToString.Trim <> String.Empty Then
                                    FilaGral(n.a(396788469)) = n.a(396814607)
                                End If
                                fillInfodashBoard(FilaGral, filasInferior, FilasSup)
                                _DASHBOARD.Rows.Add(FilaGral)
                            End If
                        Case n.a(396785591)
                            niveltmp = 1
                            filasInferior = getFilaSup(filasTmp(n.a(396788183)).ToString.Trim, filasTmp(n.a(396788174)).ToString.Trim)
                            Dim FilasSup As Data.DataTable = getFilaSup(filasTmp(n.a(396788003)).ToString.Trim, filasTmp(n.a(396788008)).ToString.Trim)
                            ' Divides the accumulator by this row's values. An empty accumulator
                            ' takes the values as they are; 0/0 gives NaN, which fillInfodashBoard
                            ' later shows as 0.
                            getDivision(niveltmp, filasInferior)
                            If Not IsDBNull(filasTmp(n.a(396788161))) Then
                                saveNeedResultInStack(filasInferior, filasTmp(n.a(396788161)).ToString.Trim)
                            End If
                            If _CONFIGTABLEDATA.Columns.Contains(n.a(396788208)) AndAlso Not IsDBNull(filasTmp(n.a(396788208))) AndAlso filasTmp(n.a(396788208)) = True Then
                                FilaGral = _DASHBOARD.NewRow
                                FilaGral(n.a(396788401)) = IIf(filasTmp(n.a(396788192)).ToString.Trim <> String.Empty, filasTmp(n.a(396788192)).ToString.Trim, filasTmp(n.a(396788183)).ToString.Trim)
                                FilaGral(n.a(396788389)) = filasTmp(n.a(396788183)).ToString.Trim
                                FilaGral(n.a(396788379)) = filasTmp(n.a(396788174)).ToString.Trim
                                If _CONFIGTABLEDATA.Columns.Contains(n.a(396788361)) Then
                                    FilaGral(n.a(396788361)) = filasTmp(n.a(396788361)).ToString.Trim
                                End If
                                If FilaGral(n.a(396788361)).ToString.Trim <> String.Empty Then
                                    FilaGral(n.a(396788469)) = n.a(396814607)
                                End If
                                fillInfodashBoard(FilaGral, filasInferior, FilasSup)
                                _DASHBOARD.Rows.Add(FilaGral)
                            End If
                        Case n.a(396809762)
                            niveltmp = 1
                            ' No row is built here. getDetalleLink adds one dashboard row per
                            ' grouped result and adds each result into the accumulator.
                            Dim FilasSup As Data.DataTable = getFilaSup(filasTmp(n.a(396788003)).ToString.Trim, filasTmp(n.a(396788008)).ToString.Trim)
                            Dim descripcion As String = CStr(IIf(filasTmp(n.a(396788192)).ToString.Trim <> String.Empty, filasTmp(n.a(396788192)).ToString.Trim, filasTmp(n.a(396788183)).ToString.Trim))
                            getDetalleLink(filasTmp(n.a(396788183)).ToString.Trim, descripcion, filasTmp(n.a(396788174)).ToString.Trim, FilasSup)
                        Case n.a(396788136)
                            niveltmp = 1
                            ' Always shown, whatever the visibility column holds. It is filled
                            ' from its own values before they are added to the accumulator.
                            FilaGral = _DASHBOARD.NewRow
                            FilaGral(n.a(396788401)) = IIf(filasTmp(n.a(396788192)).ToString.Trim <> String.Empty, filasTmp(n.a(396788192)).ToString.Trim, filasTmp(n.a(396788183)).ToString.Trim)
                            FilaGral(n.a(396788389)) = filasTmp(n.a(396788183)).ToString.Trim
                            FilaGral(n.a(396788379)) = filasTmp(n.a(396788174)).ToString.Trim
                            If _CONFIGTABLEDATA.Columns.Contains(n.a(396788361)) Then
                                FilaGral(n.a(396788361)) = filasTmp(n.a(396788361)).ToString.Trim
                            End If
                            If FilaGral(n.a(396788361)).ToString.Trim <> String.Empty Then
                                FilaGral(n.a(396788469)) = n.a(396814607)
                            End If
                            filasInferior = getFilaSup(filasTmp(n.a(396788183)).ToString.Trim, filasTmp(n.a(396788174)).ToString.Trim)
                            Dim FilasSup As Data.DataTable = getFilaSup(filasTmp(n.a(396788003)).ToString.Trim, filasTmp(n.a(396788008)).ToString.Trim)
                            fillInfodashBoard(FilaGral, filasInferior, FilasSup)
                            getDetalle(niveltmp, filasInferior)
                            If Not IsDBNull(filasTmp(n.a(396788161))) Then
                                saveNeedResultInStack(filasInferior, filasTmp(n.a(396788161)).ToString.Trim)
                            End If
                            _DASHBOARD.Rows.Add(FilaGral)
                        Case n.a(396788112)
                            niveltmp = 1
                            ' Always shown and filled from its own values. Those values are then
                            ' subtracted from the accumulator.
                            FilaGral = _DASHBOARD.NewRow
                            FilaGral(n.a(396788401)) = IIf(filasTmp(n.a(396788192)).ToString.Trim <> String.Empty, filasTmp(n.a(396788192)).ToString.Trim, filasTmp(n.a(396788183)).ToString.Trim)
                            FilaGral(n.a(396788389)) = filasTmp(n.a(396788183)).ToString.Trim
                            FilaGral(n.a(396788379)) = filasTmp(n.a(396788174)).ToString.Trim
                            If _CONFIGTABLEDATA.Columns.Contains(n.a(396788361)) Then
                                FilaGral(n.a(396788361)) = filasTmp(n.a(396788361)).ToString.Trim
                            End If
                            If FilaGral(n.a(396788361)).ToString.Trim <> String.Empty Then
                                FilaGral(n.a(396788469)) = n.a(396814607)
                            End If
                            filasInferior = getFilaSup(filasTmp(n.a(396788183)).ToString.Trim, filasTmp(n.a(396788174)).ToString.Trim)
                            Dim FilasSup As Data.DataTable = getFilaSup(filasTmp(n.a(396788003)).ToString.Trim, filasTmp(n.a(396788008)).ToString.Trim)
                            fillInfodashBoard(FilaGral, filasInferior, FilasSup)
                            getSubtraction(niveltmp, filasInferior)
                            If Not IsDBNull(filasTmp(n.a(396788161))) Then
                                saveNeedResultInStack(filasInferior, filasTmp(n.a(396788161)).ToString.Trim)
                            End If
                            _DASHBOARD.Rows.Add(FilaGral)
                        Case n.a(396788120)
                            niveltmp = 1
                            ' Adds this entry's values, then shows the accumulator itself and
                            ' clears it. Example: earlier entries added 10 and 15, this one adds
                            ' 5, so the row shows 30 and the next group starts empty.
                            getDetalle(niveltmp, getFilaSup(filasTmp(n.a(396788183)).ToString.Trim, filasTmp(n.a(396788174)).ToString.Trim))
                            Dim FilasSup As Data.DataTable = getFilaSup(filasTmp(n.a(396788003)).ToString.Trim, filasTmp(n.a(396788008)).ToString.Trim)
                            If Not IsDBNull(filasTmp(n.a(396788161))) Then
                                saveNeedResultInStack(_DTDETALLETEMP.Tables(niveltmp - 1), filasTmp(n.a(396788161)).ToString.Trim)
                            End If
                            ' Same visibility default as the saving case: hidden only when the
                            ' column exists and is False.
                            If Not _CONFIGTABLEDATA.Columns.Contains(n.a(396788208)) OrElse IsDBNull(filasTmp(n.a(396788208))) OrElse filasTmp(n.a(396788208)) = True Then
                                FilaGral = _DASHBOARD.NewRow
                                FilaGral(n.a(396788401)) = IIf(filasTmp(n.a(396788192)).ToString.Trim <> String.Empty, filasTmp(n.a(396788192)).ToString.Trim, filasTmp(n.a(396788183)).ToString.Trim)
                                FilaGral(n.a(396788389)) = filasTmp(n.a(396788183)).ToString.Trim
                                FilaGral(n.a(396788379)) = filasTmp(n.a(396788174)).ToString.Trim
                                If _CONFIGTABLEDATA.Columns.Contains(n.a(396788361)) Then
                                    FilaGral(n.a(396788361)) = filasTmp(n.a(396788361)).ToString.Trim
                                End If
                                If FilaGral(n.a(396788361)).ToString.Trim <> String.Empty Then
                                    FilaGral(n.a(396788469)) = n.a(396814607)
                                End If
                                ' Fills from table 0, the running total, rather than from this
                                ' entry's values.
                                fillInfodashBoard(FilaGral, _DTDETALLETEMP.Tables(niveltmp - 1), FilasSup)
                                _DASHBOARD.Rows.Add(FilaGral)
                            End If
                            ' Empties the accumulator, so the next accumulating call seeds a fresh
                            ' row instead of adding to this total.
                            clearTable(niveltmp)
                        ' Like the previous case, but always shown. It saves the total before
                        ' clearing it and then appends a spacer row.
                        Case n.a(396788096)
                            niveltmp = 1
                            FilaGral = _DASHBOARD.NewRow
                            FilaGral(n.a(396788401)) = IIf(filasTmp(n.a(396788192)).ToString.Trim <> String.Empty, filasTmp(n.a(396788192)).ToString.Trim, filasTmp(n.a(396788183)).ToString.Trim)
                            FilaGral(n.a(396788389)) = filasTmp(n.a(396788183)).ToString.Trim
                            FilaGral(n.a(396788379)) = filasTmp(n.a(396788174)).ToString.Trim
                            If _CONFIGTABLEDATA.Columns.Contains(n.a(396788361)) Then
                                FilaGral(n.a(396788361)) = filasTmp(n.a(396788361)).ToString.Trim
                            End If
                            If FilaGral(n.a(396788361)).ToString.Trim <> String.Empty Then
                                FilaGral(n.a(396788469)) = n.a(396814607)
                            End If
                            getDetalle(niveltmp, getFilaSup(filasTmp(n.a(396788183)).ToString.Trim, filasTmp(n.a(396788174)).ToString.Trim))
                            Dim FilasSup As Data.DataTable = getFilaSup(filasTmp(n.a(396788003)).ToString.Trim, filasTmp(n.a(396788008)).ToString.Trim)
                            fillInfodashBoard(FilaGral, _DTDETALLETEMP.Tables(niveltmp - 1), FilasSup)
                            If Not IsDBNull(filasTmp(n.a(396788161))) Then
                                saveNeedResultInStack(_DTDETALLETEMP.Tables(niveltmp - 1), filasTmp(n.a(396788161)).ToString.Trim)
                            End If
                            clearTable(niveltmp)
                            _DASHBOARD.Rows.Add(FilaGral)
                            ' The spacer row sets only the first two text columns to empty
                            ' strings. Its numeric columns stay DBNull.
                            FilaGral = _DASHBOARD.NewRow
                            FilaGral(n.a(396788401)) = String.Empty
                            FilaGral(n.a(396788389)) = String.Empty
                            _DASHBOARD.Rows.Add(FilaGral)
                        Case n.a(396788104)
                            niveltmp = 1
                            ' Accumulates, saves the total under the save-column name and clears
                            ' it without adding any dashboard row.
                            getDetalle(niveltmp, getFilaSup(filasTmp(n.a(396788183)).ToString.Trim, filasTmp(n.a(396788174)).ToString.Trim))
                            ' The returned table is not kept, but getFilaSup still stores the pair
                            ' in _DTBASETOTALS.
                            getFilaSup(filasTmp(n.a(396788003)).ToString.Trim, filasTmp(n.a(396788008)).ToString.Trim)
                            If Not IsDBNull(filasTmp(n.a(396788161))) Then
                                saveNeedResultInStack(_DTDETALLETEMP.Tables(niveltmp - 1), filasTmp(n.a(396788161)).ToString.Trim)
                            End If
                            clearTable(niveltmp)
                    End Select
                Next
                If Not _DASHBOARD Is Nothing Then
                    ' The finished dashboard becomes the Compute source. A later presentation call
                    ' on this instance aggregates over this copy instead of the original source.
                    _SOURCEPRINCIPAL = _DASHBOARD.Copy
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(n.a(396787989) & ex.TargetSite.Name & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Recreates the working data set on each presentation. Table 0 is a copy of the accumulator
    ''' schema and its rows, so previous accumulator contents are discarded.
    ''' </summary>
    Private Sub generateDashboard()
        Dim result As Data.DataTable
        Try
            _DTDETALLETEMP = New Data.DataSet(n.a(396788064))
            If Not _STRUCTACUMULATOR Is Nothing Then
                ' This named table is immediately replaced by the Copy, which keeps
                ' _STRUCTACUMULATOR's table name.
                result = New Data.DataTable(n.a(396788053))
                result = _STRUCTACUMULATOR.Copy
                _DTDETALLETEMP.Tables.Add(result)
            End If
        Catch ex As Exception
            MessageBox.Show(n.a(396788033) & ex.TargetSite.Name.Trim & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Saves the first-row values of tablaSource under the name SaveInCell so that getFilaSup can
    ''' find them by RIF_CF. A blank name, a Nothing source or an empty source saves nothing and
    ''' keeps any earlier saved table.
    ''' </summary>
    Private Sub saveNeedResultInStack(tablaSource As Data.DataTable, SaveInCell As String)
        Dim detalleTemp As Data.DataTable
        Try
            If SaveInCell.Trim <> String.Empty AndAlso Not tablaSource Is Nothing AndAlso tablaSource.Rows.Count > 0 Then
                ' The first save copies the table with its schema. Later saves keep that table
                ' object and schema, so only columns present in it receive values from ImportRow.
                If _DTBASESTATEMENT.Tables(SaveInCell) Is Nothing Then
                    detalleTemp = tablaSource.Copy
                    detalleTemp.TableName = SaveInCell
                    _DTBASESTATEMENT.Tables.Add(detalleTemp)
                Else
                    _DTBASESTATEMENT.Tables(SaveInCell).Rows.Clear()
                    For Each ValueTmp As DataRow In tablaSource.Rows
                        _DTBASESTATEMENT.Tables(SaveInCell).ImportRow(ValueTmp)
                    Next
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(n.a(396787859) & ex.TargetSite.Name.Trim & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Returns a one-row table with the accumulator schema for a RIF_CF and RIF_SC pair. It tries,
    ''' in order: a saved table named RIF_CF, which ignores RIF_SC; the totals cache for the pair;
    ''' and finally fresh computation. A blank RIF_CF returns an empty, uncached table, which the
    ''' arithmetic helpers and fillInfodashBoard skip.
    ''' </summary>
    Private Function getFilaSup(RIF_CF As String, RIF_SC As String) As Data.DataTable
        Dim filasfilter_ As DataRow()
        Dim celdas() As String
        Dim RIFS As String = String.Empty
        Dim cnf As Data.DataColumn
        Dim tablefil As Data.DataTable

        Dim objFila As Data.DataRow
        Dim Ret As Data.DataTable = Nothing
        Try
            ' Escaping happens before any lookup, so saved names and cache keys are compared in
            ' their escaped form.
            RIF_CF = Funciones.sqlEscape(RIF_CF)
            RIF_SC = Funciones.sqlEscape(RIF_SC)
            ' RIF_CF is split on the same separator that joins cache keys. Cell 0 is matched to
            ' the first level row in sort order, cell 1 to the second, and so on.
            celdas = Split(RIF_CF, n.a(396787967))
            tablefil = _STRUCTACUMULATOR.Clone
            If RIF_CF <> String.Empty Then
                ' Only row 0 of a saved table is used.
                If Not _DTBASESTATEMENT.Tables(RIF_CF) Is Nothing AndAlso _DTBASESTATEMENT.Tables(RIF_CF).Rows.Count > 0 Then
                    tablefil.ImportRow(_DTBASESTATEMENT.Tables(RIF_CF).Rows(0))
                    Return tablefil
                End If
                If Not _DTBASETOTALS.Tables(RIF_CF & n.a(396787967) & RIF_SC) Is Nothing AndAlso _DTBASETOTALS.Tables(RIF_CF & n.a(396787967) & RIF_SC).Rows.Count > 0 Then
                    tablefil.ImportRow(_DTBASETOTALS.Tables(RIF_CF & n.a(396787967) & RIF_SC).Rows(0))
                    Return tablefil
                Else

                    ' With no stored procedure, values are aggregated from _SOURCEPRINCIPAL. If
                    ' there are fewer level rows than cells, nothing is computed and an empty
                    ' table is cached.
                    If _STOREDPROCEDURE = String.Empty Then
                        filasfilter_ = _NIVELES.Select(n.a(396818445), n.a(396781138))
                        If filasfilter_.Length >= celdas.Length Then
                            For elem As Integer = 0 To celdas.Length - 1
                                cnf = _SOURCEPRINCIPAL.Columns(filasfilter_(elem)(n.a(396781077)).ToString.Trim)
                                ' The column's .NET type name selects the comparison template. The
                                ' two names matched here use one template and any other type uses
                                ' the other.
                                Select Case cnf.DataType.ToString().Trim
                                    Case n.a(396787943), n.a(396787931)
                                        RIFS &= filasfilter_(elem)(n.a(396781077)).ToString.Trim & n.a(396787917) & celdas(elem).Trim & n.a(396787770)
                                    Case Else
                                        RIFS &= filasfilter_(elem)(n.a(396781077)).ToString.Trim & n.a(396784567) & celdas(elem).Trim & n.a(396787749)
                                End Select
                            Next
                            ' A non-blank RIF_SC adds one more clause on the first row of the
                            ' getTablaDeptos filter.
                            If RIF_SC.Trim <> String.Empty Then
                                filasfilter_ = _NIVELES.Select(n.a(396818509))
                                If filasfilter_.Length > 0 Then
                                    cnf = _SOURCEPRINCIPAL.Columns(filasfilter_(0)(n.a(396781077)).ToString.Trim)
                                    Select Case cnf.DataType.ToString().Trim
                                        Case n.a(396787943), n.a(396787931)
                                            RIFS &= filasfilter_(0)(n.a(396781077)).ToString.Trim & n.a(396787917) & RIF_SC.Trim & n.a(396787770)
                                        Case Else
                                            RIFS &= filasfilter_(0)(n.a(396781077)).ToString.Trim & n.a(396784567) & RIF_SC.Trim & n.a(396787749)
                                    End Select
                                End If
                            End If
                            ' Mid drops the last five characters of the built filter text before
                            ' Compute uses it.
                            RIFS = Mid(RIFS, 1, RIFS.Length - 5)
                            objFila = tablefil.NewRow()
                            For Each c As DataColumn In tablefil.Columns
                                Try
                                    ' Compute aggregates each accumulator column over the rows
                                    ' that match RIFS. A column that fails, for example because
                                    ' _SOURCEPRINCIPAL lacks it, is left DBNull without any
                                    ' message.
                                    objFila(c.ColumnName.Trim) = _SOURCEPRINCIPAL.Compute(n.a(396787729) & c.ColumnName.Trim & n.a(396787742), RIFS)
                                Catch
                                End Try
                            Next
                            tablefil.Rows.Add(objFila)
                        End If
                    Else
                        objFila = tablefil.NewRow()

                        If Not _STRUCTURE Is Nothing Then
                            ' Selects _STRUCTURE rows by RIF_CF and, only when given, by RIF_SC.
                            ' Values come from the first match. Without a match, a row of DBNulls
                            ' is still added.
                            filasfilter_ = _STRUCTURE.Select(n.a(396787718) & RIF_CF & n.a(396781310) & IIf(RIF_SC.Trim <> String.Empty, n.a(396787835) & RIF_SC & n.a(396781310), String.Empty))
                            If filasfilter_.Length > 0 Then
                                For Each cn As DataColumn In _STRUCTURE.Columns
                                    ' Skips two columns by comparing upper-cased names, and copies
                                    ' every other column with DBNull turned into 0. Columns
                                    ' missing from the accumulator schema throw and are ignored.
                                    If cn.ColumnName.ToUpper.Trim <> n.a(396787820) AndAlso cn.ColumnName.ToUpper.Trim <> n.a(396787805) Then
                                        Try
                                            objFila(cn.ColumnName.Trim) = IIf(Not IsDBNull(filasfilter_(0)(cn.ColumnName.Trim)), filasfilter_(0)(cn.ColumnName.Trim), 0)
                                        Catch
                                        End Try
                                    End If
                                Next
                            End If
                        End If
                        tablefil.Rows.Add(objFila)
                    End If
                End If

                ' Each pair is cached only the first time it is computed. Later calls return at
                ' the earlier cache check, but an empty result is cached and recomputed each time.
                If _DTBASETOTALS.Tables(RIF_CF & n.a(396787967) & RIF_SC) Is Nothing Then
                    Dim tableEspecialTemp As New Data.DataTable
                    tableEspecialTemp = tablefil.Copy
                    tableEspecialTemp.TableName = RIF_CF & n.a(396787967) & RIF_SC
                    _DTBASETOTALS.Tables.Add(tableEspecialTemp)
                End If
            End If
            Ret = tablefil

        Catch ex As Exception
            MessageBox.Show(n.a(396787791) & ex.TargetSite.Name & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return Ret
    End Function
    ''' <summary>
    ''' Adds row 0 of filasInferior into row 0 of the accumulator, column by column, for example 10
    ''' plus 5 gives 15. An empty accumulator is seeded with the incoming values, DBNull turned into
    ''' 0. A column whose addition throws is skipped and keeps its old value.
    ''' </summary>
    Private Sub getDetalle(niveltmp As Integer, filasInferior As Data.DataTable)
        Dim nameColu As String
        Try
            If Not filasInferior Is Nothing AndAlso filasInferior.Rows.Count > 0 AndAlso _DTDETALLETEMP.Tables.Count >= niveltmp Then
                If _DTDETALLETEMP.Tables(niveltmp - 1).Rows.Count > 0 Then
                    For Each cnv As DataColumn In _DTDETALLETEMP.Tables(niveltmp - 1).Columns
                        nameColu = cnv.ColumnName.Trim
                        Try
                            _DTDETALLETEMP.Tables(niveltmp - 1).Rows(0)(nameColu) = _DTDETALLETEMP.Tables(niveltmp - 1).Rows(0)(nameColu) + filasInferior.Rows(0)(cnv.ColumnName.Trim)
                        Catch ex As Exception
                            Continue For
                        End Try
                    Next
                Else
                    Dim filaTemporalNueva As Data.DataRow
                    filaTemporalNueva = _DTDETALLETEMP.Tables(niveltmp - 1).NewRow()
                    For Each cnv As DataColumn In _DTDETALLETEMP.Tables(niveltmp - 1).Columns
                        Try
                            filaTemporalNueva(cnv.ColumnName.Trim) = IIf(Not IsDBNull(filasInferior.Rows(0)(cnv.ColumnName.Trim)), filasInferior.Rows(0)(cnv.ColumnName.Trim), 0)
                        Catch
                            Continue For
                        End Try
                    Next
                    _DTDETALLETEMP.Tables(niveltmp - 1).Rows.Add(filaTemporalNueva)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(n.a(396789653) & ex.TargetSite.Name.Trim & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Copies row 0 of sourceTable into the dashboard row, with DBNull and NaN shown as 0. Each
    ''' suffixed column gets the value divided by TableInfo's value for the same column, for example
    ''' 50 over 200 gives 0.25. It gets 0 when either value is missing, non-numeric or the divisor
    ''' is 0.
    ''' </summary>
    Private Sub fillInfodashBoard(ByVal Row As Data.DataRow, ByVal sourceTable As Data.DataTable, ByVal TableInfo As Data.DataTable)
        Try
            If Not sourceTable Is Nothing AndAlso sourceTable.Rows.Count > 0 AndAlso Not Row Is Nothing Then
                For Each Colm As DataColumn In sourceTable.Columns
                    Try
                        ' The NaN test matters because getDivision stores Double results, and 0/0
                        ' produces NaN there.
                        Row(Colm.ColumnName.Trim) = IIf(Not IsDBNull(sourceTable.Rows(0)(Colm.ColumnName.Trim)) AndAlso Not Double.IsNaN(sourceTable.Rows(0)(Colm.ColumnName.Trim)), sourceTable.Rows(0)(Colm.ColumnName.Trim), 0)
                        If Not IsDBNull(sourceTable.Rows(0)(Colm.ColumnName.Trim)) AndAlso IsNumeric(sourceTable.Rows(0)(Colm.ColumnName.Trim)) AndAlso Not TableInfo Is Nothing AndAlso TableInfo.Rows.Count > 0 AndAlso Not IsDBNull(TableInfo.Rows(0)(Colm.ColumnName.Trim)) AndAlso IsNumeric(TableInfo.Rows(0)(Colm.ColumnName.Trim)) AndAlso CDbl(TableInfo.Rows(0)(Colm.ColumnName.Trim)) <> 0 Then
                            Row(Colm.ColumnName.Trim & n.a(396788452)) = sourceTable.Rows(0)(Colm.ColumnName.Trim) / TableInfo.Rows(0)(Colm.ColumnName.Trim)
                        Else
                            Row(Colm.ColumnName.Trim & n.a(396788452)) = 0
                        End If
                    Catch ex As Exception
                        Row(Colm.ColumnName.Trim) = 0
                        Row(Colm.ColumnName.Trim & n.a(396788452)) = 0
                        Continue For
                    End Try
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(n.a(396789729) & ex.TargetSite.Name.Trim & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Expands one configuration row into several dashboard rows by querying the workspace table
    ''' with a GROUP-style select list. When RIF_CF has as many cells as there are levels, a saved
    ''' or cached result is shown as a single row instead. With more cells than levels nothing
    ''' happens.
    ''' </summary>
    Private Sub getDetalleLink(RIF_CF As String, Descripcion As String, RIF_SC As String, FilasSup As Data.DataTable)
        Dim niveles() As DataRow
        Dim objFila As Data.DataRow
        Dim tablefil As Data.DataTable
        Dim celdas() As String
        Dim estructura As Data.DataTable
        Dim RIFS As String = String.Empty
        Dim i As Integer
        Dim campos As String
        Dim filasDeptos() As DataRow
        Dim cnf As Data.DataColumn
        Dim tipo As String = String.Empty
        campos = String.Empty
        Dim grupo As String
        Dim j As Integer
        Dim fila As Data.DataRow
        Dim tablaFila, tablaCopia As Data.DataTable
        Try
            If RIF_CF.Trim <> String.Empty Then
                celdas = Split(RIF_CF, n.a(396787967))
                tablefil = _STRUCTACUMULATOR.Clone
                ' Column types come from the workspace table structure here, whereas getFilaSup
                ' reads them from _SOURCEPRINCIPAL.
                estructura = _WorkSpace.getTableStruct()
                niveles = _NIVELES.Select(n.a(396818445), n.a(396781138), DataViewRowState.CurrentRows)
                If niveles.Length >= celdas.Length Then
                    ' The saved and cached shortcuts apply only when RIF_CF already names every
                    ' level. Partial keys always query the database.
                    If niveles.Length = celdas.Length Then
                        If Not _DTBASESTATEMENT.Tables(RIF_CF) Is Nothing AndAlso _DTBASESTATEMENT.Tables(RIF_CF).Rows.Count > 0 Then
                            tablefil.ImportRow(_DTBASESTATEMENT.Tables(RIF_CF).Rows(0))
                            objFila = _DASHBOARD.NewRow
                            objFila(n.a(396788401)) = Descripcion
                            objFila(n.a(396788389)) = RIF_CF
                            objFila(n.a(396788379)) = RIF_SC
                            fillInfodashBoard(objFila, tablefil, FilasSup)
                            _DASHBOARD.Rows.Add(objFila)
                            Exit Sub
                        End If
                        If Not _DTBASETOTALS.Tables(RIF_CF & n.a(396787967) & RIF_SC) Is Nothing AndAlso _DTBASETOTALS.Tables(RIF_CF & n.a(396787967) & RIF_SC).Rows.Count > 0 Then
                            tablefil.ImportRow(_DTBASETOTALS.Tables(RIF_CF & n.a(396787967) & RIF_SC).Rows(0))
                            objFila = _DASHBOARD.NewRow
                            objFila(n.a(396788401)) = Descripcion
                            objFila(n.a(396788389)) = RIF_CF
                            objFila(n.a(396788379)) = RIF_SC
                            fillInfodashBoard(objFila, tablefil, FilasSup)
                            _DASHBOARD.Rows.Add(objFila)
                            Exit Sub
                        End If
                    End If
                    For i = 0 To celdas.Length - 1
                        cnf = estructura.Columns(niveles(i)(n.a(396781077)).ToString.Trim)
                        tipo = cnf.DataType.ToString.Trim
                        If tipo = n.a(396787943) Or tipo = n.a(396787931) Then
                            ' Each clause after the first is prefixed with the joiner, so unlike
                            ' getFilaSup no trailing text needs trimming.
                            RIFS &= IIf(RIFS.Trim <> String.Empty, n.a(396787749) & niveles(i)(n.a(396781077)).ToString.Trim & n.a(396787917) & celdas(i).Trim & n.a(396781310), niveles(i)(n.a(396781077)).ToString.Trim & n.a(396787917) & celdas(i).Trim & n.a(396781310))
                        Else
                            RIFS &= IIf(RIFS.Trim <> String.Empty, n.a(396787749) & niveles(i)(n.a(396781077)).ToString.Trim & n.a(396784567) & celdas(i).Trim, niveles(i)(n.a(396781077)).ToString.Trim & n.a(396784567) & celdas(i).Trim)
                        End If
                    Next
                    If RIF_SC.Trim <> String.Empty Then
                        filasDeptos = _NIVELES.Select(n.a(396818509))
                        If filasDeptos.Length > 0 Then
                            cnf = estructura.Columns(filasDeptos(0)(n.a(396781077)).ToString.Trim)
                            tipo = cnf.DataType.ToString.Trim
                            If tipo = n.a(396787943) Or tipo = n.a(396787931) Then
                                RIFS &= IIf(RIFS.Trim <> String.Empty, n.a(396787749) & filasDeptos(0)(n.a(396781077)).ToString.Trim & n.a(396787917) & RIF_SC.Trim & n.a(396781310), filasDeptos(0)(n.a(396781077)).ToString.Trim & n.a(396787917) & RIF_SC.Trim & n.a(396781310))
                            Else
                                RIFS &= IIf(RIFS.Trim <> String.Empty, n.a(396787749) & filasDeptos(0)(n.a(396781077)).ToString.Trim & n.a(396784567) & RIF_SC.Trim, filasDeptos(0)(n.a(396781077)).ToString.Trim & n.a(396784567) & RIF_SC.Trim)
                            End If
                        End If
                    End If
                    ' The first select item comes from the last level row: field n.a(396768791),
                    ' extended with field n.a(396789566) when n.a(396768769) is non-empty.
                    If niveles(niveles.Length - 1)(n.a(396768769)).ToString.Trim <> String.Empty Then
                        campos = campos & niveles(niveles.Length - 1)(n.a(396768791)).ToString.Trim & n.a(396789552) & niveles(niveles.Length - 1)(n.a(396789566)).ToString.Trim & n.a(396789550)
                    Else
                        campos = campos & niveles(niveles.Length - 1)(n.a(396768791)).ToString.Trim & n.a(396789550)
                    End If
                    grupo = String.Empty
                    For j = 0 To niveles.Length - 1
                        ' Joins every level's field with n.a(396789513), giving one combined key
                        ' expression for the select list.
                        grupo &= IIf(grupo.Trim = String.Empty, niveles(j)(n.a(396768791)).ToString.Trim, n.a(396789513) & niveles(j)(n.a(396768791)).ToString.Trim)
                    Next
                    If grupo.Trim <> String.Empty Then
                        campos = campos & n.a(396781847) & grupo & n.a(396789625)
                    End If
                    ' Appends every accumulator column name, so each result row can be imported
                    ' into an accumulator-shaped table.
                    For Each cnf In tablefil.Columns
                        campos &= IIf(campos.Trim <> String.Empty, n.a(396781847) & cnf.ColumnName, cnf.ColumnName)
                    Next
                    tablefil = SqlHelper.ExecuteDatatable(n.a(396789615) & campos & n.a(396789593) & _WorkSpace.TableName & n.a(396755408) & RIFS, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                    If Not tablefil Is Nothing AndAlso tablefil.Rows.Count > 0 Then
                        For Each fila In tablefil.Rows
                            tablaFila = _STRUCTACUMULATOR.Clone
                            tablaFila.ImportRow(fila)
                            objFila = _DASHBOARD.NewRow
                            objFila(n.a(396788401)) = fila(n.a(396789572)).ToString.Trim
                            ' Each result row supplies its own description and RIF_CF value.
                            ' RIF_SC is passed through unchanged.
                            objFila(n.a(396788389)) = fila(n.a(396789411)).ToString.Trim
                            objFila(n.a(396788379)) = RIF_SC
                            fillInfodashBoard(objFila, tablaFila, FilasSup)
                            _DASHBOARD.Rows.Add(objFila)
                            ' Each expanded row is added into the accumulator immediately, so a
                            ' later accumulating-total case includes them.
                            getDetalle(1, tablaFila)
                            ' Caches each expanded row under its own key, so getFilaSup can reuse
                            ' it later. An existing entry is not overwritten.
                            If _DTBASETOTALS.Tables(fila(n.a(396789411)).ToString.Trim & n.a(396787967) & RIF_SC) Is Nothing Then
                                tablaCopia = tablaFila.Copy
                                tablaCopia.TableName = fila(n.a(396789411)).ToString.Trim & n.a(396787967) & RIF_SC
                                _DTBASETOTALS.Tables.Add(tablaCopia)
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(n.a(396789421) & ex.TargetSite.Name & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Subtracts row 0 of filasInferior from the accumulator, for example 100 minus 30 gives 70. An
    ''' empty accumulator is seeded with the negated values. Columns that fail are skipped.
    ''' </summary>
    Private Sub getSubtraction(niveltmp As Integer, filasInferior As Data.DataTable)
        Dim nameColu As String
        Try
            If Not filasInferior Is Nothing AndAlso filasInferior.Rows.Count > 0 AndAlso _DTDETALLETEMP.Tables.Count >= niveltmp Then

                If _DTDETALLETEMP.Tables(niveltmp - 1).Rows.Count > 0 Then

                    For Each cnv As DataColumn In _DTDETALLETEMP.Tables(niveltmp - 1).Columns
                        nameColu = cnv.ColumnName.Trim
                        Try
                            _DTDETALLETEMP.Tables(niveltmp - 1).Rows(0)(nameColu) = _DTDETALLETEMP.Tables(niveltmp - 1).Rows(0)(nameColu) - filasInferior.Rows(0)(cnv.ColumnName.Trim)
                        Catch ex As Exception
                            Continue For
                        End Try
                    Next
                Else
                    Dim filaTemporalNueva As Data.DataRow
                    filaTemporalNueva = _DTDETALLETEMP.Tables(niveltmp - 1).NewRow()
                    For Each cnv As DataColumn In _DTDETALLETEMP.Tables(niveltmp - 1).Columns
                        Try
                            filaTemporalNueva(cnv.ColumnName.Trim) = filasInferior.Rows(0)(cnv.ColumnName.Trim) * -1
                        Catch
                            Continue For
                        End Try
                    Next

                    _DTDETALLETEMP.Tables(niveltmp - 1).Rows.Add(filaTemporalNueva)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(n.a(396789492) & ex.TargetSite.Name.Trim & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Multiplies the accumulator by row 0 of filasInferior column by column. An empty accumulator
    ''' is seeded with the values unchanged, DBNull included, because no zero substitution happens
    ''' here.
    ''' </summary>
    Private Sub getMultiplication(niveltmp As Integer, filasInferior As Data.DataTable)
        Dim nameColu As String
        Try
            If Not filasInferior Is Nothing AndAlso filasInferior.Rows.Count > 0 AndAlso _DTDETALLETEMP.Tables.Count >= niveltmp Then
                If _DTDETALLETEMP.Tables(niveltmp - 1).Rows.Count > 0 Then

                    For Each cnv As DataColumn In _DTDETALLETEMP.Tables(niveltmp - 1).Columns
                        nameColu = cnv.ColumnName.Trim
                        Try
                            _DTDETALLETEMP.Tables(niveltmp - 1).Rows(0)(nameColu) = _DTDETALLETEMP.Tables(niveltmp - 1).Rows(0)(nameColu) * filasInferior.Rows(0)(cnv.ColumnName.Trim)
                        Catch ex As Exception
                            Continue For
                        End Try
                    Next
                Else
                    Dim filaTemporalNueva As Data.DataRow
                    filaTemporalNueva = _DTDETALLETEMP.Tables(niveltmp - 1).NewRow()
                    For Each cnv As DataColumn In _DTDETALLETEMP.Tables(niveltmp - 1).Columns
                        Try
                            filaTemporalNueva(cnv.ColumnName.Trim) = filasInferior.Rows(0)(cnv.ColumnName.Trim)
                        Catch
                            Continue For
                        End Try
                    Next

                    _DTDETALLETEMP.Tables(niveltmp - 1).Rows.Add(filaTemporalNueva)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(n.a(396789447) & ex.TargetSite.Name.Trim & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Divides the accumulator by row 0 of filasInferior. The columns are Double, so dividing by 0
    ''' gives infinity or NaN rather than an exception, and the column keeps that value. An empty
    ''' accumulator is seeded with the values unchanged.
    ''' </summary>
    Private Sub getDivision(niveltmp As Integer, filasInferior As Data.DataTable)
        Dim nameColu As String
        Try
            If Not filasInferior Is Nothing AndAlso filasInferior.Rows.Count > 0 AndAlso _DTDETALLETEMP.Tables.Count >= niveltmp Then
                If _DTDETALLETEMP.Tables(niveltmp - 1).Rows.Count > 0 Then

                    For Each cnv As DataColumn In _DTDETALLETEMP.Tables(niveltmp - 1).Columns
                        nameColu = cnv.ColumnName.Trim
                        Try
                            _DTDETALLETEMP.Tables(niveltmp - 1).Rows(0)(nameColu) = _DTDETALLETEMP.Tables(niveltmp - 1).Rows(0)(nameColu) / filasInferior.Rows(0)(cnv.ColumnName.Trim)
                        Catch ex As Exception
                            Continue For
                        End Try
                    Next
                Else
                    Dim filaTemporalNueva As Data.DataRow
                    filaTemporalNueva = _DTDETALLETEMP.Tables(niveltmp - 1).NewRow()
                    For Each cnv As DataColumn In _DTDETALLETEMP.Tables(niveltmp - 1).Columns
                        Try
                            filaTemporalNueva(cnv.ColumnName.Trim) = filasInferior.Rows(0)(cnv.ColumnName.Trim)
                        Catch
                            Continue For
                        End Try
                    Next

                    _DTDETALLETEMP.Tables(niveltmp - 1).Rows.Add(filaTemporalNueva)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(n.a(396789269) & ex.TargetSite.Name.Trim & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Removes the accumulator rows but keeps its columns, so the next getDetalle, getSubtraction,
    ''' getMultiplication or getDivision call seeds a new first row.
    ''' </summary>
    Private Sub clearTable(niveltmp As Integer)
        Try

            If niveltmp <= _DTDETALLETEMP.Tables.Count AndAlso Not _DTDETALLETEMP.Tables(niveltmp - 1) Is Nothing Then
                _DTDETALLETEMP.Tables(niveltmp - 1).Clear()
            End If

        Catch ex As Exception
            MessageBox.Show(n.a(396789351) & ex.TargetSite.Name.Trim & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Public Sub SaveaCopy()
        Dim sql As String
        Dim nextId As Integer
        'id nuevo para configuracion
        Dim nuevoidConfig As String = String.Empty
        Dim tmpDt As Data.DataTable
        Dim nuevoNombre As String = String.Empty
        Dim nuevoIdbook As Integer = 0
        Dim startFind As Boolean = False
        Try
            Dim frmCopiarTableObj As New frmCopiarTablero
            ' Yes keeps the current configuration-file name and locks that text box. No proposes a
            ' new name built from random digits.
            If MessageBox.Show(n.a(396789171), n.a(396789221), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                startFind = True
            End If
            If Not startFind Then
                Dim tc As Random
                Dim timeMark As Date

                timeMark = Now
                ' The seed is the current millisecond, 0 to 999.
                tc = New Random(timeMark.Millisecond)
                Dim i As Integer = 1
                Do
                    ' nextId is an Integer, so each step joins the digit as text and converts
                    ' back. Digits 5, 2, 9 give 5, then 52, then 529, and a leading 0 disappears.
                    ' On the Yes path nextId stays 0.
                    nextId = nextId & tc.Next(0, 10)
                    i += 1
                Loop While i <= 3
            End If
            ' Proposed names are cut to 19 characters for the configuration file and to 49 for the
            ' dashboard name.
            frmCopiarTableObj.TxtNombreConfiguracionTablero.Text = IIf(Not startFind, Mid(n.a(396789206) & CStr(_CVEAREATRABAJO) & CStr(nextId), 1, 19), Mid(_ARCHIVOCONFIGURACION, 1, 19))

            frmCopiarTableObj.TxtNombreConfiguracionTablero.ReadOnly = startFind
            frmCopiarTableObj.TxtNombreTablero.Text = Mid(_nombre & n.a(396815417) & CStr(nextId), 1, 49)
            frmCopiarTableObj.ShowDialog()
            If frmCopiarTableObj.SELECCIONOK Then
                ' Both values are escaped before being embedded in the copy batch.
                nuevoidConfig = ModFunciones.sqlEscape(frmCopiarTableObj.TxtNombreConfiguracionTablero.Text.Trim)
                nuevoNombre = ModFunciones.sqlEscape(frmCopiarTableObj.TxtNombreTablero.Text.Trim)
                sql = n.a(396789186) & nuevoNombre & n.a(396781828) & nuevoidConfig & n.a(396788933) & CStr(_Id_In_CONFIGNAME) & n.a(396790667) & CStr(_Id_In_CONFIGNAME) & n.a(396808624)

                ' The configuration file is copied only on the No path and only when the new name
                ' differs from the current one, ignoring case.
                sql &= IIf(Not startFind AndAlso nuevoidConfig.Trim.ToUpper <> _ARCHIVOCONFIGURACION.Trim.ToUpper, n.a(396790406) & nuevoidConfig & n.a(396790520) & ModFunciones.sqlEscape(_ARCHIVOCONFIGURACION) & n.a(396790505), String.Empty)

                sql &= n.a(396790486)
                sql &= n.a(396787070)

                ' The new configuration name is embedded four times in this part of the batch.
                sql &= n.a(396790466) & nuevoidConfig & n.a(396790340) & nuevoidConfig & n.a(396790245) & nuevoidConfig & n.a(396790215) & nuevoidConfig & n.a(396790049)

                sql &= n.a(396790103)

                tmpDt = SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                ' The batch must return a row whose id column is greater than 0. That value
                ' becomes the new dashboard id.
                If Not tmpDt Is Nothing AndAlso tmpDt.Rows.Count > 0 AndAlso tmpDt.Columns.Contains(n.a(396789941)) AndAlso Not IsDBNull(tmpDt.Rows(0)(n.a(396789941))) AndAlso tmpDt.Rows(0)(n.a(396789941)) > 0 Then
                    nuevoIdbook = CInt(tmpDt.Rows(0)(n.a(396789941)))
                    ' The new procedure is built from this dashboard's level tables and workspace
                    ' table but names the new configuration file. Its name is SPBASENAME followed
                    ' by the new id.
                    If CreateDashBoardBaseSP(getTablaNiveles(), getTablaDeptos(), getTablaDatos(), _WorkSpace.TableName, nuevoidConfig, SPBASENAME() & CStr(nuevoIdbook)) = 0 Then
                        sql = n.a(396789927) & SPBASENAME() & CStr(nuevoIdbook) & n.a(396790003) & CStr(nuevoIdbook) & n.a(396784269)
                        ' Exactly one updated row is expected when storing the procedure name on
                        ' the new record.
                        If SqlHelper.ExecuteNonQuery(sql, [GLOBAL].CONFIG.CONN_STRING_BOOK) <> 1 Then
                            MessageBox.Show(n.a(396789991), n.a(396778636), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        End If
                    Else
                        MessageBox.Show(n.a(396789991), n.a(396778636), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    MessageBox.Show(n.a(396789872))
                Else
                    MessageBox.Show(n.a(396789844), n.a(396778636), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
            frmCopiarTableObj = Nothing
        Catch ex As Exception
            MessageBox.Show(n.a(396791802) & ex.TargetSite.Name & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Opens its own connection, runs the named procedure with CommandType.StoredProcedure and a
    ''' 999-second timeout, and fills a DataTable. On any error it shows the message and returns
    ''' Nothing. The connection, command and adapter are released in Finally whether or not the call
    ''' succeeded.
    ''' </summary>
    Public Shared Function GetTablefromStoredProcedure(StoredProcedure As String) As Data.DataTable
        Dim ConnectionObj As SqlClient.SqlConnection = Nothing
        Dim cmd As SqlClient.SqlCommand = Nothing
        Dim Dataadaptertmp As SqlClient.SqlDataAdapter = Nothing
        Dim Datatable = New Data.DataTable
        Dim dt As Data.DataTable = Nothing
        Try
            ConnectionObj = New SqlClient.SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
            'conectando contra la bdd
            ConnectionObj.Open()
            cmd = New System.Data.SqlClient.SqlCommand
            cmd.Connection = ConnectionObj

            cmd.CommandTimeout = 999
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = StoredProcedure
            Dataadaptertmp = New SqlClient.SqlDataAdapter(cmd)
            Dataadaptertmp.Fill(Datatable)
            dt = Datatable

        Catch ex As Exception
            MessageBox.Show(n.a(396791602) & ex.Message)

        Finally
            If Not ConnectionObj Is Nothing Then ConnectionObj.Close()
            If Not cmd Is Nothing Then cmd.Dispose()
            If Not Dataadaptertmp Is Nothing Then Dataadaptertmp.Dispose()
            Datatable.Dispose()
            If Not ConnectionObj Is Nothing Then ConnectionObj.Dispose()
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Runs one fixed query and returns its table, or Nothing after a message when it fails.
    ''' </summary>
    Public Shared Function getAllTablerosandFolders() As Data.DataTable
        Dim Dts As Data.DataTable = Nothing

        Try
            Dts = SqlHelper.ExecuteDatatable(n.a(396791562), [GLOBAL].CONFIG.CONN_STRING_BOOK)

        Catch ex As Exception
            MessageBox.Show(n.a(396791646) & ex.TargetSite.Name & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return Dts
    End Function
    ''' <summary>
    ''' Assembles the text of a stored procedure from the data, department and level rows and runs
    ''' it as one non-query. It returns 0 once that statement runs without an exception. It returns
    ''' -1 when any input table is Nothing, there are no data or level rows, or an error occurs.
    ''' </summary>
    Public Shared Function CreateDashBoardBaseSP(dtNiveles As Data.DataTable, dtDepartamento As Data.DataTable, dtDatos As Data.DataTable, WSTable As String, ConfigTable As String, SPName As String) As Integer
        Dim sqlmaster As String
        Dim filas(), filasDeptos() As Data.DataRow
        Dim fila As Data.DataRow
        Dim DeptosDetalle, DeptosResumen, DeptosNames As String
        DeptosDetalle = String.Empty
        DeptosResumen = String.Empty
        DeptosNames = String.Empty
        Dim DeptoDetalle As String = String.Empty
        Dim DeptoResumen As String = String.Empty
        Dim nombreDocumento As String = String.Empty
        Dim tablesSourceTotals As String = String.Empty
        Dim tablasourceDetalle As String = String.Empty
        Dim detallefilter As String = String.Empty
        Dim detalleSource As String = String.Empty

        Dim i As Integer
        Dim result As Object
        Try
            If Not dtNiveles Is Nothing AndAlso Not dtDepartamento Is Nothing AndAlso Not dtDatos Is Nothing Then
                ' One fragment per data row goes into each of three lists, sorted. The first item
                ' gets a different prefix from later items, so the lists read as joined sequences.
                filas = dtDatos.Select(String.Empty, n.a(396781138), DataViewRowState.CurrentRows)
                If filas.Length > 0 Then
                    For Each fila In filas
                        DeptosDetalle &= IIf(DeptosDetalle.Trim = String.Empty, n.a(396791431) & fila(n.a(396781077)).ToString.Trim & n.a(396791439), n.a(396783823) & fila(n.a(396781077)).ToString.Trim & n.a(396791439))
                        DeptosResumen &= IIf(DeptosResumen.Trim = String.Empty, n.a(396791431) & fila(n.a(396781077)).ToString.Trim & n.a(396783815), n.a(396783823) & fila(n.a(396781077)).ToString.Trim & n.a(396783815))
                        DeptosNames &= IIf(DeptosNames.Trim = String.Empty, n.a(396791545) & fila(n.a(396781077)).ToString.Trim & n.a(396791525), n.a(396791532) & fila(n.a(396781077)).ToString.Trim & n.a(396791525))
                    Next
                Else
                    MessageBox.Show(n.a(396791518))
                    ' Exit Try skips the remaining statements and reaches the final Return -1.
                    Exit Try
                End If

                ' Only the first department row is used.
                filasDeptos = dtDepartamento.Select(String.Empty, String.Empty, DataViewRowState.CurrentRows)
                If filasDeptos.Length > 0 Then
                    DeptoDetalle &= n.a(396791314) & filasDeptos(0)(n.a(396781077)).ToString.Trim & n.a(396791325)
                    DeptoResumen &= n.a(396791314) & filasDeptos(0)(n.a(396781077)).ToString.Trim & n.a(396791413)
                End If
                filas = dtNiveles.Select(String.Empty, n.a(396781138), DataViewRowState.CurrentRows)

                If filas.Length > 0 Then
                    tablesSourceTotals = n.a(396791397) & DeptosResumen & n.a(396791229) & DeptosNames & n.a(396791199) & WSTable & n.a(396791178)
                    tablasourceDetalle = n.a(396791284) & DeptosResumen & n.a(396791091) & DeptosNames & n.a(396791199) & WSTable & n.a(396791178)
                    ' nombreDocumento grows with each level, so block i covers levels 1 to i. With
                    ' levels A, B and C the blocks use A, then A and B, then A, B and C.
                    For i = 0 To filas.Length - 1
                        nombreDocumento &= IIf(i = 0, n.a(396791431) & filas(i)(n.a(396781077)).ToString.Trim & n.a(396791066) & CStr(i + 1), n.a(396791314) & filas(i)(n.a(396781077)).ToString.Trim & n.a(396791066) & CStr(i + 1))

                        ' With a department, each block gets two variants, one with and one
                        ' without the department fields. Without a department, a single variant is
                        ' built.
                        If DeptoDetalle <> String.Empty Then
                            detallefilter &= n.a(396791048) & CStr(i + 1) & n.a(396784269)
                            detallefilter &= n.a(396791141)
                            detallefilter &= n.a(396791125)
                            detallefilter &= tablesSourceTotals & nombreDocumento & n.a(396784269)
                            detallefilter &= n.a(396790961)
                            detallefilter &= tablesSourceTotals & nombreDocumento & DeptoResumen & n.a(396784269)
                            detallefilter &= n.a(396790950)
                            detallefilter &= n.a(396784269)

                            detalleSource &= n.a(396790928) & CStr(i + 1) & n.a(396784269)
                            detalleSource &= n.a(396791141)
                            detalleSource &= n.a(396790927)
                            detalleSource &= tablasourceDetalle & nombreDocumento & n.a(396784269)
                            detalleSource &= n.a(396790961)
                            detalleSource &= tablasourceDetalle & nombreDocumento & DeptoDetalle & n.a(396784269)
                            detalleSource &= n.a(396790950)
                            detalleSource &= n.a(396784269)

                        Else
                            detallefilter &= n.a(396790928) & CStr(i + 1) & n.a(396784269)
                            detallefilter &= tablesSourceTotals & nombreDocumento & n.a(396784269)
                            detallefilter &= n.a(396784269)
                            detalleSource &= n.a(396790928) & CStr(i + 1) & n.a(396784269)
                            detalleSource &= tablasourceDetalle & nombreDocumento & n.a(396784269)
                            detalleSource &= n.a(396784269)
                        End If
                    Next

                Else
                    MessageBox.Show(n.a(396790995), n.a(396784139), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Try
                End If

                ' A scalar check on SPName chooses between two header templates: the String.Format
                ' one when it returns 1, the concatenated one otherwise.
                result = SqlHelper.ExecuteScalar(n.a(396790846) & SPName & n.a(396790805) & n.a(396790797), [GLOBAL].CONFIG.CONN_STRING_BOOK)
                If Not result Is Nothing AndAlso IsNumeric(result) AndAlso result = 1 Then
                    sqlmaster = String.Format(n.a(396790852), SPName, n.a(396784269))
                Else
                    sqlmaster = n.a(396817390) & SPName & n.a(396817377)
                End If
                ' The whole procedure text is built and executed in one call. It embeds the
                ' current time, the configuration-file name and the two block lists. The
                ' affected-row count is not examined.
                SqlHelper.ExecuteNonQuery(n.a(396817359) & n.a(396792750) & CStr(Now) & n.a(396784269) & n.a(396792709) & n.a(396792776) & n.a(396817084) & sqlmaster & n.a(396784269) & n.a(396817147) & n.a(396817120) & n.a(396792596) & n.a(396792666) & n.a(396792491) & n.a(396784269) & n.a(396792451) & n.a(396792552) & n.a(396792542) & n.a(396792362) & n.a(396792433) & n.a(396792410) & n.a(396792230) & n.a(396792202) & n.a(396792302) & n.a(396792114) & n.a(396784269) & n.a(396792104) & n.a(396792074) & n.a(396784269) & n.a(396792173) & n.a(396791988) & n.a(396791965) & n.a(396792038) & n.a(396792015) & n.a(396791824) & n.a(396791929) & n.a(396791874) & n.a(396793771) & n.a(396793740) & n.a(396793813) & n.a(396784269) & n.a(396793652) & n.a(396784269) & n.a(396784269) & n.a(396793605) & n.a(396793703) & n.a(396793709) & n.a(396756723) & n.a(396784269) & n.a(396793679) & n.a(396793703) & n.a(396793518) & n.a(396793587) & DeptosDetalle & n.a(396756723) & n.a(396784269) & n.a(396784269) & n.a(396793554) & n.a(396793376) & n.a(396793363) & ConfigTable & n.a(396793259) & n.a(396784269) & n.a(396793217) & n.a(396793319) & n.a(396793284) & n.a(396784269) & n.a(396793205) & n.a(396817120) & n.a(396793172) & n.a(396793015) & n.a(396793005) & n.a(396792971) & n.a(396793057) & n.a(396793055) & n.a(396792885) & n.a(396792851) & n.a(396792841) & n.a(396792935) & n.a(396784269) & n.a(396792925) & n.a(396794797) & n.a(396794853) & n.a(396784269) & n.a(396794829) & n.a(396817120) & n.a(396794539) & n.a(396794507) & n.a(396784269) & n.a(396794421) & n.a(396793376) & n.a(396794368) & n.a(396794465) & n.a(396794460) & n.a(396794302) & n.a(396793205) & n.a(396817120) & n.a(396794258) & n.a(396784269) & n.a(396794366) & n.a(396794316) & n.a(396794114) & n.a(396794192) & n.a(396794022) & n.a(396794100) & n.a(396794058) & n.a(396793880) & n.a(396793966) & n.a(396784269) & n.a(396784269) & n.a(396794460) & n.a(396794302) & n.a(396795836) & n.a(396795816) & n.a(396795786) & n.a(396784269) & detalleSource & n.a(396795836) & n.a(396784269) & n.a(396793172) & n.a(396793015) & n.a(396793005) & n.a(396792971) & n.a(396793057) & n.a(396793055) & n.a(396792885) & n.a(396792851) & n.a(396792841) & n.a(396792935) & n.a(396784269) & n.a(396792925) & n.a(396784269) & n.a(396795887) & n.a(396795659) & n.a(396817120) & n.a(396794539) & n.a(396795550) & n.a(396784269) & n.a(396794421) & n.a(396793376) & n.a(396794368) & n.a(396794465) & n.a(396794460) & n.a(396794302) & n.a(396793205) & n.a(396817120) & n.a(396794258) & n.a(396784269) & n.a(396794366) & n.a(396794316) & n.a(396794114) & n.a(396794192) & n.a(396794022) & n.a(396794100) & n.a(396794058) & n.a(396793880) & n.a(396793966) & n.a(396784269) & n.a(396784269) & n.a(396794460) & n.a(396794302) & n.a(396795836) & n.a(396795816) & n.a(396795786) & n.a(396784269) & detallefilter & n.a(396795836) & n.a(396784269) & n.a(396795595) & n.a(396784269) & n.a(396793319) & n.a(396793284) & n.a(396784269) & n.a(396795836) & n.a(396784269) & n.a(396795409) & n.a(396795510) & n.a(396784269) & n.a(396795486) & n.a(396784269) & n.a(396795324) & n.a(396795288) & n.a(396784269) & n.a(396795836), [GLOBAL].CONFIG.CONN_STRING_BOOK)
                Return 0
            Else
                MessageBox.Show(n.a(396795385), n.a(396784139), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show(n.a(396795342) & ex.TargetSite.Name & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Fixed name prefix. SaveaCopy appends the new dashboard id to it to name the copy's stored
    ''' procedure.
    ''' </summary>
    Public Shared Function SPBASENAME() As String
        Return n.a(396795165)
    End Function
    ''' <summary>
    ''' Starts the recursive export with an empty array of processed ids.
    ''' </summary>
    Public Shared Function generateExcelFile(ByVal idTablero As Integer) As Boolean
        Dim StartInd(-1) As Integer
        Return generateExcelFile(idTablero, StartInd)
    End Function
    ''' <summary>
    ''' Exports one dashboard, then recurses into related dashboards. idsprocessed is ByRef, so
    ''' every level of the recursion shares one growing list, and an id already in it is not
    ''' exported again. The return value reflects only this dashboard's own save.
    ''' </summary>
    Private Shared Function generateExcelFile(idTablero As Integer, ByRef idsprocessed As Integer()) As Boolean
        Dim newTab As Data.DataTable
        Dim objRow As Data.DataRow
        Dim excelFolder As String
        Dim dtTemp As Data.DataTable
        Dim TableroControlobj As CLS_TABLEROCONTROL
        Dim bExcelSaved As Boolean = False
        Dim dt As Data.DataTable
        Dim encontrado As Boolean
        Dim i As Integer
        Dim row As DataRow
        Try
            ' A fully loaded instance is needed, because the export reads Id, NOMBRE, WorkSpace
            ' and ARCHIVOCONFIGURACION after generating the table.
            TableroControlobj = New CLS_TABLEROCONTROL(idTablero, True)
            newTab = TableroControlobj.getDashBoardPresentation

            If Not newTab Is Nothing Then
                ' Keeps only the description, renamed, and the numeric columns. The other four
                ' text columns are internal to dashboard generation.
                If newTab.Columns.Contains(n.a(396788401)) Then
                    newTab.Columns(n.a(396788401)).ColumnName = n.a(396795263)
                End If
                If newTab.Columns.Contains(n.a(396788389)) Then
                    newTab.Columns.Remove(newTab.Columns(n.a(396788389)))
                End If
                If newTab.Columns.Contains(n.a(396788379)) Then
                    newTab.Columns.Remove(newTab.Columns(n.a(396788379)))
                End If
                If newTab.Columns.Contains(n.a(396788361)) Then
                    newTab.Columns.Remove(newTab.Columns(n.a(396788361)))
                End If
                If newTab.Columns.Contains(n.a(396788469)) Then
                    newTab.Columns.Remove(newTab.Columns(n.a(396788469)))
                End If
                ' Files go to a folder under the application's startup path that includes the
                ' user's login. It is created when missing.
                excelFolder = Funciones.mod_path_(Application.StartupPath & n.a(396795243) & [GLOBAL].gUsuario.Login & n.a(396795221))
                If Not Directory.Exists(excelFolder) Then
                    Directory.CreateDirectory(excelFolder)
                End If
                ' A result of 0 or more means the file was saved. Only then is the id recorded and
                ' related dashboards processed.
                If CLS_Excel.Save2ExcelFile(newTab, excelFolder & CStr(TableroControlobj.Id) & n.a(396815417) & TableroControlobj.NOMBRE) >= 0 Then
                    ' ReDim Preserve grows the array by one: a length of 2 becomes 3, and the new
                    ' last slot takes this id.
                    ReDim Preserve idsprocessed(idsprocessed.Length)
                    idsprocessed(idsprocessed.Length - 1) = idTablero
                    ' When prompts are set, a second file is written with three information rows
                    ' placed before the dashboard rows. Its name starts with the first four
                    ' characters of the prompts.
                    If TableroControlobj.WorkSpace.objSessWS.ActualPrompts IsNot Nothing AndAlso TableroControlobj.WorkSpace.objSessWS.ActualPrompts.Trim <> String.Empty Then
                        dtTemp = newTab.Clone
                        objRow = dtTemp.NewRow()
                        objRow(0) = n.a(396795214) & TableroControlobj.WorkSpace.objSessWS.AditionalInfo1
                        dtTemp.Rows.Add(objRow)
                        objRow = dtTemp.NewRow()
                        objRow(0) = n.a(396795069) & TableroControlobj.WorkSpace.objSessWS.AditionalInfo2
                        dtTemp.Rows.Add(objRow)
                        objRow = dtTemp.NewRow()
                        objRow(0) = n.a(396795052) & TableroControlobj.WorkSpace.objSessWS.AditionalInfo3

                        dtTemp.Rows.Add(objRow)
                        For Each rowAux As Data.DataRow In newTab.Rows
                            dtTemp.ImportRow(rowAux)
                        Next
                        CLS_Excel.Save2ExcelFile(dtTemp, excelFolder & Mid(TableroControlobj.WorkSpace.objSessWS.ActualPrompts, 1, 4).Trim & n.a(396815417) & CStr(TableroControlobj.Id) & n.a(396815417) & TableroControlobj.NOMBRE)
                    End If
                    ' Finds dashboards related through this configuration file. Each unprocessed
                    ' one is exported recursively, and its success is not checked.
                    dt = SqlHelper.ExecuteDatatable(n.a(396795011) & TableroControlobj.ARCHIVOCONFIGURACION.Trim & n.a(396795103), [GLOBAL].CONFIG.CONN_STRING_BOOK)
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each row In dt.Rows
                            encontrado = False
                            For i = 0 To idsprocessed.Length - 1
                                If idsprocessed(i) = row(n.a(396819052)) Then
                                    encontrado = True
                                End If
                            Next
                            If Not encontrado Then
                                generateExcelFile(CInt(row(n.a(396819052))), idsprocessed)
                            End If
                        Next
                    End If
                    bExcelSaved = True
                Else
                    bExcelSaved = False
                End If


            End If

        Catch ex As Exception
            MessageBox.Show(n.a(396796839) & ex.TargetSite.Name & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return bExcelSaved
    End Function
    ''' <summary>
    ''' Returns True when the count query returns 0, meaning the name was not found. On an error it
    ''' shows a message and returns the Boolean default False.
    ''' </summary>
    Public Shared Function validateDashBoardName(ByVal DashBoardName As String) As Boolean
        Try
            If CInt(SqlHelper.ExecuteScalar(n.a(396796903) & Funciones.sqlEscape(DashBoardName.Trim) & n.a(396796708), [GLOBAL].CONFIG.CONN_STRING_BOOK)) <> 0 Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            MessageBox.Show(n.a(396796737) & ex.TargetSite.Name & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    Public Shared Function validateDashBoardConfigFileName(ByVal DashBoardConfigFileName As String) As Boolean
        Try
            ' Same pattern for configuration-file names, with the escaped name embedded three
            ' times. Only the first occurrence is trimmed.
            If CInt(SqlHelper.ExecuteScalar(n.a(396796549) & Funciones.sqlEscape(DashBoardConfigFileName.Trim) & n.a(396796618) & Funciones.sqlEscape(DashBoardConfigFileName) & n.a(396796490) & Funciones.sqlEscape(DashBoardConfigFileName) & n.a(396796317), [GLOBAL].CONFIG.CONN_STRING_BOOK)) <> 0 Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            MessageBox.Show(n.a(396796354) & ex.TargetSite.Name & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Returns the rows matching the trimmed, escaped configuration-file name, or Nothing when the
    ''' query fails.
    ''' </summary>
    Public Shared Function FindbyConfigFile(ConfigFile As String) As Data.DataTable
        Dim dt As Data.DataTable = Nothing
        Try
            dt = SqlHelper.ExecuteDatatable(n.a(396796172) & Funciones.sqlEscape(ConfigFile.Trim) & n.a(396796226), [GLOBAL].CONFIG.CONN_STRING_BOOK)
        Catch ex As Exception
            MessageBox.Show(n.a(396796088) & ex.TargetSite.Name & n.a(396774992) & ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
        Return dt
    End Function
End Class
End Namespace
