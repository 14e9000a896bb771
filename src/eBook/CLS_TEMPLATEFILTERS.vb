Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess.SqlHelper
Imports System.Windows.Forms

Namespace eBook

''' <summary>
''' Holds one saved template filter: a header row plus one detail row per CTRL_FILTRO. The table
''' names for both come from internal_tables2 at run time. Instance members load and save one
''' filter. Shared members read filters by id, soft-delete them, and rebuild a filter expression
''' from the stored rows, prompting the user where needed.
''' </summary>
Public Class CLS_TEMPLATEFILTERS

#Region "***atributos***"

    ''' <summary>
    ''' Zero or less means the filter has not been stored yet; save uses this to choose between
    ''' insert and update, and a successful insert sets it to the new header id.
    ''' </summary>
    Private _FILTERID As Integer
    ''' <summary>
    ''' Must be greater than zero for checkFields to pass; written to tpl_id on insert and update.
    ''' </summary>
    Private _TEMPLATEID As Integer
    ''' <summary>
    ''' Written to rtf_filter, cut by Mid to its first 4000 characters, so a 4500-character
    ''' selection is stored as characters 1 to 4000. getTemplateFilterString uses this stored text
    ''' as-is when rtf_modified_query is set.
    ''' </summary>
    Private _FILTERSELECTION As String = String.Empty
    ''' <summary>
    ''' Written to rtf_querydesc, cut to its first 1000 characters; a blank or whitespace-only value
    ''' makes checkFields fail.
    ''' </summary>
    Private _FILTERDESCRIPTION As String = String.Empty
    ''' <summary>
    ''' Stored as 1 or 0 in rtf_modified_query. When set, getTemplateFilterString returns the stored
    ''' rtf_filter text, with prompted placeholders replaced, instead of composing one from the
    ''' detail rows.
    ''' </summary>
    Private _MODIFIEDQUERY As Boolean = False
    ''' <summary>
    ''' Each element that is not Nothing becomes one detail row on insert or update. A Nothing array
    ''' fails checkFields, while an empty array passes and writes a header with no detail rows.
    ''' </summary>
    Private _FILTERCOLLECTION As CTRL_FILTRO()
    ''' <summary>
    ''' Book name handed to CLS_INTERNALBOOKSTRUCT.checkBookStruct by checkBookStruct.
    ''' </summary>
    Public Const bookName_ As String = "TemplateFilters_Sist"

#End Region

#Region "***constructores***"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Loads the header and detail rows at once; if the id is not found, load shows a message and
    ''' the other fields keep their defaults.
    ''' </summary>
    Public Sub New(filterid As Integer)
        _FILTERID = filterid
        load()
    End Sub

#End Region

#Region "***propiedades***"

    Public Property FILTERID() As Integer
        Get
            Return _FILTERID
        End Get
        Set(value As Integer)
            _FILTERID = value
        End Set
    End Property
    Public Property TEMPLATEID() As Integer
        Get
            Return _TEMPLATEID
        End Get
        Set(value As Integer)
            _TEMPLATEID = value
        End Set
    End Property
    Public Property FILTERSELECTION() As String
        Get
            Return _FILTERSELECTION
        End Get
        Set(value As String)
            _FILTERSELECTION = value
        End Set
    End Property
    Public Property FILTERDESCRIPTION() As String
        Get
            Return _FILTERDESCRIPTION
        End Get
        Set(value As String)
            _FILTERDESCRIPTION = value
        End Set
    End Property
    Public Property MODIFIEDQUERY() As Boolean
        Get
            Return _MODIFIEDQUERY
        End Get
        Set(value As Boolean)
            _MODIFIEDQUERY = value
        End Set
    End Property
    Public Property FILTERCOLLECTION() As CTRL_FILTRO()
        Get
            Return _FILTERCOLLECTION
        End Get
        Set(value As CTRL_FILTRO())
            _FILTERCOLLECTION = value
        End Set
    End Property

#End Region

