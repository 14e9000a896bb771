Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.[GLOBAL]

Namespace eBook

    ''' <summary>
    ''' Keeps one row of the BLOQUES table in private fields. GetDatosBloque fills them, either
    ''' directly or through the CVE_BLOQ constructor, and insert writes them back. Several read-only
    ''' members (TAB_ENC, TAB_DET, es_AreaTrabajo, es_Virtual) read the cached _dtbloque instead of
    ''' the fields, so they only reflect the last successful load. Database errors are shown in
    ''' message boxes and swallowed, so callers see Nothing, 0, -1 or defaults rather than
    ''' exceptions.
    ''' </summary>
    <Obsolete("You MUST not use this routine any more. Use minetra_logic.eBook.cls_book instead.")>
    Public Class CLS_BLOQUE
        '13/02/2012 - Agregar excluidos al Objeto, para que no se hagan inserts o saves de esos campos
        Public EncFixedFields() As String = {"CVE_DOC", "CVE_BLOQ", "FILENAME", "AUTHOR_DATE_INPUT", "AUTHOR_INPUT", "NOM_BLOQ", "CONS", "ESTATUS", "numerator", "CVE_AUX", "REPORTE"}
        ''' <summary>
        ''' Detail counterpart of EncFixedFields: it adds FOL_ACT and ULT_PASW and lacks CONS,
        ''' numerator, CVE_AUX and REPORTE.
        ''' </summary>
        Public DetFixedFields() As String = {"FOL_ACT", "CVE_BLOQ", "CVE_DOC", "FILENAME", "AUTHOR_DATE_INPUT", "AUTHOR_INPUT", "NOM_BLOQ", "ESTATUS", "ULT_PASW"}

        Dim _cve_bloq As Integer = 0
        Dim _des_bloq As String = String.Empty
        Dim _cve_doc As Integer = 0
        ''' <summary>
        ''' Now is evaluated when the instance is created, so an object that is never loaded reports
        ''' its own construction time as creation and closing date.
        ''' </summary>
        Dim _fha_crea As Date = Now
        Dim _FHA_CIERR As Date = Now
        Dim _FOL_INIT As Integer = 1
        Dim _FOL_ACT As Integer = 1
        ''' <summary>
        ''' Stored as a Char even though the ESTATUS property is a String, so only the first
        ''' character of any assigned status survives; "AB" is kept as "A".
        ''' </summary>
        Dim _ESTATUS As Char = "A"
        ''' <summary>
        ''' Taken from the global user at construction time; insert writes this value unless the
        ''' caller or a load replaces it.
        ''' </summary>
        Dim _ULT_PASW As String = gUsuario.Login
        Dim _ULT_ACC As Date = Now
        Dim _REPORTE As String = String.Empty
        Dim _puesto As Integer = 0
        ''' <summary>
        ''' getBookType treats any value other than the exact text "NO" as a deleted book, so this
        ''' default keeps a new object out of that category.
        ''' </summary>
        Dim _BlqXmes As String = "NO"
        Dim _repblq As String = String.Empty
        Dim _proopc As String = String.Empty
        Dim _paropc As String = String.Empty
        Dim _proobg As String = String.Empty
        Dim _parobg As String = String.Empty
        Dim _bookvirtual As Integer = 0
        Dim _areatrabajo As Boolean = False
        Dim _interno As Boolean = False
        Dim _excel As Boolean = False
        Dim _RELATED_FILE As String = String.Empty
        ''' <summary>
        ''' Cached copy of the row loaded by GetDatosBloque, including the TAB_ENC and TAB_DET
        ''' columns from the area join; it stays Nothing until a load with a key above zero runs.
        ''' </summary>
        Dim _dtbloque As DataTable
        Dim partial_name_1 As String = String.Empty
        Dim partial_name_2 As String = String.Empty
        Dim partial_name_3 As String = String.Empty
        Dim partial_name_4 As String = String.Empty
        Dim partial_name_5 As String = String.Empty
        ''' <summary>
        ''' Unlike most fields these two have no initializer and start at 0; they are written by
        ''' insert and filled from List_Id1 and List_Id2 on load.
        ''' </summary>
        Dim _list_id1 As Integer
        Dim _list_id2 As Integer
        Dim _folder As String = String.Empty

        ''' <summary>
        ''' Leaves every field at its default and _dtbloque at Nothing, so TAB_ENC, es_AreaTrabajo
        ''' and the template methods report that the block was not found until GetDatosBloque is
        ''' called.
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Loads immediately; a failed or empty load only shows a message, so the object is still
        ''' created with default values.
        ''' </summary>
        Public Sub New(ByVal CVE_BLOQ As Integer)
            _cve_bloq = CVE_BLOQ
            GetDatosBloque(CVE_BLOQ)
        End Sub

        ' Archivo relacionado que se creo para asociar a un archivo en el repositorio
        Public Property RELATED_FILE As String
            Get
                Return _RELATED_FILE
            End Get
            Set(value As String)
                _RELATED_FILE = value
            End Set
        End Property

        ''' <summary>
        ''' Recomputed on every read from the private flags, not from the cached table, so setters
        ''' such as EXCEL or INTERNO change it at once.
        ''' </summary>
        Public ReadOnly Property BookType As String
            Get
                Return getBookType()
            End Get
        End Property

        ''' <summary>
        ''' Setting the key does not reload anything: sqlCamposENC, sqlCamposDET, delete and
        ''' refreshWorkSpace use the new key, while TAB_ENC and es_AreaTrabajo keep reading the row
        ''' cached for the old one.
        ''' </summary>
        Public Property CVE_BLOQ() As Integer
            Get
                Return _cve_bloq
            End Get
            Set(ByVal Value As Integer)
                _cve_bloq = Value
            End Set
        End Property

        ''' <summary>
        ''' Se llena con el Query para llenar en Control
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property getdtBloque() As DataTable
            Get
                ' Returns the cached table itself, so rows changed by a caller also change what
                ' TAB_ENC, TAB_DET and the es_ properties read.
                Return _dtbloque
            End Get
        End Property

        ''' <summary>
        ''' Comes from the BLOQUES_AREAS join and names the ELB_ table used by refreshWorkSpace.
        ''' When nothing is cached, each read shows a message box and returns an empty string.
        ''' </summary>
        Public ReadOnly Property TAB_ENC As String
            Get
                If _dtbloque IsNot Nothing AndAlso _dtbloque.Rows.Count > 0 Then
                    Return _dtbloque.Rows(0)("TAB_ENC").ToString.Trim
                Else
                    MessageBox.Show("No se encontro información del Bloque", "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return String.Empty
                End If
            End Get
        End Property
        ''' <summary>
        ''' Same lookup as TAB_ENC for the TAB_DET column, with the same message box and empty
        ''' result when no row is cached.
        ''' </summary>
        Public ReadOnly Property TAB_DET As String
            Get
                If _dtbloque IsNot Nothing AndAlso _dtbloque.Rows.Count > 0 Then
                    Return _dtbloque.Rows(0)("TAB_DET").ToString.Trim
                Else
                    MessageBox.Show("No se encontro información del Bloque", "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return String.Empty
                End If

            End Get
        End Property

        ''' <summary>
        ''' The setter keeps the first 50 characters, so a 60-character name is stored cut to 50.
        ''' Values loaded by GetDatosBloque are assigned to the field directly and are not cut.
        ''' </summary>
        Public Property DES_BLOQ() As String
            Get
                Return _des_bloq
            End Get
            Set(ByVal Value As String)
                _des_bloq = Mid(Value, 1, 50)
            End Set
        End Property

        Public Property CVE_DOC() As Integer
            Get
                Return _cve_doc
            End Get
            Set(ByVal Value As Integer)
                _cve_doc = Value
            End Set
        End Property

        Public Property FHA_CREA() As Date
            Get
                Return _fha_crea
            End Get
            Set(ByVal Value As Date)
                _fha_crea = Value
            End Set
        End Property

        Public Property FHA_CIERR() As Date
            Get
                Return _FHA_CIERR
            End Get
            Set(ByVal Value As Date)
                _FHA_CIERR = Value
            End Set
        End Property

        Public Property FOL_INIT() As Integer
            Get
                Return _FOL_INIT
            End Get
            Set(ByVal Value As Integer)
                _FOL_INIT = Value
            End Set
        End Property

        Public Property FOL_ACT() As Integer
            Get
                Return _FOL_ACT
            End Get
            Set(ByVal Value As Integer)
                _FOL_ACT = Value
            End Set
        End Property

        ''' <summary>
        ''' Reading returns the one-character status held in the Char field; the setter converts the
        ''' string to Char, keeping its first character.
        ''' </summary>
        Public Property ESTATUS() As String
            Get
                Return _ESTATUS
            End Get
            Set(ByVal Value As String)
                _ESTATUS = Value
            End Set
        End Property

        Public Property ULT_PASW() As String
            Get
                Return _ULT_PASW
            End Get
            Set(ByVal Value As String)
                _ULT_PASW = Value
            End Set
        End Property

        Public Property ULT_ACC() As Date
            Get
                Return _ULT_ACC
            End Get
            Set(ByVal Value As Date)
                _ULT_ACC = Value
            End Set
        End Property

        Public Property REPORTE() As String
            Get
                Return _REPORTE
            End Get
            Set(ByVal Value As String)
                _REPORTE = Value
            End Set
        End Property

        Public Property PUESTO() As Integer
            Get
                Return _puesto
            End Get
            Set(ByVal Value As Integer)
                _puesto = Value
            End Set
        End Property

        ''' <summary>
        ''' Any value other than "NO" makes BookType return the deleted-book label, whatever the
        ''' other flags say.
        ''' </summary>
        Public Property BLQXMES() As String
            Get
                Return _BlqXmes
            End Get
            Set(ByVal Value As String)
                _BlqXmes = Value
            End Set
        End Property

        Public Property REPBLQ() As String
            Get
                Return _repblq
            End Get
            Set(ByVal Value As String)
                _repblq = Value
            End Set
        End Property

        Public Property PROOPC() As String
            Get
                Return _proopc
            End Get
            Set(ByVal Value As String)
                _proopc = Value
            End Set
        End Property

        Public Property PAROPC() As String
            Get
                Return _paropc
            End Get
            Set(ByVal Value As String)
                _paropc = Value
            End Set
        End Property

        Public Property PROOBG() As String
            Get
                Return _proobg
            End Get
            Set(ByVal Value As String)
                _proobg = Value
            End Set
        End Property

        Public Property PAROBG() As String
            Get
                Return _parobg
            End Get
            Set(ByVal Value As String)
                _parobg = Value
            End Set
        End Property

        ''' <summary>
        ''' es_Virtual and getBookType both test for exactly 1; other nonzero values do not count as
        ''' virtual.
        ''' </summary>
        Public Property BOOKVIRTUAL() As Integer
            Get
                Return _bookvirtual
            End Get
            Set(ByVal Value As Integer)
                _bookvirtual = Value
            End Set
        End Property

        ''' <summary>
        ''' Setting this flag changes BookType but not es_AreaTrabajo, which reads the cached table;
        ''' refreshWorkSpace and getWorkSpaceReportTable go by es_AreaTrabajo.
        ''' </summary>
        Public Property AREATRABAJO() As Boolean
            Get
                Return _areatrabajo
            End Get
            Set(ByVal Value As Boolean)
                _areatrabajo = Value
            End Set
        End Property

        Public Property INTERNO() As Boolean
            Get
                Return _interno
            End Get
            Set(ByVal Value As Boolean)
                _interno = Value
            End Set
        End Property

        Public Property EXCEL() As Boolean
            Get
                Return _excel
            End Get
            Set(ByVal Value As Boolean)
                _excel = Value
            End Set
        End Property

        ''' <summary>
        ''' The five partial names feed getDetailDescription: partial name n is looked up using row
        ''' n-1 of the configuration table for the document.
        ''' </summary>
        Public Property partialName1() As String
            Get
                Return partial_name_1
            End Get
            Set(ByVal Value As String)
                partial_name_1 = Value
            End Set
        End Property
        Public Property partialName2() As String
            Get
                Return partial_name_2
            End Get
            Set(ByVal Value As String)
                partial_name_2 = Value
            End Set
        End Property
        Public Property partialName3() As String
            Get
                Return partial_name_3
            End Get
            Set(ByVal Value As String)
                partial_name_3 = Value
            End Set
        End Property
        Public Property partialName4() As String
            Get
                Return partial_name_4
            End Get
            Set(ByVal Value As String)
                partial_name_4 = Value
            End Set
        End Property
        Public Property partialName5() As String
            Get
                Return partial_name_5
            End Get
            Set(ByVal Value As String)
                partial_name_5 = Value
            End Set
        End Property

        Public Property List_id1() As Integer
            Get
                Return _list_id1
            End Get
            Set(ByVal Value As Integer)
                _list_id1 = Value
            End Set
        End Property
        Public Property List_id2() As Integer
            Get
                Return _list_id2
            End Get
            Set(ByVal Value As Integer)
                _list_id2 = Value
            End Set
        End Property

        ''' <summary>
        ''' Decides from the cached row's AREATRABAJO column, not from the _areatrabajo field. A
        ''' DBNull column counts as False, and a missing row shows a message box before returning
        ''' False.
        ''' </summary>
        Public ReadOnly Property es_AreaTrabajo() As Boolean
            Get
                If (_dtbloque IsNot Nothing) AndAlso (_dtbloque.Rows.Count > 0) Then
                    ' The And is short-circuited, so the late-bound comparison with True is
                    ' reached only when the column holds a value.
                    If Not IsDBNull(_dtbloque.Rows(0)("AREATRABAJO")) AndAlso _dtbloque.Rows(0)("AREATRABAJO") = True Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    MessageBox.Show("No se encontro información del Bloque " & _cve_bloq, "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' A cached BOOKVIRTUAL of 1 gives True; DBNull, 0, 2 or any other value gives False.
        ''' </summary>
        Public ReadOnly Property es_Virtual() As Boolean
            Get
                If (_dtbloque IsNot Nothing) AndAlso (_dtbloque.Rows.Count > 0) Then
                    If Not IsDBNull(_dtbloque.Rows(0)("BOOKVIRTUAL")) AndAlso _dtbloque.Rows(0)("BOOKVIRTUAL") = 1 Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    MessageBox.Show("No se encontro información del Bloque " & _cve_bloq, "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
            End Get
        End Property
        Public ReadOnly Property sqlCamposENC() As String
            Get
                ' Only builds the text; nothing here runs it. With a key of 0 or below no WHERE is
                ' appended, so the query returns the whole BLOQUES table. RELATED_FILE is the
                ' TRACKING_ID of the active BOOK_MISSION_LINK row for the document.
                Return "Select B.CVE_BLOQ, B.DES_BLOQ, B.CVE_DOC, B.FHA_CREA, B.FHA_CIERR, B.FOL_INIT,B.FOL_ACT," _
                                & "B.ESTATUS, B.ULT_PASW, B.ULT_ACC, B.Reporte,B.PUESTO, B.BLQXMES, B.REPBLQ, B.PROOPC, B.PAROPC, " _
                                & "B.PROOBG, B.PAROBG, B.BOOKVIRTUAL, B.AREATRABAJO, INTERNO, EXCEL, (select TRACKING_ID FROM BOOK_MISSION_LINK WHERE REPORT_ID = B.CVE_DOC and ESTATUS = 'A') AS RELATED_FILE, B.EXCEL, B.List_Id1, B.List_Id2, B.PareNames1, B.PareNames2, B.PareNames3, B.PareNames4, B.PareNames5, B.folder " _
                                & "FROM BLOQUES B " _
                                & IIf(_cve_bloq > 0, " WHERE B.CVE_BLOQ=" & _cve_bloq, "")

            End Get

        End Property
        Public ReadOnly Property sqlCamposDET() As String
            Get
                ' Same filter rule as sqlCamposENC, but the column list stops at EXCEL: no related
                ' file, list ids, partial names or folder.
                Return "Select B.CVE_BLOQ, B.DES_BLOQ, B.CVE_DOC, B.FHA_CREA, B.FHA_CIERR, B.FOL_INIT,B.FOL_ACT, " _
                                & "B.ESTATUS, B.ULT_PASW, B.ULT_ACC, B.Reporte, B.PUESTO, B.BLQXMES, B.REPBLQ, B.PROOPC, B.PAROPC, " _
                                & "B.PROOBG, B.PAROBG, B.BOOKVIRTUAL, B.AREATRABAJO, INTERNO, EXCEL " _
                                & "FROM BLOQUES B " _
                                & IIf(_cve_bloq > 0, " WHERE B.CVE_BLOQ=" & _cve_bloq, "")

            End Get

        End Property

        ''' <summary>
        ''' Read-only from outside; it is filled only by GetDatosBloque and written to the database
        ''' by insert.
        ''' </summary>
        Public ReadOnly Property folder() As String
            Get
                Return _folder
            End Get
        End Property

        ''' <summary>
        ''' Stores the key first, so a key of 0 or below is kept but nothing is loaded and _dtbloque
        ''' keeps whatever it held before.
        ''' </summary>
        Public Sub GetDatosBloque(ByVal CVE_BLOQ As Integer)
            Dim dtbloq As New DataTable
            _cve_bloq = CVE_BLOQ
            Dim _cnn As SqlConnection = Nothing
            Try

                If _cve_bloq > 0 Then
                    ' The cache is replaced with an empty table before the query runs, so if no
                    ' row comes back or the query fails, TAB_ENC and es_AreaTrabajo report a
                    ' missing block instead of showing the previous block's data.
                    _dtbloque = New DataTable("Area_de_trabajo")
                    If _dtbloque Is Nothing Then
                    Else
                        _dtbloque.Clear()
                    End If

                    ' The inner join with BLOQUES_AREAS means a block whose AREA has no matching
                    ' area row returns nothing and is treated as not found.
                    Dim strTmp As String = "SELECT B.DES_BLOQ, B.CVE_DOC, B.FHA_CREA, B.FHA_CIERR, B.FOL_INIT, B.FOL_ACT, B.ESTATUS, B.ULT_PASW, B.ULT_ACC, " _
                                    & " B.REPORTE, B.PUESTO, B.REPBLQ, B.PROOBG, B.PAROBG, B.BLQXMES, B.PROOPC, B.PAROPC, B.BOOKVIRTUAL, B.AREATRABAJO, " _
                                    & "B.INTERNO, B.EXCEL, (select TRACKING_ID FROM BOOK_MISSION_LINK WHERE REPORT_ID = B.CVE_DOC and ESTATUS = 'A') AS RELATED_FILE, BA.TAB_ENC, BA.TAB_DET," _
                                    & " B.PareNames1, B.PareNames2, B.PareNames3, B.PareNames4, B.PareNames5, B.List_Id1, B.List_Id2, B.folder " _
                                    & "FROM BLOQUES B " _
                                    & "INNER JOIN BLOQUES_AREAS BA ON " _
                                    & "B.AREA = BA.CVE_AREA_BLOQUE " _
                                    & "WHERE B.CVE_BLOQ=" & _cve_bloq

                    ' A connection is opened for this call only and closed in the Finally block,
                    ' whether the load succeeds or not.
                    _cnn = New SqlConnection(CONFIG.CONN_STRING_BOOK)
                    _cnn.Open()
                    Dim cmd As New SqlCommand
                    cmd.Connection = _cnn
                    cmd.CommandType = CommandType.Text
                    cmd.CommandText = strTmp

                    Dim adapter As New SqlDataAdapter(cmd)
                    adapter.Fill(dtbloq)
                    If dtbloq.Rows.Count > 0 Then
                        Dim drow As DataRow = dtbloq.Rows(0)
                        ' Copy gives the cache its own rows, independent of the local table that
                        ' the adapter filled.
                        _dtbloque = dtbloq.Copy()
                        _des_bloq = drow("DES_BLOQ").ToString.Trim
                        ' Nullable columns are copied only when they hold a value; otherwise the
                        ' field keeps its current value. Reloading a different key into an
                        ' existing object can therefore leave values from the earlier block in
                        ' those fields.
                        If Not IsDBNull(drow("CVE_DOC")) Then
                            _cve_doc = drow("CVE_DOC")
                        End If

                        If Not IsDBNull(drow("FHA_CREA")) Then
                            _fha_crea = drow("FHA_CREA")
                        End If
                        If Not IsDBNull(drow("FHA_CIERR")) Then
                            _FHA_CIERR = drow("FHA_CIERR")
                        End If

                        If Not IsDBNull(drow("FOL_INIT")) Then
                            _FOL_INIT = drow("FOL_INIT")
                        End If
                        If Not IsDBNull(drow("FOL_ACT")) Then
                            _FOL_ACT = drow("FOL_ACT")
                        End If
                        ' ToString turns a DBNull into an empty string, so text columns are loaded
                        ' as "" rather than left unchanged.
                        _ESTATUS = drow("ESTATUS").ToString.Trim

                        _ULT_PASW = drow("ULT_PASW").ToString.Trim
                        If Not IsDBNull(drow("ULT_ACC")) Then
                            _ULT_ACC = drow("ULT_ACC")
                        End If
                        _REPORTE = drow("REPORTE").ToString.Trim
                        If Not IsDBNull(drow("PUESTO")) Then
                            _puesto = drow("PUESTO")
                        End If
                        _BlqXmes = drow("BLQXMES").ToString.Trim
                        _repblq = drow("REPBLQ").ToString.Trim
                        _proopc = drow("PROOPC").ToString.Trim
                        _paropc = drow("PAROPC").ToString.Trim
                        _proobg = drow("PROOBG").ToString.Trim
                        _parobg = drow("PAROBG").ToString.Trim

                        If Not IsDBNull(drow("BOOKVIRTUAL")) Then
                            _bookvirtual = drow("BOOKVIRTUAL")
                        End If
                        If Not IsDBNull(drow("AREATRABAJO")) Then
                            _areatrabajo = drow("AREATRABAJO")
                        End If
                        If Not IsDBNull(drow("INTERNO")) Then
                            _interno = drow("INTERNO")
                        End If
                        If Not IsDBNull(drow("EXCEL")) Then
                            _excel = drow("EXCEL")
                        End If

                        ' A missing active link resets the related file to empty, unlike the other
                        ' nullable columns, which keep old values.
                        If Not IsDBNull(drow("RELATED_FILE")) Then
                            _RELATED_FILE = drow("RELATED_FILE")
                        Else
                            _RELATED_FILE = String.Empty
                        End If

                        partial_name_1 = drow("PareNames1").ToString.Trim
                        partial_name_2 = drow("PareNames2").ToString.Trim
                        partial_name_3 = drow("PareNames3").ToString.Trim
                        partial_name_4 = drow("PareNames4").ToString.Trim
                        partial_name_5 = drow("PareNames5").ToString.Trim

                        ' CInt converts the stored value to Integer; a value outside the Integer
                        ' range raises an error that the Catch below reports.
                        If Not IsDBNull(drow("List_Id1")) Then
                            _list_id1 = CInt(drow("List_Id1"))
                        End If
                        If Not IsDBNull(drow("List_Id2")) Then
                            _list_id2 = CInt(drow("List_Id2"))
                        End If
                        _folder = drow("folder").ToString.Trim
                    Else
                        ' A missing row only produces a message; the caller cannot tell from the
                        ' return, but _dtbloque is left empty.
                        MessageBox.Show("No se encontro información del Bloque " & CVE_BLOQ & ".", "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If

                End If

            Catch ex As Exception
                ' Every failure ends here: the message names the method that threw, and the
                ' exception is not passed on.
                MessageBox.Show("Error en " & ex.TargetSite.Name & ".| Detalle: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If _cnn IsNot Nothing Then _cnn.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Needs a loaded block, but reads the document key through the CVE_DOC property, so a
        ''' value set after loading is used. It returns the DOCFS rows for that document. A key of 0
        ''' or below returns Nothing without a message, and so do errors.
        ''' </summary>
        Public Function GetDescVistas() As DataTable
            Dim dtdescbloq As New DataTable
            Dim _cnn As SqlConnection = Nothing
            Try
                If _dtbloque IsNot Nothing AndAlso _dtbloque.Rows.Count > 0 Then
                    Dim idDoc As Integer = CVE_DOC
                    If idDoc > 0 Then
                        Dim strdesc As String = "SELECT * FROM DOCFS WHERE CVE_DOC =" & idDoc
                        _cnn = New SqlConnection(CONFIG.CONN_STRING_BOOK)
                        _cnn.Open()
                        Dim cmd As New SqlCommand
                        cmd.Connection = _cnn
                        cmd.CommandType = CommandType.Text
                        cmd.CommandText = strdesc

                        Dim adapter As New SqlDataAdapter(cmd)
                        adapter.Fill(dtdescbloq)
                        ' Returning inside the Try still runs the Finally below, so the connection
                        ' is closed before the table reaches the caller.
                        Return dtdescbloq
                    End If
                Else
                    MessageBox.Show("No se encontro información del Bloque / Libro.", "Depuración", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

            Catch ex As Exception
                MessageBox.Show("Error en " & ex.TargetSite.Name & ".| Detalle: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If _cnn IsNot Nothing Then _cnn.Close()
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Regresa la tabla con el encabezado + el bloque : ya no se va a utilizar ya que se convertio en algo confuso
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetAllTemplateFields() As DataTable
            ' Passes True, so the result starts with the eight fixed rows before the template
            ' fields.
            Return GetTemplateAndFixedFields(True)
        End Function
        ''' <summary>
        ''' Regresa solo los campos de la plantilla
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetCamposPlantilla() As DataTable
            ' Passes False, so the result holds only the rows produced by the three field queries.
            Return GetTemplateAndFixedFields(False)
        End Function

        ''' <summary>
        ''' Regresa la tabla con Los Campos de un seccion tipo "EN" : encabezado o "DT" : Detalle.
        ''' </summary>
        ''' <param name="tipo_Sec"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function getSectionFields(ByVal tipo_Sec As String) As DataTable
            ' Keeps the rows whose tipo_seccion matches the argument. Only the second query in
            ' GetTemplateAndFixedFields writes "EN" or "DT", so those are the useful values; "NO"
            ' matches the other two copies of each field.
            Dim dtReturn As DataTable = Nothing
            Dim dtFilter As DataTable = Nothing
            Try
                Dim _alltemplfields = GetCamposPlantilla()
                ' When the template has no rows, or the call failed and returned Nothing, dtFilter
                ' stays Nothing and the method returns Nothing rather than an empty table.
                If _alltemplfields IsNot Nothing AndAlso _alltemplfields.Rows.Count > 0 Then
                    ' Clone copies the columns without the rows, so ImportRow below can add copies
                    ' of the matching rows.
                    dtFilter = _alltemplfields.Clone()
                    ' The section code is placed inside quotes in the filter expression as given;
                    ' the filter covers current rows in their stored order.
                    Dim dtrows = _alltemplfields.Select("tipo_seccion = '" & tipo_Sec & "'", String.Empty, DataViewRowState.CurrentRows)
                    For index As Integer = 0 To dtrows.Length - 1
                        Dim drow As DataRow = dtrows(index)
                        dtFilter.ImportRow(drow)
                    Next
                End If
                dtReturn = dtFilter
            Catch ex As Exception
                MessageBox.Show("Error en " & ex.TargetSite.Name & ".| Detalle: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Return dtReturn
        End Function

        ''' <summary>
        ''' Regresa la información del Book que se necesita en la plataforma.
        ''' </summary>
        ''' <param name="includeFixedFields">Si se incluye o no los campos fijos del Book en la salida de la tabla.</param>
        ''' <returns>DataTable con la Información del Book</returns>
        ''' <remarks></remarks>
        Public Function GetTemplateAndFixedFields(ByVal includeFixedFields As Boolean) As DataTable
            ' Builds an eight-column table from the cached row's CVE_DOC. The three queries join
            ' book_camposbloque to campos with the same condition, so each active field appears
            ' three times with different tags. For a template with 4 active fields the result has
            ' 12 rows, or 20 with the fixed rows. Without a cached row it shows a message and
            ' returns Nothing.
            Dim dtReturn As DataTable = Nothing
            Dim _cnn As SqlConnection = Nothing
            Try
                If _dtbloque IsNot Nothing AndAlso _dtbloque.Rows.Count > 0 Then
                    Dim datetabla As New DataTable("Campos_bloque")
                    datetabla.Columns.Add("cve_campo", GetType(System.Int32))
                    datetabla.Columns.Add("descripcion", GetType(System.String))
                    datetabla.Columns.Add("nom_campo", GetType(System.String))
                    datetabla.Columns.Add("nom_tabla", GetType(System.String))
                    datetabla.Columns.Add("tipo_dato", GetType(System.String))
                    datetabla.Columns.Add("campo_obligatorio", GetType(System.Int32))
                    datetabla.Columns.Add("campo_plantilla", GetType(System.Int32))
                    datetabla.Columns.Add("tipo_seccion", GetType(System.String))

                    ' The DataSet holds the three query results under the names encabezado,
                    ' detalle and campoareatrabajo so each can be read back by name.
                    Dim ds As New DataSet("Campos_bloque")
                    Dim dr As DataRow

                    ' The fixed rows describe columns the import itself fills: key 0, table name
                    ' given as the text NOM_TABLA, not mandatory, not template, section "NO".
                    If includeFixedFields Then
                        dr = datetabla.NewRow()
                        dr("cve_campo") = 0
                        dr("descripcion") = "Archivo fuente"
                        dr("nom_campo") = "FILENAME"
                        dr("nom_tabla") = "NOM_TABLA"
                        dr("tipo_dato") = "CODIGO"
                        dr("campo_obligatorio") = 0
                        dr("campo_plantilla") = 0
                        dr("tipo_seccion") = "NO"
                        datetabla.Rows.Add(dr)

                        dr = datetabla.NewRow()
                        dr("cve_campo") = 0
                        dr("descripcion") = "Fecha de importación"
                        dr("nom_campo") = "AUTHOR_DATE_INPUT"
                        dr("nom_tabla") = "NOM_TABLA"
                        dr("tipo_dato") = "FECHA"
                        dr("campo_obligatorio") = 0
                        dr("campo_plantilla") = 0
                        dr("tipo_seccion") = "NO"
                        datetabla.Rows.Add(dr)

                        dr = datetabla.NewRow()
                        dr("cve_campo") = 0
                        dr("descripcion") = "Usuario de importación"
                        dr("nom_campo") = "AUTHOR_INPUT"
                        dr("nom_tabla") = "NOM_TABLA"
                        dr("tipo_dato") = "FECHA"
                        dr("campo_obligatorio") = 0
                        dr("campo_plantilla") = 0
                        dr("tipo_seccion") = "NO"
                        datetabla.Rows.Add(dr)

                        dr = datetabla.NewRow()
                        dr("cve_campo") = 0
                        dr("descripcion") = "Nombre bloque"
                        dr("nom_campo") = "NOM_BLOQ"
                        dr("nom_tabla") = "NOM_TABLA"
                        dr("tipo_dato") = "DESCRIPCION"
                        dr("campo_obligatorio") = 0
                        dr("campo_plantilla") = 0
                        dr("tipo_seccion") = "NO"
                        datetabla.Rows.Add(dr)

                        dr = datetabla.NewRow()
                        dr("cve_campo") = 0
                        dr("descripcion") = "Cons"
                        dr("nom_campo") = "CONS"
                        dr("nom_tabla") = "NOM_TABLA"
                        dr("tipo_dato") = "DESCRIPCION"
                        dr("campo_obligatorio") = 0
                        dr("campo_plantilla") = 0
                        dr("tipo_seccion") = "NO"
                        datetabla.Rows.Add(dr)

                        dr = datetabla.NewRow()
                        dr("cve_campo") = 0
                        dr("descripcion") = "Código bloque"
                        dr("nom_campo") = "CVE_BLOQ"
                        dr("nom_tabla") = "NOM_TABLA"
                        dr("tipo_dato") = "CODIGO"
                        dr("campo_obligatorio") = 0
                        dr("campo_plantilla") = 0
                        dr("tipo_seccion") = "NO"
                        datetabla.Rows.Add(dr)

                        dr = datetabla.NewRow()
                        dr("cve_campo") = 0
                        dr("descripcion") = "Cve_aux"
                        dr("nom_campo") = "CVE_AUX"
                        dr("nom_tabla") = "NOM_TABLA"
                        dr("tipo_dato") = "CODIGO"
                        dr("campo_obligatorio") = 0
                        dr("campo_plantilla") = 0
                        dr("tipo_seccion") = "NO"
                        datetabla.Rows.Add(dr)

                        dr = datetabla.NewRow()
                        dr("cve_campo") = 0
                        dr("descripcion") = "Contador"
                        dr("nom_campo") = "numerator"
                        dr("nom_tabla") = "NOM_TABLA"
                        dr("tipo_dato") = "CODIGO"
                        dr("campo_obligatorio") = 0
                        dr("campo_plantilla") = 0
                        dr("tipo_seccion") = "NO"
                        datetabla.Rows.Add(dr)
                    End If

                    ' One connection and one command serve all three queries; only the command
                    ' text changes between them.
                    _cnn = New SqlConnection(CONFIG.CONN_STRING_BOOK)
                    _cnn.Open()
                    Dim cmd As New SqlCommand
                    cmd.Connection = _cnn
                    cmd.CommandType = CommandType.Text

                    'Query del encabezado
                    Dim querys As String = "Select c.cve_campo, c.cve_campo as cve_aux, nom_tabla, nom_campo, descripcion, tipo_dato, campo_obligatorio, campo_plantilla, tipo_seccion, ce.numerator From book_camposbloque ce INNER JOIN Campos c On ce.fieldkey = c.cve_campo WHERE c.activo=1 AND cve_bloq =" & _dtbloque.Rows(0)("CVE_DOC")
                    cmd.CommandText = querys

                    Dim adapter As New SqlDataAdapter(cmd)

                    adapter.Fill(ds, "encabezado")

                    ' First copy of each field: whatever the database holds, the type becomes
                    ' "DESCRIPCION", mandatory 0 and section "NO"; only campo_plantilla comes from
                    ' the row.
                    For Each drow As DataRow In ds.Tables("encabezado").Rows
                        dr = datetabla.NewRow()
                        dr("cve_campo") = drow("cve_campo")
                        dr("descripcion") = drow("DESCRIPCION").ToString.Trim
                        dr("nom_campo") = drow("nom_campo").ToString.Trim
                        dr("nom_tabla") = drow("nom_tabla").ToString.Trim
                        dr("tipo_dato") = "DESCRIPCION"
                        dr("campo_obligatorio") = 0
                        dr("tipo_seccion") = "NO"
                        dr("campo_plantilla") = drow("campo_plantilla")

                        datetabla.Rows.Add(dr)
                    Next

                    'Query del Detalle
                    querys = "Select c.cve_campo, c.cve_campo as cve_aux, nom_tabla, nom_campo, descripcion, tipo_dato, campo_obligatorio, campo_plantilla, tipo_seccion, ENCABEZADO From book_camposbloque cd inner join campos c on cd.fieldkey = c.cve_campo WHERE c.activo=1 and cve_bloq =" & _dtbloque.Rows(0)("CVE_DOC")
                    cmd.CommandText = querys
                    Dim adapdet As New SqlDataAdapter(cmd)

                    ' Se rellena la tabla "detalle" en el DataSet.
                    adapdet.Fill(ds, "detalle")
                    Dim dr2 As DataRow
                    For Each drow As DataRow In ds.Tables("detalle").Rows
                        dr2 = datetabla.NewRow()
                        dr2("cve_campo") = drow("cve_campo")
                        dr2("descripcion") = drow("DESCRIPCION").ToString.Trim
                        dr2("nom_campo") = drow("nom_campo").ToString.Trim
                        dr2("nom_tabla") = drow("nom_tabla").ToString.Trim

                        ' A tipo_dato of 0 becomes "TX" and any other value becomes "F"; these are
                        ' the codes refreshWorkSpace's filter loop tests for.
                        dr2("tipo_dato") = IIf(drow("tipo_dato") = 0, "TX", "F")

                        ' Empty or "0" means not mandatory; anything else, such as 1 or "S",
                        ' becomes 1.
                        If drow("campo_obligatorio").ToString.Trim = String.Empty OrElse drow("campo_obligatorio") = "0" Then
                            dr2("campo_obligatorio") = 0
                        Else
                            dr2("campo_obligatorio") = 1
                        End If

                        ' ENCABEZADO decides the section: true or nonzero gives "EN", false or
                        ' zero gives "DT". A NULL value makes CBool throw, which lands in the
                        ' Catch and makes the whole method return Nothing.
                        If CBool(drow("ENCABEZADO")) Then
                            dr2("tipo_seccion") = "EN"
                        Else
                            dr2("tipo_seccion") = "DT"
                        End If
                        dr2("campo_plantilla") = drow("campo_plantilla")

                        datetabla.Rows.Add(dr2)
                    Next

                    'Query campos de la seccion de area de trabajo
                    querys = "Select c.cve_campo, c.cve_campo as cve_aux, nom_tabla, nom_campo, descripcion, tipo_dato, campo_obligatorio, campo_plantilla, tipo_seccion From book_camposbloque cd inner join campos c on cd.fieldkey = c.cve_campo WHERE c.activo=1 and cve_bloq =" & _dtbloque.Rows(0)("CVE_DOC")
                    cmd.CommandText = querys
                    Dim adaptAreaTrabajo As New SqlDataAdapter(cmd)

                    adaptAreaTrabajo.Fill(ds, "campoareatrabajo")
                    Dim dr3 As DataRow
                    For Each drow As DataRow In ds.Tables("campoareatrabajo").Rows
                        dr3 = datetabla.NewRow()
                        dr3("cve_campo") = drow("cve_campo")
                        dr3("descripcion") = drow("DESCRIPCION").ToString.Trim
                        dr3("nom_campo") = drow("nom_campo").ToString.Trim
                        dr3("nom_tabla") = drow("nom_tabla").ToString.Trim

                        ' Third copy of each field, tagged with type AREA_TRABAJO and section "NO"
                        ' so callers can tell it apart from the other two.
                        dr3("tipo_dato") = "AREA_TRABAJO"
                        dr3("campo_obligatorio") = 0
                        dr3("tipo_seccion") = "NO"
                        dr3("campo_plantilla") = drow("campo_plantilla")

                        datetabla.Rows.Add(dr3)
                    Next

                    dtReturn = datetabla

                Else
                    MessageBox.Show("No se encontro información del Bloque", "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

            Catch ex As Exception
                MessageBox.Show("Error en " & ex.TargetSite.Name & ".| Detalle: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If _cnn IsNot Nothing Then _cnn.Close()
            End Try
            ' Returns Nothing after any error or when no block is cached; otherwise the table
            ' built above.
            Return dtReturn
        End Function

        ''' <summary>
        ''' Agrega un Bloque a la BD
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function insert() As Integer
            ' Returns 0 without touching the database when the description is blank or CVE_DOC is
            ' 0 or below, so 0 means nothing was inserted.
            Try
                Dim Cve = 0
                If (_des_bloq.Trim = String.Empty) OrElse (_cve_doc <= 0) Then
                    Return Cve
                End If
                ' Single quotes in text values are doubled before being placed in the literal, so
                ' "it's" is written as 'it''s'. The description fills both DES_BLOQ and NOM_BLOQ,
                ' and the three Boolean flags are written as 1 or 0. The dates, PUESTO and AREA
                ' are not in the column list.
                Dim strTmp As String = "INSERT INTO [bloques] ([DES_BLOQ],[NOM_BLOQ],[CVE_DOC],[FOL_INIT],[FOL_ACT],[ESTATUS],[ULT_PASW],[REPORTE],[BLQXMES],[REPBLQ],[PROOPC],[PAROPC],[PROOBG],[PAROBG],[BOOKVIRTUAL],[AREATRABAJO],[INTERNO],[EXCEL],[PareNames1],[PareNames2],[PareNames3],[PareNames4],[PareNames5],[List_Id1],[List_Id2],[folder])" &
                                " VALUES('" & Replace(_des_bloq, "'", "''") & "', '" & Replace(_des_bloq, "'", "''") & "', " & _cve_doc & ", " & _FOL_INIT &
                                ", " & _FOL_ACT & ", '" & Replace(_ESTATUS, "'", "''") & "', '" & Replace(_ULT_PASW, "'", "''") & "', '" & Replace(_REPORTE, "'", "''") &
                                 "', '" & Replace(_BlqXmes, "'", "''") & "', '" & Replace(REPBLQ, "'", "''") & "', '" & Replace(_proopc, "'", "''") & "', '" & Replace(_paropc, "'", "''") &
                                 "', '" & Replace(_proobg, "'", "''") & "', '" & Replace(_parobg, "'", "''") & "', " & _bookvirtual & ", " & IIf(_areatrabajo = True, 1, 0) & ", " & IIf(_interno = True, 1, 0) & ", " & IIf(_excel = True, 1, 0) &
                                 ", '" & Replace(partial_name_1, "'", "''") & "', '" & Replace(partial_name_2, "'", "''") & "', '" & Replace(partial_name_3, "'", "''") & "', '" & Replace(partial_name_4, "'", "''") & "', '" & Replace(partial_name_5, "'", "''") &
                                 "', " & _list_id1 & ", " & _list_id2 & ", '" & Replace(_folder, "'", "''") & "');" &
                            " SELECT INT_ERROR_CODE = @@IDENTITY"

                ' The trailing SELECT returns @@IDENTITY, which ExecuteScalar hands back as the
                ' new key. This object's CVE_BLOQ is not updated, so callers must use the return
                ' value.
                Cve = SqlHelper.ExecuteScalar(strTmp, CONFIG.CONN_STRING_BOOK)

                Return Cve

            Catch ex As Exception
                ' Any failure shows the message and returns 0, the same value as the validation
                ' exit above.
                MessageBox.Show("Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Removes the BLOQUES row outright; a key of 0 or below does nothing, and errors only show
        ''' a message.
        ''' </summary>
        Public Sub delete()
            Try
                If _cve_bloq > 0 Then
                    SqlHelper.ExecuteScalar("DELETE bloques WHERE cve_bloq=" & CStr(_cve_bloq), CONFIG.CONN_STRING_BOOK)
                End If

            Catch ex As Exception
                MessageBox.Show("Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try
        End Sub

        ''' <summary>
        ''' Sends one batch with two updates: the BLOQUES row and the rows of the block's import
        ''' table are both marked 'B'. For block 12 the second statement targets IMPORT_L1_12, so
        ''' that table must exist for the batch to run cleanly.
        ''' </summary>
        Public Sub deleteLogico()
            Try
                'desactivar todos los registros de la tabla

                If _cve_bloq > 0 Then
                    SqlHelper.ExecuteScalar("UPDATE bloques set ESTATUS = 'B' WHERE cve_bloq =  " & CStr(CVE_BLOQ) & " UPDATE IMPORT_L1_" & CStr(_cve_bloq) & " set ESTATUS = 'B' WHERE cve_bloq = " & CStr(_cve_bloq), CONFIG.CONN_STRING_BOOK)

                End If


            Catch ex As Exception
                MessageBox.Show("Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try
        End Sub

        ''' <summary>
        ''' Looks up by exact description, trimmed and sent as a parameter. With several matches it
        ''' takes the first row returned, and there is no ORDER BY. A blank name, no match or an
        ''' error all give 0, because Nothing converts to 0 for Integer.
        ''' </summary>
        Public Function GetBloquebyNombre(ByVal NomBloque As String) As Integer
            Dim dtTmp = New DataTable
            Dim _cnn As SqlConnection = Nothing
            Try
                If NomBloque.Trim <> String.Empty Then
                    Dim strTmp As String = "select * from bloques where DES_BLOQ = @NomBloque"

                    _cnn = New SqlConnection(CONFIG.CONN_STRING_BOOK)
                    _cnn.Open()
                    Dim cmd As New SqlCommand
                    cmd.Connection = _cnn
                    cmd.CommandType = CommandType.Text
                    cmd.CommandText = strTmp
                    cmd.Parameters.AddWithValue("@NomBloque", NomBloque.Trim)

                    Dim adapter As New SqlDataAdapter(cmd)
                    adapter.Fill(dtTmp)
                    If (dtTmp.Rows.Count > 0) AndAlso (Not IsDBNull(dtTmp.Rows(0)("CVE_BLOQ"))) Then
                        Return dtTmp.Rows(0)("CVE_BLOQ")
                    Else
                        Return 0
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show("Error en " & ex.TargetSite.Name & ".| Detalle: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If _cnn IsNot Nothing Then _cnn.Close()
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Runs the same lookup as GetBloquebyNombre but returns the document key (CVE_DOC). It has
        ''' no blank-name check, so an empty name is searched as ''.
        ''' </summary>
        Public Function GetPlantillabyNombre(ByVal NomPlantilla As String) As Integer
            Dim dtTmp = New DataTable
            Dim _cnn As SqlConnection = Nothing
            Try
                Dim strTmp As String = "select * from bloques where des_bloq = @NomPlantilla"

                _cnn = New SqlConnection(CONFIG.CONN_STRING_BOOK)
                _cnn.Open()
                Dim cmd As New SqlCommand
                cmd.Connection = _cnn
                cmd.CommandType = CommandType.Text
                cmd.CommandText = strTmp
                cmd.Parameters.AddWithValue("@NomPlantilla", NomPlantilla.Trim)

                Dim adapter As New SqlDataAdapter(cmd)
                adapter.Fill(dtTmp)
                If (dtTmp.Rows.Count > 0) AndAlso (Not IsDBNull(dtTmp.Rows(0)("CVE_DOC"))) Then
                    Return dtTmp.Rows(0)("CVE_DOC")
                Else
                    Return 0
                End If

            Catch ex As Exception
                MessageBox.Show("Error en " & ex.TargetSite.Name & ".| Detalle: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If _cnn IsNot Nothing Then _cnn.Close()
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Esta funcion se encarga de ejecutar el query del area de trabajo para sustituir las variables con los valores de los filtros en la pantalla de filtros y
        ''' almacena el resultado en la tabla
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub refreshWorkSpace()
            ' Keeps the original entry point: same refresh without the BookReplacement query
            ' rewrite.
            refreshWorkSpace(False)
        End Sub

        ''' <summary>
        ''' Esta funcion se encarga de ejecutar el query del area de trabajo para sustituir las variables con los valores de los filtros en la pantalla de filtros y
        ''' almacena el resultado en la tabla
        ''' BookReplacement is used to determine if the FNAME value will be update because of a BookReplacement. Default false value.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub refreshWorkSpace(ByVal BookReplacement As Boolean)
            ' Reads the block's stored query pieces, optionally rewrites them, and lets the user
            ' fill filter placeholders in frmFiltros. It then empties ELB_<TAB_ENC>, inserts the
            ' query result, adjusts a few columns and stamps CVE_DOC, user and date on the table.
            ' Each step depends on the cached row from GetDatosBloque through es_AreaTrabajo and
            ' TAB_ENC.
            Dim dao As New CLS_DATA(CONFIG.CONN_STRING_BOOK)
            Dim cmd As SqlCommand
            Dim cnn As SqlConnection = Nothing
            Try
                ' Stops silently for blocks not cached as workspaces; a missing cached row also
                ' shows es_AreaTrabajo's message.
                If Not es_AreaTrabajo Then Exit Sub

                Dim _strquery As String
                Dim strTmp As String = "select TAB_ENC, TAB_DET, AREA_TRABAJO, WORKSPACE_QUERY, SAVE_QUERY, DELETE_QUERY, cve_campo, ReportEncrypt from bloques Where cve_bloq=" & _cve_bloq
                Dim dtinfowork As DataTable = SqlHelper.ExecuteDatatable(strTmp, CONFIG.CONN_STRING_BOOK)
                Dim _actualquery As String = String.Empty
                Dim _Result As String

                If (Not dtinfowork Is Nothing) AndAlso (dtinfowork.Rows.Count <> 0) Then
                    ' DoEvents lets pending window messages run during the long database work, so
                    ' the form keeps repainting.
                    Application.DoEvents()

                    ' The pieces are joined with no separator, so any spacing between them must be
                    ' stored in the columns. With empty WORKSPACE_QUERY and SAVE_QUERY the result
                    ' is just the trimmed AREA_TRABAJO text.
                    _actualquery = dtinfowork.Rows(0)("AREA_TRABAJO").ToString.Trim & (IIf(dtinfowork.Rows(0)("WORKSPACE_QUERY").ToString.Trim <> String.Empty, dtinfowork.Rows(0)("WORKSPACE_QUERY").ToString.Trim, String.Empty)) & (IIf(dtinfowork.Rows(0)("SAVE_QUERY").ToString.Trim <> String.Empty, dtinfowork.Rows(0)("SAVE_QUERY").ToString.Trim, String.Empty))

                    ' When the rewrite gives back the same query, the method ends before touching
                    ' the ELB table; an empty rewrite keeps the original query.
                    If BookReplacement Then
                        _Result = ModifyQuery(_actualquery, dtinfowork.Rows(0)("SAVE_QUERY").ToString().Trim, dtinfowork)
                        If _Result.Trim = _actualquery.Trim Then Exit Sub
                        If _Result.Trim <> String.Empty Then
                            _actualquery = _Result.Trim
                        End If
                    End If
                    ' The adapter is set up from the text eBookmisProcess followed by this block's
                    ' cve_campo value; its rows drive the filter dialog.
                    dao.SetDataAdapter_("eBookmisProcess" & dtinfowork.Rows(0)("cve_campo"))

                    Dim _tmptable As New DataTable("Tmp_1")
                    dao.DataAdapter.Fill(_tmptable)
                    ' With no filter rows the dialog and placeholder substitution are skipped and
                    ' execution jumps to limpiar, so the query runs exactly as stored.
                    If _tmptable.Rows.Count <= 0 Then GoTo limpiar

                    Dim oFrmFiltros As New frmFiltros(_tmptable)
                    oFrmFiltros.ShowDialog()

                    ' Closing the dialog without confirming ends the refresh before the ELB table
                    ' is emptied.
                    If Not oFrmFiltros.SeleccionOK Then Exit Sub

                    ' Stored queries use %%% where a single quote is needed; it is swapped back
                    ' before the filter values go in.
                    _actualquery = Replace(_actualquery, "%%%", "'", 1, -1, CompareMethod.Binary)

                    Dim rCtrlSelFiltro As CTRL_SELFILTRO
                    ' The loop variable is typed CTRL_SELFILTRO, so the panel must hold only such
                    ' controls; any other control would fail the cast. Placeholders are found by
                    ' the trimmed, upper-cased filter name using case-sensitive matching.
                    For Each rCtrlSelFiltro In oFrmFiltros.pnlAreaTrabajo.Controls
                        If rCtrlSelFiltro.tipoCampo = "F" OrElse rCtrlSelFiltro.tipoCampo = "DTP" Then
                            ' Date filters are inserted through CStr without quotes, so the text
                            ' depends on the current culture's date format.
                            _actualquery = Replace(_actualquery, rCtrlSelFiltro.nomFiltro.Trim.ToUpper, CStr(rCtrlSelFiltro.dtpFiltro.Value), 1, -1, CompareMethod.Binary)
                        ElseIf rCtrlSelFiltro.tipoCampo = "DESCRIPCION" OrElse rCtrlSelFiltro.tipoCampo = "TX" Then
                            ' Text filters become quoted literals with doubled apostrophes: it's
                            ' becomes 'it''s'.
                            _actualquery = Replace(_actualquery, rCtrlSelFiltro.nomFiltro.Trim.ToUpper, "'" & Replace(rCtrlSelFiltro.txtFiltro.Text.Trim, "'", "''") & "'", 1, -1, CompareMethod.Binary)
                        Else
                            Dim filterValue As String = rCtrlSelFiltro.txtFiltro.Text.Trim
                            Dim numericValue As Decimal
                            ' Other types go in raw when they parse as an invariant-culture
                            ' number, such as 12.5, and are quoted otherwise, so abc becomes
                            ' 'abc'.
                            If Not Decimal.TryParse(filterValue, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, numericValue) Then
                                filterValue = "'" & Replace(filterValue, "'", "''") & "'"
                            End If
                            _actualquery = Replace(_actualquery, rCtrlSelFiltro.nomFiltro.Trim.ToUpper, filterValue, 1, -1, CompareMethod.Binary)
                        End If
                    Next

                    Try
                        ' Writes back any edits made to the filter rows in the dialog; a failure
                        ' here is ignored and the refresh continues.
                        dao.DataAdapter.Update(_tmptable)
                    Catch
                    End Try

' Both paths meet here: with substituted filters, or with the stored query when there were no
' filter rows.
limpiar:
                    Dim dtFoliosTmp As New DataTable("View_Folio_Tmp")
                    Try
                        ' Truncates only when the table has rows; errors, such as a missing table,
                        ' are ignored so the insert below still runs.
                        _strquery = "IF EXISTS (SELECT * FROM ELB_" & TAB_ENC.Trim & ") TRUNCATE TABLE ELB_" & TAB_ENC.Trim
                        SqlHelper.ExecuteNonQuery(_strquery, CONFIG.CONN_STRING_BOOK)
                    Catch
                    End Try

                    ' The query is upper-cased and split at its first WHERE: the part before it
                    ' becomes a derived table named tmp and the WHERE clause is applied outside.
                    ' SELECT A FROM T WHERE A = 1 becomes INSERT INTO ELB_x SELECT * FROM (SELECT
                    ' A FROM T ) tmp WHERE A = 1;. A query without WHERE makes Mid fail, and the
                    ' outer Catch reports it. Upper-casing also turns a substituted 'abc' into
                    ' 'ABC'.
                    _strquery = "INSERT INTO ELB_" & TAB_ENC.Trim & " SELECT * FROM (" & Mid(_actualquery.Trim.ToUpper, 1, InStr(_actualquery.Trim.ToUpper, "WHERE") - 1) & ") tmp " & Mid(_actualquery.Trim.ToUpper, InStr(_actualquery.Trim.ToUpper, "WHERE")) & ";"
                    dtFoliosTmp.Clear()
                    Try
                        cnn = New SqlConnection(CONFIG.CONN_STRING_BOOK)
                        cnn.Open()
                        cmd = New SqlCommand
                        cmd.Connection = cnn
                        ' Allows 999 seconds for the insert instead of the default command
                        ' timeout.
                        cmd.CommandTimeout = 999
                        cmd.CommandText = _strquery
                        Dim adapter As New SqlDataAdapter(cmd)
                        ' Fill is used to run the INSERT; it returns no rows, and a failure shows
                        ' the error and ends the refresh.
                        adapter.Fill(dtFoliosTmp)
                    Catch ex As Exception
                        MessageBox.Show("Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End Try

                    ' Only the CVE_DOC of the first row with CONS above 50000 is used by the four
                    ' updates below.
                    _strquery = "SELECT CVE_DOC FROM ELB_" & TAB_ENC.Trim & " Where CONS>50000"
                    Dim dtCve_doc As DataTable = SqlHelper.ExecuteDatatable(_strquery, CONFIG.CONN_STRING_BOOK)
                    If Not dtCve_doc Is Nothing AndAlso dtCve_doc.Rows.Count > 0 Then
                        _strquery = "UPDATE ELB_" & TAB_ENC.Trim & " SET CONS=CONS-50000 WHERE Cve_Doc=" & dtCve_doc.Rows(0)("CVE_DOC").ToString.Trim & ";"
                        SqlHelper.ExecuteNonQuery(_strquery, CONFIG.CONN_STRING_BOOK)

                        ' Multiplication binds first: for CVE_DOC 3, BG becomes CONS - 150000,
                        ' using CONS as already lowered by the previous update.
                        _strquery = "UPDATE ELB_" & TAB_ENC.Trim & " SET BG=CONS - " & dtCve_doc.Rows(0)("CVE_DOC").ToString.Trim & " * 50000 WHERE cve_doc = " & dtCve_doc.Rows(0)("CVE_DOC").ToString.Trim & ";"
                        SqlHelper.ExecuteNonQuery(_strquery, CONFIG.CONN_STRING_BOOK)

                        ' In an SQL UPDATE the right-hand sides see the row's old values, so
                        ' FOL_ACT receives the original CVE_BLOQ before CVE_BLOQ is set to 0.
                        _strquery = "UPDATE ELB_" & TAB_ENC.Trim & " SET CVE_BLOQ=0, FOL_ACT = CVE_BLOQ WHERE Cve_Doc=" & dtCve_doc.Rows(0)("CVE_DOC").ToString.Trim & " AND Cve_Bloq>50000;"
                        SqlHelper.ExecuteNonQuery(_strquery, CONFIG.CONN_STRING_BOOK)

                        _strquery = "UPDATE ELB_" & TAB_ENC.Trim & " SET BG_IMPORT = " & dtCve_doc.Rows(0)("CVE_DOC").ToString.Trim & " WHERE Cve_Doc=" & dtCve_doc.Rows(0)("CVE_DOC").ToString.Trim & " AND FOL_ACT>999999 AND BG_IMPORT<>0 AND Cve_Bloq>=0;"
                        SqlHelper.ExecuteNonQuery(_strquery, CONFIG.CONN_STRING_BOOK)
                    End If

                    Application.DoEvents()

                    ' The UPDATE has no WHERE, so every row in the ELB table gets this block's
                    ' CVE_DOC. It runs on the command opened for the insert, which is set because
                    ' a failed insert already left the method.
                    _strquery = "UPDATE ELB_" & TAB_ENC.Trim & " SET CVE_DOC = " & _cve_doc & ";"
                    cmd.CommandText = _strquery
                    Dim adapter2 As New SqlDataAdapter(cmd)
                    dtFoliosTmp.Clear()
                    adapter2.Fill(dtFoliosTmp)

                    ' ULT_PASW receives the block key, not a login, and ULT_ACC gets today's date
                    ' through style 103 (dd/mm/yyyy), so the time of day is dropped.
                    _strquery = "UPDATE ELB_" & TAB_ENC.Trim & " SET ULT_PASW = " & _cve_bloq & ", ULT_ACC = CONVERT(datetime, '" & Now.ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture) & "', 103), AUTHOR_UPDATE = '" & gUsuario.Iniciales & "';"
                    SqlHelper.ExecuteNonQuery(_strquery, CONFIG.CONN_STRING_BOOK)
                    Application.DoEvents()
                End If

            Catch ex As Exception
                ' Adds the stack trace to the usual message; the error is not passed on to the
                ' caller.
                MessageBox.Show("Ocurrio un error al actualizar el area de trabajo del Bloque." & vbNewLine & "Error: " & ex.TargetSite.Name & ".| Detalle: " & ex.Message & vbNewLine & "Detalle: " & ex.StackTrace, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' Closes the insert connection if one was opened; the SqlHelper calls manage their
                ' own.
                If cnn IsNot Nothing Then cnn.Close()
                Application.DoEvents()
            End Try

        End Sub

        ''' <summary>
        ''' Returns the rows of eLbMisProcess followed by the block key, for example eLbMisProcess7
        ''' for block 7. Missing configuration or a block not cached as a workspace shows a message
        ''' and returns Nothing.
        ''' </summary>
        Public Function getWorkSpaceReportTable() As DataTable
            Dim _result As DataTable = Nothing
            Try

                If (CONFIG IsNot Nothing) AndAlso (CONFIG.CONN_STRING_BOOK <> String.Empty) Then
                    If es_AreaTrabajo Then
                        _result = SqlHelper.ExecuteDatatable("SELECT * FROM eLbMisProcess" & CStr(_cve_bloq), CONFIG.CONN_STRING_BOOK)
                    Else
                        MessageBox.Show("El Bloque no esta configurado como área de trabajo, no se pueden hacer acutalizaciones del área de trabajo.", "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                Else
                    MessageBox.Show("Parámetros de configuración no cargados, no se puede obtener la cadena de conexión" & ".| Detalle", "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Catch ex As Exception
                MessageBox.Show("Error en " & ex.TargetSite.Name & ".| Detalle: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End Try
            Return _result
        End Function

        ''' <summary>
        ''' Matches by name in sys.tables, ignoring the schema. An error reaches the end of the
        ''' function without a Return, so the result is False.
        ''' </summary>
        Private Function existTable(TableName As String) As Boolean
            Dim dtTmp = New DataTable
            Dim _strQuery As String
            Dim _cnn As SqlConnection = Nothing
            Try
                If TableName.Trim <> String.Empty Then
                    _strQuery = "select * FROM sys.tables WHERE name=@name"

                    _cnn = New SqlConnection(CONFIG.CONN_STRING_BOOK)
                    _cnn.Open()
                    Dim cmd As New SqlCommand
                    cmd.Connection = _cnn
                    cmd.CommandType = CommandType.Text
                    cmd.CommandText = _strQuery
                    cmd.Parameters.AddWithValue("@name", TableName)

                    Dim adapter As New SqlDataAdapter(cmd)
                    adapter.Fill(dtTmp)
                    If dtTmp.Rows.Count > 0 Then
                        Return True
                    Else : Return False
                    End If

                Else
                    MessageBox.Show("El Nombre de la tabla se nulo o vacio, no se podra hacer validación de la misma.", "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
            Catch ex As Exception
                MessageBox.Show("Error en " & ex.TargetSite.Name & ".| Detalle: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If _cnn IsNot Nothing Then _cnn.Close()
            End Try

        End Function
        ''' <summary>
        ''' Regresa una cadena con el tipo de libro
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function getBookType() As String
            ' Later checks override earlier ones, so precedence runs deleted, virtual, workspace,
            ' internal, Excel, general. A book with both EXCEL and INTERNO set reports "INTERNO".
            Dim _result As String = "LIBRO GENERAL"
            If _excel Then
                _result = "LIBRO EXCEL"
            End If
            If _interno Then
                _result = "INTERNO"
            End If
            If _areatrabajo = True Then
                _result = "AREA DE TRABAJO"
            End If
            If _bookvirtual = 1 Then
                _result = "LIBRO VIRTUAL"
            End If
            If _BlqXmes <> "NO" Then
                _result = "LIBRO ELIMINADO"
            End If
            Return _result
        End Function

        ''' <summary>
        ''' Get concatenated description based on definition on LB2 (Detail Book).
        ''' </summary>
        ''' <returns></returns>
        Public Function getDetailDescription() As String
            ' For each nonblank partial name it finds the lookup definition in the matching row of
            ' the document's configuration table. It reads the first matching row from that
            ' lookup's table and joins the selected columns into one sentence. When nothing is
            ' found it falls back to the block description.
            Dim FinalDescription As String = Nothing
            Dim CompleteDescription As String = String.Empty
            Dim DatosC4 As String = String.Empty
            Dim IndexValue As Integer
            Dim Rows As DataTable
            Dim dClas As CloushCA.CLS_TAB_EST
            Dim dsTableFootNote As DataTable
            Dim strQuery As String

            Try

                ' When all five partial names are blank no lookups run and the block description
                ' is returned.
                If (partial_name_1 & partial_name_2 & partial_name_3 & partial_name_4 & partial_name_5).Trim <> String.Empty Then
                    dsTableFootNote = CLS_CONFIGIMPORTEXCEL.getConfigTable2(_cve_doc)
                    If dsTableFootNote IsNot Nothing Then
                        If dsTableFootNote.Rows.Count > 0 Then
                            ' Position matters: partial name 3 uses row 2 of the configuration
                            ' table, so the table needs a row for every nonblank position. A
                            ' missing row ends up in the Catch.
                            For IndexValue = 0 To 4
                                Select Case IndexValue
                                    Case 0
                                        DatosC4 = partial_name_1
                                    Case 1
                                        DatosC4 = partial_name_2
                                    Case 2
                                        DatosC4 = partial_name_3
                                    Case 3
                                        DatosC4 = partial_name_4
                                    Case 4
                                        DatosC4 = partial_name_5
                                End Select

                                If DatosC4.Trim <> String.Empty Then
                                    dClas = New CloushCA.CLS_TAB_EST(dsTableFootNote.Rows(IndexValue)("HelpId"))
                                    If dClas.CAMPO1.Trim <> String.Empty AndAlso dClas.TABNOM.Trim <> String.Empty Then
                                        ' Lists CAMPO1 and any nonblank CAMPO2 to CAMPO4 from the
                                        ' TABNOM table; the first column is the one matched
                                        ' against the partial name.
                                        strQuery = "SELECT " & dClas.CAMPO1 & " " & IIf(dClas.CAMPO2.Trim <> String.Empty, "," & dClas.CAMPO2 & " ", String.Empty) & (IIf(dClas.CAMPO3.Trim <> String.Empty, "," & dClas.CAMPO3 & " ", String.Empty)) & (IIf(dClas.CAMPO4.Trim <> String.Empty, "," & dClas.CAMPO4 & " ", String.Empty)) & " FROM " & dClas.TABNOM & " "
                                        ' WHERE 1=0 returns no rows but gives the column types,
                                        ' used below to decide how to compare CAMPO1.
                                        Dim dtTmpCampo1 As DataTable = SqlHelper.ExecuteDatatable(strQuery & " WHERE 1=0", CONFIG.CONN_STRING_BOOK)
                                        Dim strwhere1 As String

                                        If dtTmpCampo1 IsNot Nothing AndAlso dtTmpCampo1.Columns.Count > 0 Then
                                            ' String and date columns get a quoted literal with
                                            ' doubled apostrophes; other types are compared
                                            ' through the @DatosC4 parameter, which carries the
                                            ' partial name as a string.
                                            If GetType(String).Equals(dtTmpCampo1.Columns(dClas.CAMPO1).DataType) OrElse GetType(Date).Equals(dtTmpCampo1.Columns(dClas.CAMPO1).DataType) Then
                                                strwhere1 = " WHERE " & dClas.CAMPO1 & "='" & Replace(DatosC4, "'", "''") & "'"
                                            Else
                                                strwhere1 = " WHERE " & dClas.CAMPO1 & "=@DatosC4"
                                            End If
                                        End If

                                        Rows = New DataTable
                                        Using adapter As New SqlDataAdapter(strQuery & strwhere1, CONFIG.CONN_STRING_BOOK)
                                            ' The parameter is added in both cases; when the WHERE
                                            ' uses a literal it is simply not referenced.
                                            adapter.SelectCommand.Parameters.AddWithValue("@DatosC4", DatosC4)
                                            adapter.Fill(Rows)
                                        End Using
                                        If Rows IsNot Nothing AndAlso Rows.Rows.Count > 0 Then
                                            ' Positions are separated by ". " and columns within a
                                            ' position by ", ". Lookups giving "North, 10" and
                                            ' "Zone A" produce "North, 10. Zone A".
                                            CompleteDescription = CompleteDescription & IIf(CompleteDescription <> String.Empty, ". ", String.Empty)
                                            CompleteDescription = CompleteDescription & Rows.Rows(0)(dClas.CAMPO1)

                                            If dClas.CAMPO2 <> String.Empty AndAlso Rows.Columns.Contains(dClas.CAMPO2) Then
                                                CompleteDescription = CompleteDescription & ", " & Rows.Rows(0)(dClas.CAMPO2)
                                            End If
                                            If dClas.CAMPO3 <> String.Empty AndAlso Rows.Columns.Contains(dClas.CAMPO3) Then
                                                CompleteDescription = CompleteDescription & ", " & Rows.Rows(0)(dClas.CAMPO3)
                                            End If
                                            If dClas.CAMPO4 <> String.Empty AndAlso Rows.Columns.Contains(dClas.CAMPO4) Then
                                                CompleteDescription = CompleteDescription & ", " & Rows.Rows(0)(dClas.CAMPO4)
                                            End If
                                        End If
                                    End If
                                End If
                            Next

                            If CompleteDescription <> String.Empty Then
                                FinalDescription = CompleteDescription
                            End If
                        End If
                    End If
                End If

                ' In Visual Basic a Nothing string equals String.Empty here, so the fallback also
                ' applies when no lookup ran. After an exception this line is skipped and Nothing
                ' is returned.
                If FinalDescription = String.Empty Then FinalDescription = _des_bloq
            Catch ex As Exception
                MessageBox.Show("Error en " & ex.TargetSite.Name & ".| Detalle: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Return FinalDescription
        End Function

        ''' <summary>
        ''' Get all books description
        ''' </summary>
        ''' <returns>DataTable with all books</returns>
        Public Shared Function GetAllDescBloques() As DataTable
            ' Returns the key and description of all rows, with no status filter; an error shows a
            ' message and returns Nothing.
            Dim dtResult = New DataTable
            Dim result As DataTable = Nothing
            Dim _cnn As SqlConnection = Nothing
            Try
                Dim strTmp As String = "SELECT CVE_BLOQ, DES_BLOQ " _
                                & "FROM BLOQUES"

                _cnn = New SqlConnection(CONFIG.CONN_STRING_BOOK)
                _cnn.Open()
                Dim cmd As New SqlCommand
                cmd.Connection = _cnn
                cmd.CommandType = CommandType.Text
                cmd.CommandText = strTmp

                Dim adapter As New SqlDataAdapter(cmd)
                adapter.Fill(dtResult)
                result = dtResult

            Catch ex As Exception
                MessageBox.Show("Error en " & ex.TargetSite.Name & ".| Detalle: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If _cnn IsNot Nothing Then _cnn.Close()
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Get the internal Book id using the book name.
        ''' </summary>
        ''' <param name="bookName">Book name to get the id</param>
        '''<returns>id of the book or -1 if it doesn't exist.</returns>
        Public Shared Function getBookIdFromName(ByVal bookName As String) As Integer
            ' Same result as getInternalBookId, including -1 when not found.
            Return getInternalBookId(bookName)
        End Function

        ''' <summary>
        ''' Get the internal book id using the book name
        ''' </summary>
        ''' <param name="bookName">Book name to get the id.</param>
        ''' <returns>Id of the book</returns>
        Public Shared Function getInternalBookId(ByVal bookName As String) As Integer
            ' A Nothing name is sent as an empty string. No match or an error gives -1, and with
            ' duplicate names the first row returned wins.
            Dim strSELECT As String = "SELECT DES_BLOQ, CVE_BLOQ FROM BLOQUES WHERE DES_BLOQ = @bookName"
            Dim result As Integer
            Dim dtBloq As DataTable = New DataTable
            Dim cnn As SqlConnection = Nothing
            Try
                cnn = New SqlConnection(CONFIG.CONN_STRING_BOOK)
                cnn.Open()
                Dim cmd As New SqlCommand
                cmd.Connection = cnn
                cmd.CommandType = CommandType.Text
                cmd.CommandText = strSELECT
                cmd.Parameters.AddWithValue("@bookName", If(bookName, String.Empty))

                Dim adapter As New SqlDataAdapter(cmd)
                adapter.Fill(dtBloq)

                If dtBloq.Rows.Count > 0 Then
                    result = dtBloq.Rows(0)("CVE_BLOQ")
                Else
                    result = -1
                End If
            Catch ex2 As Exception
                MessageBox.Show("Error en " & ex2.TargetSite.Name & ".| Detalle: " & ex2.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                result = -1
            Finally
                If cnn IsNot Nothing Then cnn.Close()
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Get the template id from the book code
        ''' </summary>
        ''' <param name="bookCode">Book Code to get template</param>
        ''' <returns>id of the template or -1 if no template found.</returns>
        Public Shared Function getTemplateFromBook(ByVal bookCode As Integer) As Integer
            ' Only rows with ESTATUS 'A' count, so a logically deleted book gives -1 just like a
            ' missing one; otherwise the result is the book's CVE_DOC.
            Dim strSELECT As String = "SELECT * FROM BLOQUES WHERE CVE_BLOQ = " & bookCode & " and estatus ='A'"
            Dim result As Integer
            Dim dtBloq As DataTable = New DataTable
            Dim cnn As SqlConnection = Nothing
            Try
                cnn = New SqlConnection(CONFIG.CONN_STRING_BOOK)
                cnn.Open()
                Dim cmd As New SqlCommand
                cmd.Connection = cnn
                cmd.CommandType = CommandType.Text
                cmd.CommandText = strSELECT

                Dim adapter As New SqlDataAdapter(cmd)
                adapter.Fill(dtBloq)

                If dtBloq.Rows.Count > 0 Then
                    result = dtBloq.Rows(0)("CVE_DOC")
                Else
                    result = -1
                End If
            Catch ex2 As Exception
                MessageBox.Show("Error en " & ex2.TargetSite.Name & ".| Detalle: " & ex2.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                result = -1
            Finally
                If cnn IsNot Nothing Then cnn.Close()
            End Try
            Return result
        End Function

        ''' <summary>
        ''' This method is used to get the book information from the document (template) Id. This will get only one book using the document id. 
        ''' </summary>
        ''' <param name="CVE_DOC">Document Id that will be used to get the books.</param>
        ''' <returns>DataTable with the book information from the template.</returns>
        Public Shared Function getBooksInfo_from_CveDoc(ByVal CVE_DOC As Integer) As DataTable
            ' Returns every active row with the given CVE_DOC, which can be more than one book, or
            ' Nothing after an error.
            Dim strSELECT As String = "SELECT * FROM BLOQUES WHERE CVE_DOC = " & CVE_DOC & " and estatus ='A'"
            Dim result As DataTable = Nothing
            Dim dtBloq As New DataTable
            Dim cnn As SqlConnection = Nothing
            Try
                cnn = New SqlConnection(CONFIG.CONN_STRING_BOOK)
                cnn.Open()

                Dim cmd As New SqlCommand
                cmd.Connection = cnn
                cmd.CommandType = CommandType.Text
                cmd.CommandText = strSELECT

                Dim adapter As New SqlDataAdapter(cmd)
                adapter.Fill(dtBloq)
                result = dtBloq
            Catch ex2 As Exception
                MessageBox.Show("Error en " & ex2.TargetSite.Name & ".| Detalle: " & ex2.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If cnn IsNot Nothing Then cnn.Close()
            End Try
            Return result
        End Function


        ''' <summary>
        ''' Get the BOOK CODE from the table Name
        ''' </summary>
        ''' <param name="TableName">Table Name to get Book code ("IMPORT_L1_X")</param>
        ''' <returns>Book code or 0 if something wrong.</returns>
        Public Shared Function getCveBloqfromTableName(ByVal TableName As String) As Integer
            Dim dtTmp = New DataTable
            Dim _cnn As SqlConnection = Nothing
            Try
                ' convert(char, ...) pads the number with spaces, and SQL Server ignores trailing
                ' spaces when comparing strings, so IMPORT_L1_12 matches block 12. The descending
                ' sort picks the highest key if several match.
                Dim strTmp As String = "SELECT CVE_BLOQ FROM SYS.Tables tb " _
                                        & "INNER JOIN BLOQUES bl ON tb.name = 'IMPORT_L1_'+ convert(char, bl.cve_bloq) " _
                                        & "WHERE TB.NAME = @TableName Order by bl.cve_bloq desc"

                _cnn = New SqlConnection(CONFIG.CONN_STRING_BOOK)
                _cnn.Open()
                Dim cmd As New SqlCommand
                cmd.Connection = _cnn
                cmd.CommandType = CommandType.Text
                cmd.CommandText = strTmp
                ' The name is trimmed before the lookup; no matching table or block gives 0, and
                ' an error also ends as 0.
                cmd.Parameters.AddWithValue("@TableName", TableName.Trim)

                Dim adapter As New SqlDataAdapter(cmd)
                adapter.Fill(dtTmp)
                If (dtTmp.Rows.Count > 0) AndAlso (Not IsDBNull(dtTmp.Rows(0)("CVE_BLOQ"))) Then
                    Return dtTmp.Rows(0)("CVE_BLOQ")
                Else
                    Return 0
                End If

            Catch ex As Exception
                MessageBox.Show("Error en " & ex.TargetSite.Name & ".| Detalle: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If _cnn IsNot Nothing Then _cnn.Close()
            End Try
            Return Nothing
        End Function
    End Class
End Namespace