#Region "***metodos***"

    ''' <summary>
    ''' Returns update's result for an existing id, or the id produced by insert. If insert yields
    ''' 0, _FILTERID stays 0, so the next save tries an insert again.
    ''' </summary>
    Public Function save() As Integer
        Try

            If _FILTERID > 0 Then
                Return update()
            Else
                _FILTERID = insert()
                Return _FILTERID
            End If

        Catch ex As Exception
            ' ex.TargetSite.Name names the method that actually threw, which can be deeper than
            ' save; after the message the function returns its default, 0.
            MessageBox.Show("Clase: " + ex.TargetSite.Name + vbCrLf + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Builds and runs one SQL batch that inserts the header and then every detail row inside a
    ''' transaction. Returns 0 whenever a guard fails or an exception is caught, because nResult is
    ''' only set by the final ExecuteScalar.
    ''' </summary>
    Public Function insert() As Integer

        Dim q As String
        Dim dt As DataTable
        Dim nResult As Integer

        Dim encTableName As String = String.Empty
        Dim detTableName As String = String.Empty
        Dim userLogin As String = String.Empty

        Try

            ' The connection string is trimmed here, so a whitespace-only string counts as
            ' missing.
            If [GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.CONN_STRING_BOOK.Trim <> String.Empty Then

                ' checkFields shows its own message on failure; this method then returns 0 without
                ' a second message.
                If checkFields() = True Then

                    ' Resolves both table names in one round trip: the outer row supplies
                    ' enc_tablename, and a scalar subquery supplies det_tablename. Both are keyed
                    ' by CLS_INTERNALBOOKSTRUCT.req_internalBookId, which is SQL text spliced in
                    ' as a subquery.
                    q = "select it2_value as encTableName, (select it2_value from internal_tables2 where it2_it_id = (" & CLS_INTERNALBOOKSTRUCT.req_internalBookId & ") and it2_section = 'det_tablename') as detTableName from internal_tables2 where it2_it_id = (" & CLS_INTERNALBOOKSTRUCT.req_internalBookId & ") and it2_section = 'enc_tablename'"

                    dt = ExecuteDatatable(q, [GLOBAL].CONFIG.CONN_STRING_BOOK)

                    If dt IsNot Nothing Then
                        ' No row means no enc_tablename entry exists for the book; this and the
                        ' other two failed lookups show the same message.
                        If dt.Rows.Count > 0 Then
                            encTableName = dt.Rows(0).Item("encTableName").ToString.Trim
                            detTableName = dt.Rows(0).Item("detTableName").ToString.Trim

                            ' Without a logged-in user, or with a blank login, rtf_user is written
                            ' as an empty string.
                            If [GLOBAL].gUsuario IsNot Nothing Then
                                If [GLOBAL].gUsuario.Login.Trim <> String.Empty Then
                                    userLogin = [GLOBAL].gUsuario.Login
                                End If
                            End If

                            ' Both names are needed, because the batch writes to both tables; a
                            ' missing det_tablename alone blocks the insert.
                            If encTableName.Trim <> String.Empty AndAlso detTableName.Trim <> String.Empty Then

                                q = ""
                                ' The header insert is followed at once by capturing @@identity
                                ' into @rtf_id. This has to happen before any detail insert,
                                ' because each later insert changes @@identity, and every detail
                                ' row uses @rtf_id to point back to this header.
                                q &= "insert into " & encTableName & " (rtf_dateupd,rtf_user,tpl_id,rtf_filter,rtf_querydesc,rtf_modified_query) values(getdate(),'" &
                                     Funciones.sqlEscape(userLogin) & "'," &
                                     _TEMPLATEID & ",'" &
                                     Funciones.sqlEscape(Mid(_FILTERSELECTION, 1, 4000)) & "','" &
                                     Funciones.sqlEscape(Mid(_FILTERDESCRIPTION, 1, 1000)) & "'," &
                                     IIf(_MODIFIEDQUERY = True, "1", "0") & ")" & "; " & "declare @rtf_id int; set @rtf_id = @@identity; select @rtf_id" & "; "

                                ' Elements that are Nothing are skipped, so the number of detail
                                ' rows can be lower than the array length.
                                For Each f As CTRL_FILTRO In _FILTERCOLLECTION
                                    If f IsNot Nothing Then
                                        ' For date-type filters, rtfd_value gets
                                        ' dtpFiltro.Value.ToShortDateString, whose format follows
                                        ' the current culture. Other types get the trimmed,
                                        ' escaped text box value. rtfd_ask stores the checkbox as
                                        ' 1 or 0, and getTemplateFilterString later uses it to
                                        ' decide which rows to prompt for.
                                        q &= "insert into " & detTableName & " (rtf_id,rtf_dateupd,rtf_user,rtfd_name,rtfd_concat,rtfd_descfield,rtfd_field,rtfd_typefield,rtfd_typesec,rtfd_operator,rtfd_value,rtfd_ask) values(@rtf_id,getdate(),'" &
                                             Funciones.sqlEscape(userLogin) & "','" &
                                             Funciones.sqlEscape(f.NombreFiltro) & "','" &
                                             Funciones.sqlEscape(f.cboConcatena.Text.ToUpper) & "','" &
                                             Funciones.sqlEscape(f.descCampos.Trim) & "','" &
                                             Funciones.sqlEscape(f.nomCampo.Trim) & "','" &
                                             Funciones.sqlEscape(f.tipoCampo.Trim.ToUpper) & "','" &
                                             Funciones.sqlEscape(f.tipoSec.Trim.ToUpper) & "','" &
                                             Funciones.sqlEscape(f.cboOperador.SelectedValue.ToString.Trim) & "','" &
                                             IIf(f.tipoCampo.Trim.ToUpper = cte_enumTipoDato.fecha, f.dtpFiltro.Value.ToShortDateString, Funciones.sqlEscape(f.txtFiltro.Text.Trim)) & "'," &
                                             IIf(f.chkPreguntar.Checked = True, "1", "0") & ")" & "; "
                                    End If
                                Next

                                ' The trailing select comes after @rtf_id was selected, so
                                ' ExecuteScalar's result depends on which result set the helper
                                ' reads.
                                q += "select @@identity"
                                q += ";"
                                ' All statements go to the server in one call, between begin
                                ' transaction and commit.
                                q = "begin transaction; " & q & " commit;"

                                nResult = ExecuteScalar(q, [GLOBAL].CONFIG.CONN_STRING_BOOK)

                            Else
                                MessageBox.Show("No ha sido posible determinar acceso para: TemplateFilters")
                            End If

                        Else
                            MessageBox.Show("No ha sido posible determinar acceso para: TemplateFilters")
                        End If
                    Else
                        MessageBox.Show("No ha sido posible determinar acceso para: TemplateFilters")
                    End If

                End If
            Else
                MessageBox.Show("Favor de indicar conexión a la base de datos")
            End If

        Catch ex As Exception
            MessageBox.Show("Clase: " + ex.TargetSite.Name + vbCrLf + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return nResult

    End Function

    ''' <summary>
    ''' Runs the same table lookup as insert, then sends one batch that rewrites the header by
    ''' rtf_id, deletes every detail row of that id and inserts the current collection again. Detail
    ''' rows are replaced wholesale rather than matched one by one.
    ''' </summary>
    Public Function update() As Integer

        Dim q As String
        Dim dt As DataTable
        Dim nResult As Integer

        Dim encTableName As String
        Dim detTableName As String
        Dim userLogin As String = String.Empty

        Try

            ' The trimmed connection-string check matches insert, so both paths reject the same
            ' configurations.
            If [GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.CONN_STRING_BOOK.Trim <> String.Empty Then

                If checkFields() = True Then

                    q = "select it2_value as encTableName, (select it2_value from internal_tables2 where it2_it_id = (" & CLS_INTERNALBOOKSTRUCT.req_internalBookId & ") and it2_section = 'det_tablename') as detTableName from internal_tables2 where it2_it_id = (" & CLS_INTERNALBOOKSTRUCT.req_internalBookId & ") and it2_section = 'enc_tablename'"

                    dt = ExecuteDatatable(q, [GLOBAL].CONFIG.CONN_STRING_BOOK)

                    If dt IsNot Nothing Then
                        If dt.Rows.Count > 0 Then
                            encTableName = dt.Rows(0).Item("encTableName").ToString.Trim
                            detTableName = dt.Rows(0).Item("detTableName").ToString.Trim

                            If [GLOBAL].gUsuario IsNot Nothing Then
                                If [GLOBAL].gUsuario.Login.Trim <> String.Empty Then
                                    userLogin = [GLOBAL].gUsuario.Login
                                End If
                            End If

                            If encTableName.Trim <> String.Empty AndAlso detTableName.Trim <> String.Empty Then

                                ' Besides rewriting the header fields, the batch selects _FILTERID
                                ' right after the update, so the id is the first value the batch
                                ' returns.
                                q = "update " & encTableName & " set rtf_user = '" &
                                     Funciones.sqlEscape(userLogin) & "', rtf_dateupd = getdate(), tpl_id = " & _TEMPLATEID & ", rtf_filter = '" &
                                     Funciones.sqlEscape(Mid(_FILTERSELECTION, 1, 4000)) & "', rtf_querydesc = '" &
                                     Funciones.sqlEscape(Mid(_FILTERDESCRIPTION, 1, 1000)) & "', rtf_modified_query = " &
                                     IIf(_MODIFIEDQUERY = True, "1", "0") & " where rtf_id = " & _FILTERID & "" & "; " & " select " & _FILTERID & "; "

                                ' Without this delete, the old detail rows would stay next to the
                                ' reinserted ones and appear twice when the filter is rebuilt.
                                q += "delete from " & detTableName & " where rtf_id = " & _FILTERID & ";"

                                For Each f As CTRL_FILTRO In _FILTERCOLLECTION
                                    If f IsNot Nothing Then
                                        ' Here the known _FILTERID is written directly, where
                                        ' insert uses the @rtf_id captured from the new header.
                                        q &= "insert into " & detTableName & " (rtf_id,rtf_dateupd,rtf_user,rtfd_name,rtfd_concat,rtfd_descfield,rtfd_field,rtfd_typefield,rtfd_typesec,rtfd_operator,rtfd_value,rtfd_ask) values(" &
                                             _FILTERID & ",getdate(),'" &
                                             Funciones.sqlEscape(userLogin) & "','" &
                                             Funciones.sqlEscape(f.NombreFiltro) & "','" &
                                             Funciones.sqlEscape(f.cboConcatena.Text.ToUpper) & "','" &
                                             Funciones.sqlEscape(f.descCampos.Trim) & "','" &
                                             Funciones.sqlEscape(f.nomCampo.Trim) & "','" &
                                             Funciones.sqlEscape(f.tipoCampo.Trim.ToUpper) & "','" &
                                             Funciones.sqlEscape(f.tipoSec.Trim.ToUpper) & "','" &
                                             Funciones.sqlEscape(f.cboOperador.SelectedValue.ToString.Trim) & "','" &
                                             IIf(f.tipoCampo.Trim.ToUpper = cte_enumTipoDato.fecha, f.dtpFiltro.Value.ToShortDateString, Funciones.sqlEscape(f.txtFiltro.Text.Trim)) & "'," &
                                             IIf(f.chkPreguntar.Checked = True, "1", "0") & ")" & "; "
                                    End If
                                Next

                                q += "select @@identity;"

                                q = "begin transaction; " & q & " commit;"

                                ' Returns 0 on every path that does not reach this call.
                                nResult = ExecuteScalar(q, [GLOBAL].CONFIG.CONN_STRING_BOOK)

                            Else
                                MessageBox.Show("No ha sido posible determinar acceso para: TemplateFilters")
                            End If

                        Else
                            MessageBox.Show("No ha sido posible determinar acceso para: TemplateFilters")
                        End If
                    Else
                        MessageBox.Show("No ha sido posible determinar acceso para: TemplateFilters")
                    End If

                End If
            Else
                MessageBox.Show("Favor de indicar conexión a la base de datos")
            End If

        Catch ex As Exception
            MessageBox.Show("Clase: " + ex.TargetSite.Name + vbCrLf + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return nResult

    End Function

    ''' <summary>
    ''' Fills the instance from the header row of _FILTERID and rebuilds the collection from its
    ''' detail rows. The header query ignores rtf_deleted, so a filter soft-deleted by deletelogic
    ''' still loads.
    ''' </summary>
    Private Sub load()
        Try

            Dim dtEnc As System.Data.DataTable = getFilterEnc(_FILTERID)

            If dtEnc IsNot Nothing AndAlso dtEnc.Rows.Count > 0 Then

                ' A null tpl_id leaves _TEMPLATEID at 0, which later makes checkFields reject a
                ' save until a template is assigned.
                If Not IsDBNull(dtEnc.Rows(0).Item("tpl_id")) Then
                    _TEMPLATEID = dtEnc.Rows(0).Item("tpl_id")
                End If

                ' DBNull.ToString gives an empty string, so null text columns load as empty rather
                ' than failing.
                _FILTERSELECTION = dtEnc.Rows(0).Item("rtf_filter").ToString.Trim
                _FILTERDESCRIPTION = dtEnc.Rows(0).Item("rtf_querydesc").ToString.Trim
                If Not IsDBNull(dtEnc.Rows(0).Item("rtf_modified_query")) Then
                    _MODIFIEDQUERY = dtEnc.Rows(0).Item("rtf_modified_query")
                End If
                ' Any failure inside getFilterCollection returns Nothing, which checkFields then
                ' reports as missing filter variables.
                _FILTERCOLLECTION = getFilterCollection(_FILTERID)
            Else
                MessageBox.Show("No ha sido posible cargar la información del filtro.")
            End If

        Catch ex As Exception
            MessageBox.Show("Clase: " + ex.TargetSite.Name + vbCrLf + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order, and only the first failure is shown. Whitespace-only strings
    ''' count as empty. If an exception is caught, the function returns its default, False.
    ''' </summary>
    Private Function checkFields() As Boolean
        Try

            If _TEMPLATEID <= 0 Then
                MessageBox.Show("Var Template: debe estar asignada.")
                Return False
            ElseIf _FILTERSELECTION.Trim = String.Empty Then
                MessageBox.Show("Var Filter Selection no debe estar vacía.")
                Return False
            ElseIf _FILTERDESCRIPTION.Trim = String.Empty Then
                MessageBox.Show("Var Filter Description no debe estar vacía.")
                Return False
            ElseIf _FILTERCOLLECTION Is Nothing Then
                MessageBox.Show("No ha sido posible obtener las variables del filtro.")
                Return False
            End If

            Return True

        Catch ex As Exception
            MessageBox.Show("Clase: " + ex.TargetSite.Name + vbCrLf + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Checks the connection string without trimming it, unlike insert and update, and then hands
    ''' bookName_ to the shared CLS_INTERNALBOOKSTRUCT.checkBookStruct.
    ''' </summary>
    Public Sub checkBookStruct()

        Dim bookStruct As New CLS_INTERNALBOOKSTRUCT

        Try

            If [GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.CONN_STRING_BOOK <> String.Empty Then
                CLS_INTERNALBOOKSTRUCT.checkBookStruct(bookName_)
            Else
                MessageBox.Show("Favor de indicar conexión a la base de datos.", [GLOBAL].productName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show("Clase: " + ex.TargetSite.Name + vbCrLf + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Runs req_internalBookId on its own as a scalar query; the other methods embed the same text
    ''' as a subquery. Returns 0 when there is no connection or when an exception is caught.
    ''' </summary>
    Public Shared Function getInternalBookId() As Integer
        Try

            If [GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.CONN_STRING_BOOK <> String.Empty Then

                Return ExecuteScalar(CLS_INTERNALBOOKSTRUCT.req_internalBookId, [GLOBAL].CONFIG.CONN_STRING_BOOK)

            Else
                MessageBox.Show("Favor de indicar conexión a la base de datos.", [GLOBAL].productName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show("Clase: " + ex.TargetSite.Name + vbCrLf + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Retorna el nombre de la tabla encabezado del libro de plantillas
    ''' </summary>
    Public Shared Function getEncTableName() As String
        Dim dt As DataTable
        Dim s As String = String.Empty

        Try

            If [GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.CONN_STRING_BOOK <> String.Empty Then

                ' Takes it2_value from the first matching row, trimmed. Returns an empty string
                ' when no row exists, the table is Nothing, the connection is missing or an
                ' exception is caught.
                dt = ExecuteDatatable("select it2_value as encTableName from internal_tables2 where it2_it_id = (" & CLS_INTERNALBOOKSTRUCT.req_internalBookId & ") and it2_section = 'enc_tablename'", [GLOBAL].CONFIG.CONN_STRING_BOOK)

                If dt IsNot Nothing Then
                    If dt.Rows.Count > 0 Then
                        s = dt.Rows(0).Item("encTableName").ToString.Trim
                    Else
                        s = String.Empty
                    End If
                End If

            Else
                MessageBox.Show("Favor de indicar conexión a la base de datos.", [GLOBAL].productName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show("Clase: " + ex.TargetSite.Name + vbCrLf + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return s

    End Function

    ''' <summary>
    ''' Returns the det_tablename value from internal_tables2, or an empty string on the same
    ''' failure cases as getEncTableName; getFilterDetail checks for that empty result.
    ''' </summary>
    Public Shared Function getDetTableName() As String
        Dim dt As DataTable
        Dim s As String = String.Empty

        Try

            If [GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.CONN_STRING_BOOK <> String.Empty Then

                dt = ExecuteDatatable("select it2_value as detTableName from internal_tables2 where it2_it_id = (" & CLS_INTERNALBOOKSTRUCT.req_internalBookId & ") and it2_section = 'det_tablename'", [GLOBAL].CONFIG.CONN_STRING_BOOK)

                If dt IsNot Nothing Then
                    If dt.Rows.Count > 0 Then
                        s = dt.Rows(0).Item("detTableName").ToString.Trim
                    Else
                        s = String.Empty
                    End If
                End If

            Else
                MessageBox.Show("Favor de indicar conexión a la base de datos.", [GLOBAL].productName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show("Clase: " + ex.TargetSite.Name + vbCrLf + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return s

    End Function

    ''' <summary>
    ''' Returns every header row not marked rtf_deleted, in rtf_id order, or Nothing when the
    ''' connection or the table name is missing.
    ''' </summary>
    Public Shared Function getAllFilters() As DataTable

        Dim dt As DataTable = Nothing
        Dim encTableName As String

        Try

            If [GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.CONN_STRING_BOOK.Trim <> String.Empty Then

                encTableName = getEncTableName()

                If encTableName IsNot Nothing AndAlso encTableName.Trim <> String.Empty Then

                    dt = ExecuteDatatable("select * from " & encTableName & " where rtf_deleted = 0 order by rtf_id asc", [GLOBAL].CONFIG.CONN_STRING_BOOK)

                Else
                    MessageBox.Show("No ha sido posible determinar la tabla encabezado del libro de plantillas.")
                End If
            Else
                MessageBox.Show("Favor de indicar conexión con la base de datos.")
            End If

        Catch ex As Exception
            MessageBox.Show("Clase: " + ex.TargetSite.Name + vbCrLf + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return dt

    End Function

    ''' <summary>
    ''' Same as the parameterless overload, limited to headers whose tpl_id equals template_id.
    ''' </summary>
    Public Shared Function getAllFilters(ByVal template_id As Integer) As DataTable

        Dim dt As DataTable = Nothing
        Dim encTableName As String

        Try

            If [GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.CONN_STRING_BOOK.Trim <> String.Empty Then

                encTableName = getEncTableName()

                If encTableName IsNot Nothing AndAlso encTableName.Trim <> String.Empty Then

                    dt = ExecuteDatatable("select * from " & encTableName & " where tpl_id = " & template_id & " and rtf_deleted = 0  order by rtf_id asc", [GLOBAL].CONFIG.CONN_STRING_BOOK)

                Else
                    MessageBox.Show("No ha sido posible determinar la tabla encabezado del libro de plantillas.")
                End If
            Else
                MessageBox.Show("Favor de indicar conexión con la base de datos.")
            End If

        Catch ex As Exception
            MessageBox.Show("Clase: " + ex.TargetSite.Name + vbCrLf + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return dt

    End Function

    ''' <summary>
    ''' Soft-deletes the filter with rtf_id num_doc. One transaction sets rtf_deleted on the header
    ''' and rtfd_deleted on its detail rows; no rows are removed. Returns whatever ExecuteNonQuery
    ''' reports, or 0 when a guard fails or an exception is caught.
    ''' </summary>
    Public Shared Function deletelogic(num_doc As Integer) As Integer

        Dim q As String
        Dim dt As DataTable
        Dim nResult As Integer

        Dim encTableName As String = String.Empty
        Dim detTableName As String = String.Empty
        Dim userLogin As String = String.Empty

        Try

            If [GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.CONN_STRING_BOOK.Trim <> String.Empty Then

                q = "select it2_value as encTableName, (select it2_value from internal_tables2 where it2_it_id = (" & CLS_INTERNALBOOKSTRUCT.req_internalBookId & ") and it2_section = 'det_tablename') as detTableName from internal_tables2 where it2_it_id = (" & CLS_INTERNALBOOKSTRUCT.req_internalBookId & ") and it2_section = 'enc_tablename'"

                dt = ExecuteDatatable(q, [GLOBAL].CONFIG.CONN_STRING_BOOK)

                If dt IsNot Nothing Then
                    If dt.Rows.Count > 0 Then
                        encTableName = dt.Rows(0).Item("encTableName").ToString.Trim
                        detTableName = dt.Rows(0).Item("detTableName").ToString.Trim

                        If [GLOBAL].gUsuario IsNot Nothing Then
                            If [GLOBAL].gUsuario.Login.Trim <> String.Empty Then
                                userLogin = [GLOBAL].gUsuario.Login
                            End If
                        End If

                        If encTableName.Trim <> String.Empty AndAlso detTableName.Trim <> String.Empty Then

                            ' Only the header update stamps rtf_user; the detail update refreshes
                            ' rtf_dateupd alone.
                            q = "update " & encTableName & " set rtf_user = '" & Funciones.sqlEscape(userLogin) & "', rtf_deleted = 1, rtf_dateupd = getdate() where rtf_id =  " & num_doc & "; update " & detTableName & " set rtfd_deleted = 1 , rtf_dateupd = getdate() where  rtf_id  =  " & num_doc & "; "

                            q = "begin transaction; " & q & " commit; "

                            nResult = ExecuteNonQuery(q, [GLOBAL].CONFIG.CONN_STRING_BOOK)

                        Else
                            MessageBox.Show("No ha sido posible determinar acceso para: TemplateFilters")
                        End If

                    Else
                        MessageBox.Show("No ha sido posible determinar acceso para: TemplateFilters")
                    End If
                Else
                    MessageBox.Show("No ha sido posible determinar acceso para: TemplateFilters")
                End If

            Else
                MessageBox.Show("Favor de indicar conexión a la base de datos")
            End If

        Catch ex As Exception
            MessageBox.Show("Clase: " + ex.TargetSite.Name + vbCrLf + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return nResult
    End Function

    ''' <summary>
    ''' Has no connection guard of its own. If the table name comes back empty, the statement reads
    ''' "select * from  where ...", fails on the server, lands in the Catch and returns Nothing,
    ''' which load and getTemplateFilterString both check for.
    ''' </summary>
    Public Shared Function getFilterEnc(ByVal filter_id As Integer) As DataTable

        Dim dt As DataTable = Nothing

        Dim encTableName As String

        Try

            encTableName = getEncTableName()

            dt = ExecuteDatatable("select * from " & encTableName & " where rtf_id = " & filter_id & " ", [GLOBAL].CONFIG.CONN_STRING_BOOK)

        Catch ex As Exception
            MessageBox.Show("Clase: " + ex.TargetSite.Name + vbCrLf + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return dt

    End Function

    ''' <summary>
    ''' Returns every detail row of filter_id, whatever its rtfd_deleted value, and returns Nothing
    ''' when the detail table name cannot be resolved.
    ''' </summary>
    Public Shared Function getFilterDetail(ByVal filter_id As Integer) As DataTable

        Dim dt As DataTable = Nothing

        Dim detTableName As String

        Try

            detTableName = getDetTableName()

            If detTableName.Trim <> String.Empty Then

                dt = ExecuteDatatable("select * from " & detTableName & " where rtf_id = " & filter_id & " ", [GLOBAL].CONFIG.CONN_STRING_BOOK)

            Else
                MessageBox.Show("No ha sido posible determinar la tabla detalle del libro de plantillas.", [GLOBAL].productName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show("Clase: " + ex.TargetSite.Name + vbCrLf + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return dt

    End Function

    ''' <summary>
    ''' Rebuilds one CTRL_FILTRO per detail row, in table order, created without a parent panel and
    ''' given its row position as index. Returns an empty array when there are no rows, and Nothing
    ''' when an exception is caught.
    ''' </summary>
    Public Shared Function getFilterCollection(ByVal filter_id As Integer) As CTRL_FILTRO()

        ' An upper bound of -1 gives a zero-length array, so the ReDim inside the loop can grow it
        ' by exactly one per row.
        Dim ctrlCollection(-1) As CTRL_FILTRO
        Dim dt As DataTable
        Dim filterCtrl As CTRL_FILTRO
        Dim panel_ctrls As Panel = Nothing

        Dim index As Integer = 0

        Try

            dt = getFilterDetail(filter_id)

            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then

                    For Each row As DataRow In dt.Rows

                        ' ReDim takes an upper bound, so passing the current Length adds one slot.
                        ' With Length 2, ReDim Preserve (2) gives three elements, and the new
                        ' control goes into index 2.
                        ReDim Preserve ctrlCollection(ctrlCollection.Length)
                        ctrlCollection(ctrlCollection.Length - 1) = New CTRL_FILTRO(panel_ctrls, row.Item("rtfd_field").ToString.Trim, row.Item("rtfd_descfield").ToString.Trim, row.Item("rtfd_typesec").ToString.Trim, row.Item("rtfd_typefield").ToString.Trim, 0, index)

                        filterCtrl = ctrlCollection(ctrlCollection.Length - 1)

                        ' FindString returns -1 when no item starts with the stored text, which
                        ' leaves the combo with no selection.
                        filterCtrl.cboConcatena.SelectedIndex = filterCtrl.cboConcatena.FindString(row.Item("rtfd_concat").ToString.Trim)                ' Concatena
                        filterCtrl.cboOperador.SelectedValue = row.Item("rtfd_operator").ToString.Trim                                                  ' Operador()
                        ' The stored operator goes both into the combo and into the OPERATOR
                        ' property, so it is kept even if SelectedValue does not match any combo
                        ' item.
                        filterCtrl.OPERATOR = row.Item("rtfd_operator").ToString.Trim
                        If row.Item("rtfd_typefield").ToString.Trim.ToUpper = cte_enumTipoDato.fecha Then
                            ' The value is read as text, so only IsDate decides whether the picker
                            ' is set; otherwise dtpFiltro keeps its initial value.
                            If Not IsDBNull(row.Item("rtfd_value").ToString.Trim) AndAlso IsDate(row.Item("rtfd_value").ToString.Trim) Then

                                Dim dt1 As Date = CDate(row.Item("rtfd_value").ToString.Trim)

                                filterCtrl.dtpFiltro.Value = dt1                                                  ' Primer valor
                            End If
                        Else
                            filterCtrl.txtFiltro.Text = row.Item("rtfd_value").ToString.Trim                                             ' Primer valor
                        End If

                        ' A null rtfd_ask leaves the checkbox as created; otherwise the stored 1
                        ' or 0 converts to Boolean.
                        If Not IsDBNull(row.Item("rtfd_ask")) Then filterCtrl.chkPreguntar.Checked = row.Item("rtfd_ask")                                      ' Pregunto
                        filterCtrl.DisplayBotonCerrar = True
                        filterCtrl.DisplaychkPreguntar = True

                        filterCtrl = Nothing
                        index += 1

                    Next

                End If

            End If

            Return ctrlCollection

        Catch ex As Exception
            MessageBox.Show("Clase: " + ex.TargetSite.Name + vbCrLf + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds the filter expression for filter_Id. If any detail row has rtfd_ask = 1, a
    ''' frmInputTemplateFilters dialog prompts for those values, and Cancel returns an empty string.
    ''' Then either the stored rtf_filter text is used, with placeholders replaced, or a fragment
    ''' built by Filtro is joined per row. Returns Nothing when the header or detail rows are
    ''' missing or an exception is caught.
    ''' </summary>
    Public Shared Function getTemplateFilterString(ByVal filter_Id As Integer) As String
        Dim dt As System.Data.DataTable
        Dim dtEnc As System.Data.DataTable
        Dim ctrols As New ArrayList
        Dim sFilters As String = String.Empty
        Dim txtSel As String = String.Empty
        Dim CTRLPrg1 As CTRL_SELFILTRO = Nothing

        Try

            dt = getFilterDetail(filter_Id)
            dtEnc = getFilterEnc(filter_Id)

            If dtEnc IsNot Nothing AndAlso dtEnc.Rows.Count > 0 AndAlso dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

                ' These selected rows are used only for their count, to test whether any prompt is
                ' needed and to size the dialog.
                Dim rows() As DataRow = dt.Select("rtfd_ask = 1", String.Empty, DataViewRowState.CurrentRows)

                If rows.Length > 0 Then

                    Dim frmFilters As New frmInputTemplateFilters

                    Dim rowsNumber As Integer = dt.Rows.Count - 1
                    Dim row As DataRow
                    Dim ctrlFType As String
                    Dim h As Integer

                    ' Only rows with rtfd_ask = 1 get a CTRL_SELFILTRO on pnlPanel; h keeps the
                    ' height of the last control added.
                    For i As Integer = 0 To rowsNumber

                        If Not IsDBNull(dt.Rows(i).Item("rtfd_ask")) AndAlso dt.Rows(i).Item("rtfd_ask") = 1 Then

                            row = dt.Rows(i)

                            Dim Ctrl As New CTRL_SELFILTRO(frmFilters.pnlPanel, row.Item("rtfd_name").ToString.Trim, row.Item("rtfd_descfield").ToString.Trim, row.Item("rtfd_operator").ToString.Trim, row.Item("rtfd_typefield").ToString.Trim, String.Empty, row.Item("rtfd_field").ToString.Trim, frmFilters.StaBar)
                            Ctrl.addControl()

                            h = Ctrl.Height

                        End If
                    Next

                    ' The height is the number of prompts times one control's height, plus 200:
                    ' three prompts with h = 30 give 290.
                    frmFilters.Size = New Drawing.Size(frmFilters.Size.Width, (rows.Length * h) + 200)
                    frmFilters.ShowDialog()

                    If frmFilters.DialogResult <> DialogResult.OK Then
                        Return String.Empty
                    Else
                        ' In the modified-query branch, each prompt control's nomFiltro text is
                        ' replaced in rtf_filter by the value entered. VB Replace with default
                        ' settings is case-sensitive and replaces every occurrence.
                        If Not IsDBNull(dtEnc.Rows(0).Item("rtf_modified_query")) AndAlso dtEnc.Rows(0).Item("rtf_modified_query") Then
                            sFilters = dtEnc.Rows(0).Item("rtf_filter").ToString.Trim
                            For Each ctrolBuild As CTRL_SELFILTRO In frmFilters.pnlPanel.Controls
                                ctrlFType = ctrolBuild.tipoCampo.Trim.ToUpper
                                If ctrlFType = cte_enumTipoDato.texto _
                                    OrElse ctrlFType = cte_enumTipoDato.numeros Then

                                    ' For texto or numeros, a between comparison inserts the raw
                                    ' text padded with spaces, while any other comparison inserts
                                    ' it quoted and escaped. Entering ab for a text prompt turns
                                    ' each occurrence of its nomFiltro into 'ab'.
                                    sFilters = Replace(sFilters, ctrolBuild.nomFiltro, IIf(ctrolBuild.Compara = cte_enumTipoSeleccion.between, " " + ctrolBuild.txtFiltro.Text.Trim + " ", "'" + Funciones.sqlEscape(ctrolBuild.txtFiltro.Text.Trim) + "'"))

                                ElseIf ctrlFType = cte_enumTipoDato.fecha Then

                                    ' Dates go in quoted, in the current culture's short-date
                                    ' format.
                                    sFilters = Replace(sFilters, ctrolBuild.nomFiltro, "'" + ctrolBuild.dtpFiltro.Value.ToShortDateString + "'")

                                Else
                                    sFilters = Replace(sFilters, ctrolBuild.nomFiltro, ctrolBuild.txtFiltro.Text.Trim)
                                End If
                            Next
                            Return sFilters
                        Else
                            ' Composes the expression row by row in table order. Prompted rows
                            ' take their value from the dialog; the other rows use the stored
                            ' rtfd_value.
                            Dim filterString As String = String.Empty

                            Dim field_type As String
                            Dim filter_value As String

                            For Each r As DataRow In dt.Rows
                                If Not IsDBNull(r.Item("rtfd_ask")) AndAlso r.Item("rtfd_ask") = 1 Then

                                    ' The control matched for the previous row is disposed before
                                    ' searching for this row's control.
                                    If Not CTRLPrg1 Is Nothing Then
                                        CTRLPrg1.Dispose()
                                        CTRLPrg1 = Nothing
                                    End If

                                    ' Controls are matched to rows by comparing nomFiltro with
                                    ' rtfd_name, trimmed and case-insensitive; a row with no
                                    ' matching control adds nothing.
                                    For Each Ctrol As CTRL_SELFILTRO In frmFilters.pnlPanel.Controls
                                        If Ctrol.nomFiltro.Trim.ToUpper = r.Item("rtfd_name").ToString.Trim.ToUpper Then
                                            CTRLPrg1 = Ctrol
                                            Exit For
                                        End If
                                    Next
                                    ' Busca Controles en la pantalla correspondientes a los filtros actuales
                                    If Not CTRLPrg1 Is Nothing Then
                                        field_type = r.Item("rtfd_typefield").ToString.Trim
                                        filter_value = CStr(IIf(CTRLPrg1.tipoCampo.Trim.ToUpper = cte_enumTipoDato.fecha, CTRLPrg1.dtpFiltro.Value.ToShortDateString, CTRLPrg1.txtFiltro.Text.Trim))
                                        txtSel = Filtro(field_type, r.Item("rtfd_field").ToString.Trim, r.Item("rtfd_operator").ToString.Trim, filter_value)

                                        If txtSel.Trim <> String.Empty Then
                                            ' Each fragment after the first is joined with AND
                                            ' when its row's rtfd_concat is AND, and with OR for
                                            ' any other value. The first fragment's rtfd_concat is
                                            ' ignored, so fragments "a" (AND) and "b" (OR) give "a
                                            ' OR b".
                                            filterString &= IIf(filterString.Trim = String.Empty, txtSel, IIf(r.Item("rtfd_concat").ToString.Trim.ToUpper = "AND", " AND ", " OR ") & txtSel)
                                        End If
                                    End If 'Controles pregunta
                                Else
                                    txtSel = Filtro(r.Item("rtfd_typefield").ToString.Trim, r.Item("rtfd_field").ToString.Trim, r.Item("rtfd_operator").ToString.Trim, r.Item("rtfd_value").ToString.Trim)

                                    If txtSel.Trim <> String.Empty Then
                                        filterString &= IIf(filterString.Trim = String.Empty, txtSel, IIf(r.Item("rtfd_concat").ToString.Trim.ToUpper = "AND", " AND ", " OR ") & txtSel)
                                    End If
                                End If
                            Next

                            Return filterString

                        End If

                    End If

                Else
                    ' With nothing to prompt for, a modified query is returned exactly as stored,
                    ' with no placeholder replacement.
                    If Not IsDBNull(dtEnc.Rows(0).Item("rtf_modified_query")) AndAlso dtEnc.Rows(0).Item("rtf_modified_query") Then

                        sFilters = dtEnc.Rows(0).Item("rtf_filter").ToString.Trim
                        Return sFilters

                    Else

                        ' Every row contributes its stored value, joined by the same rule as the
                        ' prompted branch.
                        Dim filterString As String = String.Empty

                        For Each r As DataRow In dt.Rows
                            txtSel = Filtro(r.Item("rtfd_typefield").ToString.Trim, r.Item("rtfd_field").ToString.Trim, r.Item("rtfd_operator").ToString.Trim, r.Item("rtfd_value").ToString.Trim)
                            If txtSel.Trim <> String.Empty Then
                                filterString &= IIf(filterString.Trim = String.Empty, txtSel, IIf(r.Item("rtfd_concat").ToString.Trim.ToUpper = "AND", " AND ", " OR ") & txtSel)
                            End If
                        Next

                        Return filterString

                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("Clase: " + ex.TargetSite.Name + vbCrLf + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Same flow as the single-argument overload, except that arrParams first supplies values by
    ''' position. Each element that is not Nothing overwrites rtfd_value of the row at the same
    ''' index and clears its rtfd_ask, so that row is not prompted. The changes stay in the
    ''' DataTable and are never written back.
    ''' </summary>
    Public Shared Function getTemplateFilterString(ByVal filter_Id As Integer, ByVal arrParams As ArrayList) As String
        Dim dt As System.Data.DataTable
        Dim dtEnc As System.Data.DataTable
        Dim ctrols As New ArrayList
        Dim sFilters As String = String.Empty
        Dim TxtSel As String = String.Empty

        Dim CTRLPrg1 As CTRL_SELFILTRO = Nothing

        Dim i As Integer
        Dim count As Integer

        Dim h As Integer

        Try

            dt = getFilterDetail(filter_Id)
            dtEnc = getFilterEnc(filter_Id)

            If dtEnc IsNot Nothing AndAlso dtEnc.Rows.Count > 0 AndAlso dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                If arrParams IsNot Nothing AndAlso arrParams.Count > 0 Then
                    ' The always-true condition returns all current rows in table order. With
                    ' three rows and two parameters, rows 0 and 1 take the parameters, and row 2
                    ' keeps its stored value and ask flag.
                    Dim rows_enc() As DataRow = dt.Select("1=1", String.Empty, DataViewRowState.CurrentRows)
                    If rows_enc.Length > 0 Then
                        count = rows_enc.Length - 1
                        For x As Integer = 0 To count
                            If x <= arrParams.Count - 1 Then
                                If Not arrParams(x) Is Nothing Then
                                    rows_enc(x).Item("rtfd_value") = arrParams(x).ToString.Trim
                                    rows_enc(x).Item("rtfd_ask") = 0
                                End If
                            End If
                        Next
                    End If
                End If
                ' Rows already answered by arrParams no longer have rtfd_ask = 1, so only the
                ' remaining ones get a prompt.
                Dim rows() As DataRow = dt.Select("rtfd_ask = 1", String.Empty, DataViewRowState.CurrentRows)

                If rows.Length > 0 Then

                    Dim frmFilters As New frmInputTemplateFilters

                    Dim rowsNumber As Integer = dt.Rows.Count - 1
                    Dim row As DataRow
                    Dim ctrlFType As String


                    For i = 0 To rowsNumber

                        If Not IsDBNull(dt.Rows(i).Item("rtfd_ask")) AndAlso dt.Rows(i).Item("rtfd_ask") = 1 Then

                            row = dt.Rows(i)

                            Dim Ctrl As New CTRL_SELFILTRO(frmFilters.pnlPanel, row.Item("rtfd_name").ToString.Trim, row.Item("rtfd_descfield").ToString.Trim, row.Item("rtfd_operator").ToString.Trim, row.Item("rtfd_typefield").ToString.Trim, String.Empty, row.Item("rtfd_field").ToString.Trim, frmFilters.StaBar)
                            Ctrl.addControl()

                            h = Ctrl.Height

                        End If
                    Next

                    ' Dialog height follows the same rule as the other overload: prompt count
                    ' times the last control's height, plus 200.
                    frmFilters.Size = New Drawing.Size(frmFilters.Size.Width, (rows.Length * h) + 200)
                    frmFilters.ShowDialog()

                    If frmFilters.DialogResult <> DialogResult.OK Then
                        Return String.Empty
                    Else
                        ' In this branch only the dialog's controls replace text in rtf_filter, so
                        ' values supplied through arrParams have no effect on a modified query.
                        If Not IsDBNull(dtEnc.Rows(0).Item("rtf_modified_query")) AndAlso dtEnc.Rows(0).Item("rtf_modified_query") Then
                            sFilters = dtEnc.Rows(0).Item("rtf_filter").ToString.Trim
                            For Each ctrolBuild As CTRL_SELFILTRO In frmFilters.pnlPanel.Controls
                                ctrlFType = ctrolBuild.tipoCampo.Trim.ToUpper
                                If ctrlFType = cte_enumTipoDato.texto _
                                    OrElse ctrlFType = cte_enumTipoDato.numeros Then

                                    sFilters = Replace(sFilters, ctrolBuild.nomFiltro, IIf(ctrolBuild.Compara = cte_enumTipoSeleccion.between, " " + ctrolBuild.txtFiltro.Text.Trim + " ", "'" + Funciones.sqlEscape(ctrolBuild.txtFiltro.Text.Trim) + "'"))

                                ElseIf ctrlFType = cte_enumTipoDato.fecha Then

                                    sFilters = Replace(sFilters, ctrolBuild.nomFiltro, "'" + ctrolBuild.dtpFiltro.Value.ToShortDateString + "'")

                                Else
                                    sFilters = Replace(sFilters, ctrolBuild.nomFiltro, ctrolBuild.txtFiltro.Text.Trim)

                                End If


                            Next
                            Return sFilters
                        Else
                            Dim filterString As String = String.Empty

                            Dim field_type As String
                            Dim filter_value As String

                            ' In the composed path, rows filled from arrParams take the
                            ' stored-value branch and use the parameter text placed into
                            ' rtfd_value.
                            For Each r As DataRow In dt.Rows
                                If Not IsDBNull(r.Item("rtfd_ask")) AndAlso r.Item("rtfd_ask") = 1 Then

                                    If Not CTRLPrg1 Is Nothing Then
                                        CTRLPrg1.Dispose()
                                        CTRLPrg1 = Nothing
                                    End If
                                    For Each Ctrol As CTRL_SELFILTRO In frmFilters.pnlPanel.Controls
                                        If Ctrol.nomFiltro.Trim.ToUpper = r.Item("rtfd_name").ToString.Trim.ToUpper Then
                                            CTRLPrg1 = Ctrol
                                            Exit For
                                        End If
                                    Next
                                    ' Busca Controles en la pantalla correspondientes a los filtros actuales
                                    If Not CTRLPrg1 Is Nothing Then
                                        field_type = r.Item("rtfd_typefield").ToString.Trim
                                        filter_value = CStr(IIf(CTRLPrg1.tipoCampo.Trim.ToUpper = cte_enumTipoDato.fecha, CTRLPrg1.dtpFiltro.Value.ToShortDateString, CTRLPrg1.txtFiltro.Text.Trim))
                                        TxtSel = Filtro(field_type, r.Item("rtfd_field").ToString.Trim, r.Item("rtfd_operator").ToString.Trim, filter_value)

                                        If TxtSel.Trim <> String.Empty Then
                                            filterString &= IIf(filterString.Trim = String.Empty, TxtSel, IIf(r.Item("rtfd_concat").ToString.Trim.ToUpper = "AND", " AND ", " OR ") & TxtSel)
                                        End If
                                    End If 'Controles pregunta
                                Else
                                    TxtSel = Filtro(r.Item("rtfd_typefield").ToString.Trim, r.Item("rtfd_field").ToString.Trim, r.Item("rtfd_operator").ToString.Trim, r.Item("rtfd_value").ToString.Trim)

                                    If TxtSel.Trim <> String.Empty Then
                                        filterString &= IIf(filterString.Trim = String.Empty, TxtSel, IIf(r.Item("rtfd_concat").ToString.Trim.ToUpper = "AND", " AND ", " OR ") & TxtSel)
                                    End If
                                End If
                            Next

                            Return filterString

                        End If

                    End If

                Else
                    ' With every ask flag cleared by arrParams, a modified query is returned as
                    ' stored and the parameters are not applied.
                    If Not IsDBNull(dtEnc.Rows(0).Item("rtf_modified_query")) AndAlso dtEnc.Rows(0).Item("rtf_modified_query") Then

                        sFilters = dtEnc.Rows(0).Item("rtf_filter").ToString.Trim
                        Return sFilters

                    Else

                        Dim filterString As String = String.Empty

                        ' All rows use rtfd_value here, which already holds any parameters
                        ' assigned above.
                        For Each r As DataRow In dt.Rows
                            TxtSel = Filtro(r.Item("rtfd_typefield").ToString.Trim, r.Item("rtfd_field").ToString.Trim, r.Item("rtfd_operator").ToString.Trim, r.Item("rtfd_value").ToString.Trim)
                            If TxtSel.Trim <> String.Empty Then
                                filterString &= IIf(filterString.Trim = String.Empty, TxtSel, IIf(r.Item("rtfd_concat").ToString.Trim.ToUpper = "AND", " AND ", " OR ") & TxtSel)
                            End If
                        Next

                        Return filterString

                    End If
                End If

            End If

        Catch ex As Exception
            MessageBox.Show("Clase: " + ex.TargetSite.Name + vbCrLf + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Builds one comparison fragment. Returns an empty string if any argument is blank, if a date
    ''' value does not pass IsDate, or if an exception is caught. The type is trimmed and uppercased
    ''' before it is matched.
    ''' </summary>
    Private Shared Function Filtro(ByVal tipo As String, ByVal campo As String, ByVal operador As String, ByVal valor As String) As String

        Dim FiltroString As String = String.Empty
        Dim res As String = String.Empty
        Try
            If tipo.Trim <> String.Empty AndAlso campo.Trim <> String.Empty AndAlso operador.Trim <> String.Empty AndAlso valor.Trim <> String.Empty Then
                Select Case tipo.ToString.Trim.ToUpper
                    Case cte_enumTipoDato.texto, cte_enumTipoDato.numeros

                        ' Without between, the quote follows the operator directly: campo NAME,
                        ' operator =, value ab give "NAME ='ab'". With between, the value goes in
                        ' unescaped and unquoted, followed by a space.
                        FiltroString = FiltroString & (campo.ToString.Trim & " " & IIf(operador.ToString.Trim = cte_enumTipoSeleccion.between, cte_enumTipoSeleccion.between & " ", operador.ToString.Trim & "'") & IIf(operador.ToString.Trim = cte_enumTipoSeleccion.between, valor.ToString.Trim, Funciones.sqlEscape(valor.ToString.Trim)) & IIf(operador.ToString.Trim = cte_enumTipoSeleccion.between, " ", "'"))

                    Case cte_enumTipoDato.fecha

                        If IsDate(valor.Trim) Then
                            ' Date values are quoted and escaped, with a space after the operator.
                            FiltroString = FiltroString + (campo.ToString.Trim + " " + operador.ToString.Trim + " '" + Funciones.sqlEscape(valor.ToString.Trim) + "'")
                        End If

                    Case Else

                        ' Any other type inserts the value raw: QTY, >, 5 give "QTY > 5".
                        FiltroString = FiltroString + (campo.ToString.Trim + " " + operador.ToString.Trim + " " + valor.ToString.Trim)

                End Select
            End If
            res = FiltroString

        Catch ex As Exception
            MessageBox.Show("Funcion: Filtro()" + vbCrLf + ex.TargetSite.Name + vbCrLf + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return res
    End Function

#End Region

End Class
End Namespace
