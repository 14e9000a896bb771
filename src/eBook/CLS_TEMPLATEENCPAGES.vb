' Loads, validates, saves, lists and logically deletes the header tabs of templates, each a row in
' a table whose name is read at run time from the first row of CLS_INTERNALBOOK.checkBookSql. One
' tab travels as an instance: the id constructor fills it through getData, getPageEnc and
' getEncTableName, and save sends it to insert or update. The shared methods work on many rows and
' return DataTables or arrays of instances built with the parameterless constructor. Most methods
' first check [GLOBAL].CONFIG and its system connection string, and report failures through
' MessageBox instead of throwing, so callers receive values such as 0, Nothing or an empty string.
' Insert, update and logical delete also write the current login from [GLOBAL].gUsuario into the
' stored row.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace eBook
    Public Class CLS_TEMPLATEENCPAGES
        ''' <summary>
        ''' The only use of this name here is in checkBookStruct, which passes it to
        ''' CLS_INTERNALBOOKSTRUCT.checkBookStruct.
        ''' </summary>
        Public Const bookName_ As String = "TemplatePages_Sist"
        ' The tab columns that insert and update write through CLS_TEMPLATEENCCONTROL; the key is ID.
        Private Const PAGEID_field As String = "ID"
        Private Const TEMPLATEID_field As String = CLS_TEMPLATEENCCONTROL.fieldname4_Id
        Private Const LNGNAME_field As String = CLS_TEMPLATEENCCONTROL.fieldname2_Name
        Private Const DESCRIPTION_field As String = CLS_TEMPLATEENCCONTROL.fieldname1_Description
        Private Const PAGEORDER_field As String = CLS_TEMPLATEENCCONTROL.fieldname5_Order
        ''' <summary>
        ''' Both name queries are the same lookup. getEncTableName reads the LNGNAME column of its
        ''' first row and getDetTableName reads the DESCRIPTION column, so both names always come
        ''' from one row.
        ''' </summary>
        Private Const getEncName_sql As String = CLS_INTERNALBOOK.checkBookSql
        Private Const getDetName_sql As String = CLS_INTERNALBOOK.checkBookSql
#Region "class variables definitions"
        '''<summary>
        '''Indicates the control's id assigned in database.
        '''</summary>
        Private _pageId As Integer
        '''<summary>
        '''Indicates the number id of the template assigned.
        '''</summary>
        Private _templateId As Integer
        '''<summary>
        '''Indica el nombre de la pestaña de encabezado.
        '''</summary>
        Private _pageName As String = String.Empty
        '''<summary>
        '''Indica la descripción larga de la página de encabezado.
        '''</summary>
        Private _pageDescription As String = String.Empty
        '''<summary>
        '''Indica el orden asignado a la página.
        '''</summary>
        Private _pageOrder As Integer = 0
#End Region
#Region "class constructors"
        ''' <summary>
        ''' PAGEID stays 0 here, so a later save inserts the tab. getPageCollection also uses this
        ''' constructor so that it can fill properties from rows it already holds without a query
        ''' per row.
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' Loads the stored row at once. If getData finds no row, only PAGEID holds the given id,
        ''' so a later save takes the update path with empty name and description.
        ''' </summary>
        Sub New(pageid As Integer)
            _pageId = pageid
            ' Needs PAGEID set first, because getData passes _pageId to getPageEnc as the key.
            Me.getData()
        End Sub


#End Region
#Region "properties"
        ''' <summary>
        ''' ReadOnly and Browsable only affect the property grid. The setter is still public, and
        ''' save and getPageCollection use it to assign the id.
        ''' </summary>
        <Category("Datos"), Description("Indicates the control's id assigned in database."), [ReadOnly](True)>
        <Bindable(False)>
        <Browsable(False)>
        <DesignOnly(False)>
        Public Property PAGEID As Integer
            Get
                Return _pageId
            End Get
            Set(value As Integer)
                _pageId = value
            End Set
        End Property

        <Category("Datos"), Description("Indicates the number id of the template assigned."), [ReadOnly](True)>
        <Bindable(False)>
        <Browsable(False)>
        <DesignOnly(False)>
        Public Property TEMPLATEID As Integer
            Get
                Return _templateId
            End Get
            Set(value As Integer)
                _templateId = value
            End Set
        End Property

        ''' <summary>
        ''' DefaultValue only tells the designer which value counts as the default. The field itself
        ''' starts as an empty string, and validateInsert rejects an empty or blank value.
        ''' </summary>
        <Category("Datos"), Description("Indica el nombre de la pestaña de encabezado."), DefaultValue("Nombre")>
        <Bindable(False)>
        <Browsable(True)>
        <DesignOnly(False)>
        <[ReadOnly](False)>
        Public Property PAGENAME As String
            Get
                Return _pageName
            End Get
            Set(value As String)
                _pageName = value
            End Set
        End Property

        <Category("Datos"), Description("Indica la descripción larga de la página de encabezado."), DefaultValue("Descripción")>
        <Bindable(False)>
        <Browsable(True)>
        <DesignOnly(False)>
        <[ReadOnly](False)>
        Public Property PAGEDESCRIPTION As String
            Get
                Return _pageDescription
            End Get
            Set(value As String)
                _pageDescription = value
            End Set
        End Property

        ''' <summary>
        ''' Hidden from editing in the grid, but getData and getPageCollection set it. It is the
        ''' sort key for every listing query in this class.
        ''' </summary>
        <Category("Datos"), Description("Indica el orden asignado a la página."), DefaultValue(0)>
        <Bindable(False)>
        <Browsable(True)>
        <DesignOnly(False)>
        <[ReadOnly](True)>
        Public Property PAGEORDER As Integer
            Get
                Return _pageOrder
            End Get
            Set(value As Integer)
                _pageOrder = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Persiste una pestaña
        ''' </summary>
        ''' <returns>De ser satisfactorio retorna cero, de lo contrario retorna un valor distinto de cero</returns>
        Function save() As Integer
            Try
                ' A PAGEID of 0 marks a tab that was never stored. A new tab keeps and returns the
                ' identity from insert, so saving it again updates it. An existing one returns
                ' update's result, which is 0 when the batch runs. Every failure path ends without
                ' Return and also yields 0.
                If PAGEID = 0 Then
                    PAGEID = insert()
                    Return PAGEID
                End If
                Return update()
            Catch ex As Exception
                ' insert and update catch their own exceptions and end without Return, so a
                ' failure there reaches save as a plain 0 and not through this handler.
                MessageBox.Show(
                    "function save. Error inesperado origen" & ex.TargetSite.Name & vbNewLine & "Message: " + ex.Message(),
                    "Minetra", MessageBoxButtons.OK,
                    MessageBoxIcon.Error)
            End Try

        End Function

        ''' <summary>
        ''' Inserta y retornar id de la pestaña de encabezado
        ''' </summary>
        ''' <returns>Retorna id de la pestaña de encabezado</returns>
        Function insert() As Integer
            Dim sql As String
            Dim externalVersion As DataTable
            Dim bookExtName As String = String.Empty
            Dim bookVersionExtName As String = String.Empty
            Dim userName As String = String.Empty
            ' Each failing check below shows a message and falls out of the Try without Return.
            ' The function then yields 0, so save stores 0 back into PAGEID and the tab stays
            ' marked as never stored.
            Try
                If Not [GLOBAL].CONFIG Is Nothing AndAlso Not [GLOBAL].CONFIG.SystemConnectionString.Trim = String.Empty Then
                    ' validateInsert shows its own message on failure, so this If needs no Else
                    ' branch.
                    If validateInsert() Then
                        sql = CLS_INTERNALBOOK.checkBookSql
                        ' The first row of this lookup supplies the target table name in its
                        ' LNGNAME column. Insert only writes to that table, but the DESCRIPTION
                        ' column must also be non-empty before it goes ahead.
                        externalVersion = SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.SystemConnectionString)
                        If Not externalVersion Is Nothing Then
                            If externalVersion.Rows.Count > 0 Then
                                bookExtName = externalVersion.Rows(0)(CLS_INTERNALBOOK.LNGNAME_field).ToString.Trim()
                                bookVersionExtName = externalVersion.Rows(0)(CLS_INTERNALBOOK.DESCRIPTION_field).ToString.Trim()
                                ' With no user or a blank login, userName stays empty and an empty
                                ' string is stored in the user column.
                                If Not [GLOBAL].gUsuario Is Nothing Then
                                    If (Not ([GLOBAL].gUsuario.Login.Trim = String.Empty)) Then
                                        userName = [GLOBAL].gUsuario.Login
                                    End If
                                End If
                                ' Both names are required. A row whose description is blank is
                                ' reported with the same message as a missing row.
                                If bookExtName.Trim <> String.Empty AndAlso bookVersionExtName.Trim <> String.Empty Then
                                    ' With XACT_ABORT on, a runtime error in any statement of the
                                    ' batch rolls back the whole transaction, so no row is left
                                    ' half written.
                                    sql = "SET XACT_ABORT ON; "
                                    ' The name is cut to 50 characters and the description to 500
                                    ' before escaping. For example, a 60-character name stores
                                    ' only its first 50, while the object keeps all 60.
                                    sql = sql & "INSERT INTO [" & bookExtName & "] (" & CLS_USERREGISTER.fieldname2_Name & ", " & CLS_TEMPLATEENCCONTROL.fieldname4_Id & ", " &
                                          CLS_TEMPLATEENCCONTROL.fieldname2_Name & ", " & CLS_TEMPLATEENCCONTROL.fieldname1_Description & ", " & CLS_TEMPLATEENCCONTROL.fieldname5_Order & ")" &
                                          " VALUES ('" & Funciones.sqlEscape(userName) & "'," & Me._templateId & ",'" & Funciones.sqlEscape(Mid(Me._pageName, 1, 50)) & "','" &
                                          Funciones.sqlEscape(Mid(Me._pageDescription, 1, 500)) & "'," & Me._pageOrder & ")"
                                    ' SCOPE_IDENTITY gives the identity created by the INSERT in
                                    ' this same batch. Because the INSERT returns no result set,
                                    ' this SELECT is the first one and supplies the value that
                                    ' ExecuteScalar reads.
                                    sql = sql & ";SELECT CAST(SCOPE_IDENTITY() AS INT)"
                                    sql = sql & ";"
                                    sql = "BEGIN TRANSACTION; " & sql & " COMMIT TRANSACTION;"
                                    ' The new ID becomes the return value. save assigns it to
                                    ' PAGEID, so a second save of the same object goes to update.
                                    Return CInt(SqlHelper.ExecuteScalar(sql, [GLOBAL].CONFIG.SystemConnectionString))
                                Else
                                    ' Reached when the lookup row exists but one of its two name
                                    ' columns is blank.
                                    MessageBox.Show("No se ha encontrado la versión del libro seleccionado en el libro externo")
                                End If
                            Else
                                ' Reached when the lookup query returns a table with no rows.
                                MessageBox.Show("No se ha encontrado la versión del libro seleccionado en el libro externo")
                            End If
                        Else
                            ' Reached when the helper returns no table at all.
                            MessageBox.Show("No se ha encontrado la versión del libro seleccionado en el libro externo")
                        End If
                    End If
                Else
                    MessageBox.Show("La configuración de la conexión de sistema no es válida")
                End If
            Catch ex As Exception
                MessageBox.Show(
                    "function insert. Error inesperado origen" & ex.TargetSite.Name & vbNewLine & "Message: " + ex.Message(),
                    "Minetra", MessageBoxButtons.OK,
                    MessageBoxIcon.Error)
            End Try
        End Function

        ''' <summary>
        ''' Actualiza la pestaña de encabezado
        ''' </summary>
        ''' <returns>Retorna cero de ser exitoso, en caso de error retorna un valor distinto de cero</returns>
        Function update() As Integer
            Dim sql As String
            Dim externalVersion As DataTable
            Dim bookExtName As String
            Dim bookVersionExtName As String
            Dim userName As String = String.Empty
            Try
                If Not [GLOBAL].CONFIG Is Nothing AndAlso Not [GLOBAL].CONFIG.SystemConnectionString.Trim = String.Empty Then
                    ' Uses the same rules as an insert, so an update also needs a positive
                    ' template id and a non-blank name.
                    If validateInsert() Then
                        sql = CLS_INTERNALBOOK.checkBookSql
                        externalVersion = SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.SystemConnectionString)
                        If Not externalVersion Is Nothing Then
                            If externalVersion.Rows.Count > 0 Then
                                ' The table is resolved again on every call, from the same lookup
                                ' row that insert uses.
                                bookExtName = externalVersion.Rows(0)(CLS_INTERNALBOOK.LNGNAME_field).ToString.Trim()
                                bookVersionExtName = externalVersion.Rows(0)(CLS_INTERNALBOOK.DESCRIPTION_field).ToString.Trim()
                                If Not [GLOBAL].gUsuario Is Nothing Then
                                    If (Not ([GLOBAL].gUsuario.Login.Trim = String.Empty)) Then
                                        userName = [GLOBAL].gUsuario.Login
                                    End If
                                End If
                                If bookExtName.Trim <> String.Empty AndAlso bookVersionExtName.Trim <> String.Empty Then
                                    ' The IF applies only to the UPDATE that follows. If no row
                                    ' has this ID, nothing changes, but the trailing SELECT still
                                    ' runs.
                                    sql = "IF EXISTS (SELECT ID FROM [" & bookExtName & "] WHERE ID=" & Me._pageId & ") "
                                    ' The same 50 and 500 character limits as in insert are
                                    ' applied, so the stored name and description match what an
                                    ' insert would store for the same values.
                                    sql = sql & "UPDATE [" & bookExtName & "] SET " & CLS_USERREGISTER.fieldname2_Name & "='" & Funciones.sqlEscape(userName) & "',[" & CLS_TEMPLATEENCCONTROL.fieldname3_Id & "]=" & Me._pageId &
                                          ",[" & CLS_TEMPLATEENCCONTROL.fieldname2_Name & "]='" & Funciones.sqlEscape(Mid(Me._pageName, 1, 50)) & "',[" & CLS_TEMPLATEENCCONTROL.fieldname1_Description & "]='" & Funciones.sqlEscape(Mid(Me._pageDescription, 1, 500)) & "',[" &
                                          CLS_TEMPLATEENCCONTROL.fieldname5_Order & "]=" & Me._pageOrder & " WHERE ID=" & Math.Abs(Me._pageId) & ""
                                    ' SELECT 0 gives ExecuteScalar a value to return. This way a
                                    ' batch that runs returns 0, whether or not a row was updated.
                                    sql = sql & ";SELECT 0"
                                    sql = "BEGIN TRANSACTION; " & sql & " COMMIT TRANSACTION;"
                                    ' Errors raised by the batch surface as exceptions in the
                                    ' catch below. That path also ends without Return and yields
                                    ' 0.
                                    Return CInt(SqlHelper.ExecuteScalar(sql, [GLOBAL].CONFIG.SystemConnectionString))
                                Else
                                    MessageBox.Show("No se ha encontrado la versión del libro seleccionado en el libro externo")
                                End If
                            Else
                                MessageBox.Show("No se ha encontrado la versión del libro seleccionado en el libro externo")
                            End If
                        Else
                            MessageBox.Show("No se ha encontrado la versión del libro seleccionado en el libro externo")
                        End If
                    End If
                Else
                    MessageBox.Show("La configuración de la conexión de sistema no es válida")
                End If
            Catch ex As Exception
                MessageBox.Show(
                    "function update. Error inesperado origen" & ex.TargetSite.Name & vbNewLine & "Message: " + ex.Message(),
                    "Minetra", MessageBoxButtons.OK,
                    MessageBoxIcon.Error)
            End Try
        End Function

        ''' <summary>
        ''' Obtiene los datos relacionados a la pestaña de encabezado
        ''' </summary>
        Private Sub getData()
            Dim dt As DataTable
            Try
                ' getPageEnc returns Nothing after its own failure, and the test below covers that
                ' as well as an empty result.
                dt = getPageEnc(_pageId)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    ' The template id and the order are copied only when not null, so they keep
                    ' their earlier values (0 on a new object). Name and description go through
                    ' ToString, which turns a null column into an empty string.
                    If Not IsDBNull(dt.Rows(0)(TEMPLATEID_field)) Then
                        Me.TEMPLATEID = dt.Rows(0)(TEMPLATEID_field)
                    End If
                    ' Values are trimmed on load, so padding stored in the database does not come
                    ' back into the object.
                    Me.PAGENAME = dt.Rows(0)(LNGNAME_field).ToString.Trim
                    Me.PAGEDESCRIPTION = dt.Rows(0)(DESCRIPTION_field).ToString.Trim
                    If Not IsDBNull(dt.Rows(0)(PAGEORDER_field)) Then
                        Me.PAGEORDER = CInt(dt.Rows(0)(PAGEORDER_field))
                    End If
                Else
                    ' Shown for a missing row as well as for a failed query. The object keeps the
                    ' id it was built with.
                    MessageBox.Show("No se han podido recuperar los datos de la pestaña de encabezado")
                End If
            Catch ex As Exception
                MessageBox.Show("function getData. Error inesperado origen" & ex.TargetSite.Name & vbNewLine & "Message: " + ex.Message(),
                    "Minetra", MessageBoxButtons.OK,
                    MessageBoxIcon.Error)
            End Try

        End Sub

        ''' <summary>
        ''' Valida la pestaña de encabezado antes de ser insertada
        ''' </summary>
        ''' <returns>Retorna False si no se ha seleccionado una plantilla válida o no se ha especificado el nombre de la pestaña,
        ''' de otra forma retorna True</returns>
        Private Function validateInsert() As Boolean
            Try

                ' Any template id of 0 or less fails. For example, a new object whose TEMPLATEID
                ' was never set has 0 and is rejected before any SQL runs.
                If _templateId <= 0 Then
                    MessageBox.Show("No se ha seleccionado una plantilla válida")
                    Return False
                End If
                ' Trim makes a name of only spaces count as missing. If PAGENAME was set to
                ' Nothing, Trim throws and the catch path runs.
                If PAGENAME.Trim = String.Empty Then
                    MessageBox.Show("No se ha especificado el nombre largo del objeto")
                    Return False
                End If

                Return True
            Catch ex As Exception
                ' The catch path ends without Return, so the function yields False, which insert
                ' and update treat as failed validation.
                MessageBox.Show(
                    "function validateInsert. Error inesperado origen" & ex.TargetSite.Name & vbNewLine & "Message: " + ex.Message(),
                    "Minetra", MessageBoxButtons.OK,
                    MessageBoxIcon.Error)
            End Try

        End Function

        ''' <summary>
        ''' Valida la estructura del libro que almacena las pestañas de encabezado
        ''' </summary>
        Sub checkBookStruct()
            Try
                ' This test compares the connection string without trimming, unlike the other
                ' methods here.
                If Not [GLOBAL].CONFIG Is Nothing AndAlso Not [GLOBAL].CONFIG.SystemConnectionString = String.Empty Then
                    ' All structure checking is delegated, keyed by this class's bookName_
                    ' constant.
                    CLS_INTERNALBOOKSTRUCT.checkBookStruct(bookName_)
                Else
                    MessageBox.Show("No se ha establecido la cadena de conexión de sistema. Diríjase a la configuración de la aplicación.",
                                    "Minetra", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(
                    "function checkBookStruct. Error inesperado origen" & ex.TargetSite.Name & vbNewLine & "Message: " + ex.Message(),
                    "Minetra", MessageBoxButtons.OK,
                    MessageBoxIcon.Error)
            End Try

        End Sub

        ''' <summary>
        ''' Obtiene el identificador del libro que almacena las líneas de los documentos electrónicos internos
        ''' </summary>
        ''' <returns>Retorna el identificador del libro que almacena las líneas de los documentos electrónicos internos de ser exitoso, en caso de error retorna un valor igual a cero</returns>
        Public Shared Function getInternalBookId() As Integer
            ' Returns 0 when the configuration is missing or the query throws, because both paths
            ' end without Return.
            Try
                If Not [GLOBAL].CONFIG Is Nothing AndAlso Not [GLOBAL].CONFIG.SystemConnectionString.Trim = String.Empty Then
                    ' The scalar from CLS_INTERNALBOOK.getCurrentIdSql is converted implicitly to
                    ' the Integer result.
                    Return SqlHelper.ExecuteScalar(CLS_INTERNALBOOK.getCurrentIdSql, [GLOBAL].CONFIG.SystemConnectionString)
                Else
                    MessageBox.Show("No se ha establecido la cadena de conexión de sistema. Diríjase a la configuración de la aplicación.",
                                    "Minetra", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(
                    "function getInternalBookId. Error inesperado origen" & ex.TargetSite.Name & vbNewLine & "Message: " + ex.Message(),
                    "Minetra", MessageBoxButtons.OK,
                    MessageBoxIcon.Error)
            End Try

        End Function

        ''' <summary>
        ''' Obtiene el nombre de la tabla que contiene los datos de la pestaña de encabezado
        ''' </summary>
        ''' <returns>Retorna el nombre de la tabla que almacena la pestaña de encabezado</returns>
        Public Shared Function getEncTableName() As String
            Dim encTableName As String = String.Empty
            Dim encTableDatatable As DataTable
            Try
                ' Returns an empty string on every failure path, because encTableName starts empty
                ' and is returned after the Try.
                If Not [GLOBAL].CONFIG Is Nothing AndAlso Not [GLOBAL].CONFIG.SystemConnectionString.Trim = String.Empty Then
                    encTableDatatable = SqlHelper.ExecuteDatatable(getEncName_sql, [GLOBAL].CONFIG.SystemConnectionString)
                    If encTableDatatable IsNot Nothing AndAlso encTableDatatable.Rows.Count > 0 Then
                        ' Same lookup row and column that insert, update and deletelogic use for
                        ' the tab table, so listings and writes target one table.
                        encTableName = encTableDatatable.Rows(0)(CLS_INTERNALBOOK.LNGNAME_field).ToString.Trim
                    Else
                        ' An empty result means no lookup row. getAllPages, getPageCollection and
                        ' other callers treat it as "no table found".
                        encTableName = String.Empty
                    End If
                Else
                    MessageBox.Show("No se ha establecido la cadena de conexión de sistema. Diríjase a la configuración de la aplicación.",
                                    "Minetra", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch ex As Exception
                MessageBox.Show("function getEncTableName. Error inesperado origen" & ex.TargetSite.Name & vbNewLine & "Message: " + ex.Message(),
                    "Minetra", MessageBoxButtons.OK,
                    MessageBoxIcon.Error)
            End Try
            Return encTableName
        End Function

        ''' <summary>
        ''' Reads the DESCRIPTION column of the same lookup row. deletelogic uses that column as the
        ''' second table it updates, and insert and update require it to be non-empty.
        ''' </summary>
        Public Shared Function getDetTableName() As String
            ' Starting from Nothing means a missing configuration returns Nothing, while a missing
            ' lookup row returns an empty string. Callers have to test for both.
            Dim DetTableName As String = Nothing
            Dim DetTableDatatable As DataTable
            Try
                If Not [GLOBAL].CONFIG Is Nothing AndAlso Not [GLOBAL].CONFIG.SystemConnectionString.Trim = String.Empty Then
                    DetTableDatatable = SqlHelper.ExecuteDatatable(getDetName_sql, [GLOBAL].CONFIG.SystemConnectionString)
                    If DetTableDatatable IsNot Nothing AndAlso DetTableDatatable.Rows.Count > 0 Then
                        DetTableName = DetTableDatatable.Rows(0)(CLS_INTERNALBOOK.DESCRIPTION_field).ToString.Trim
                    Else
                        DetTableName = String.Empty
                    End If
                Else
                    MessageBox.Show("No se ha establecido la cadena de conexión de sistema. Diríjase a la configuración de la aplicación.",
                                    "Minetra", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch ex As Exception
                ' The message text names getEncTableName, so an error here reads as if it came
                ' from that method.
                MessageBox.Show("function getEncTableName. Error inesperado origen" & ex.TargetSite.Name & vbNewLine & "Message: " + ex.Message(),
                    "Minetra", MessageBoxButtons.OK,
                    MessageBoxIcon.Error)
            End Try
            Return DetTableName
        End Function

        ''' <summary>
        ''' Obtiene todas los encabezados de las plantillas
        ''' </summary>
        ''' <returns>Retorna un objeto de la clase DataTable con todas las pestañas de encabezado</returns>
        Public Shared Function getAllPages() As DataTable
            Dim dt As DataTable = Nothing
            Dim tableName As String = Nothing
            Try
                If Not [GLOBAL].CONFIG Is Nothing AndAlso Not [GLOBAL].CONFIG.SystemConnectionString.Trim = String.Empty Then
                    ' getEncTableName repeats the configuration check and may show its own message
                    ' before this one.
                    tableName = getEncTableName()
                    If Not tableName Is Nothing AndAlso tableName.Trim <> String.Empty Then
                        ' Returns every tab of every template, sorted by the page order column.
                        dt = SqlHelper.ExecuteDatatable("select * from [" + tableName + "] ORDER BY [" & PAGEORDER_field & "] ASC",
                                                            [GLOBAL].CONFIG.SystemConnectionString)
                    Else
                        MessageBox.Show("No se ha encontrado un libro que almacene las pestañas de encabezados en el libro externo")
                    End If
                Else
                    MessageBox.Show("No hay una cadena de conexión a base de datos habilitada")
                End If
            Catch ex As Exception
                MessageBox.Show(
                    "function getAllPages. Error inesperado origen" & ex.TargetSite.Name & vbNewLine & "Message: " + ex.Message(),
                    "Minetra", MessageBoxButtons.OK,
                    MessageBoxIcon.Error)
            End Try
            ' Returns Nothing when the configuration or the table name is missing, or when the
            ' query throws, so callers must test for Nothing before binding.
            Return dt
        End Function

        ''' <summary>
        ''' Obtiene las pestañas de encabezados asociadas a una plantilla en específico
        ''' </summary>
        ''' <param name="template_id">Id de la plantilla</param>
        ''' <returns>Retorna un DataTable con la información de las pestañas de encabezado perteneciente a la plantilla</returns>
        Public Shared Function getAllPages(template_id As Integer) As DataTable
            Dim dt As DataTable = Nothing
            Dim tableName As String = Nothing
            Try
                If Not [GLOBAL].CONFIG Is Nothing AndAlso Not [GLOBAL].CONFIG.SystemConnectionString.Trim = String.Empty Then
                    ' The table is resolved through the same lookup as the unfiltered overload.
                    tableName = getEncTableName()
                    If Not tableName Is Nothing AndAlso tableName.Trim <> String.Empty Then
                        ' template_id is an Integer, so it enters the SQL as plain digits. The
                        ' filter column is the same one insert writes the template id into.
                        dt = SqlHelper.ExecuteDatatable("select * from [" + tableName + "] WHERE " & CLS_TEMPLATEENCCONTROL.fieldname4_Id & "=" & template_id &
                                                        " ORDER BY [" & PAGEORDER_field & "] ASC",
                                                            [GLOBAL].CONFIG.SystemConnectionString)
                    Else
                        MessageBox.Show("No se ha encontrado un libro que almacene las pestañas de encabezados en el libro externo")
                    End If
                Else
                    MessageBox.Show("No hay una cadena de conexión a base de datos habilitada")
                End If
            Catch ex As Exception
                MessageBox.Show(
                    "function getAllPages. Error inesperado origen" & ex.TargetSite.Name & vbNewLine & "Message: " + ex.Message(),
                    "Minetra", MessageBoxButtons.OK,
                    MessageBoxIcon.Error)
            End Try
            Return dt
        End Function


        ''' <summary>
        ''' Obtiene todos los encabezados de las plantillas
        ''' </summary>
        ''' <returns>Retorna Vector de la base de datos con los datos de todas las pestañas de encabezado</returns>
        Public Shared Function getPageCollection(template_id As Integer) As CLS_TEMPLATEENCPAGES()
            ' Starting from an empty array means that a template with no tabs gives a zero-length
            ' array and not Nothing.
            Dim r As CLS_TEMPLATEENCPAGES() = New CLS_TEMPLATEENCPAGES() {}
            Dim dr As DataRow
            Dim dt As DataTable
            Dim tableName As String
            Try
                If Not [GLOBAL].CONFIG Is Nothing AndAlso Not [GLOBAL].CONFIG.SystemConnectionString.Trim = String.Empty Then
                    tableName = getEncTableName()
                    If tableName IsNot Nothing AndAlso tableName.Trim <> String.Empty Then
                        ' Same filter and order as getAllPages(template_id), so the array follows
                        ' page order.
                        dt = SqlHelper.ExecuteDatatable("select * from [" + tableName + "] WHERE " & CLS_TEMPLATEENCCONTROL.fieldname4_Id & "=" & template_id &
                                                        " ORDER BY [" & PAGEORDER_field & "] ASC",
                                                            [GLOBAL].CONFIG.SystemConnectionString)
                        If dt IsNot Nothing Then
                            If dt.Rows.Count > 0 Then
                                For Each dr In dt.Rows
                                    ' r.Length is the old length, so ReDim r(r.Length) adds
                                    ' exactly one slot. For example, from 0 elements ReDim r(0)
                                    ' gives 1, and the new object goes to index 0.
                                    ReDim Preserve r(r.Length)
                                    r(r.Length - 1) = New CLS_TEMPLATEENCPAGES()
                                    With r(r.Length - 1)
                                        .PAGEDESCRIPTION = dr(DESCRIPTION_field).ToString.Trim()
                                        ' CInt and CStr throw on a null ID, name or order. Any
                                        ' such row sends the whole call to the catch, which ends
                                        ' without Return and yields Nothing in place of a partial
                                        ' array.
                                        .PAGEID = CInt(dr(PAGEID_field))
                                        .PAGENAME = CStr(dr(LNGNAME_field))
                                        .PAGEORDER = CInt(dr(PAGEORDER_field))
                                        ' Taken from the argument and not the row, which is sound
                                        ' because the WHERE clause already limits rows to this
                                        ' template.
                                        .TEMPLATEID = template_id
                                    End With
                                Next
                            End If
                        End If
                    Else
                        MessageBox.Show("No se ha encontrado un libro que almacene las pestañas de encabezados en el libro externo")
                    End If
                Else
                    MessageBox.Show("No hay una cadena de conexión a base de datos habilitada")
                End If
                ' Returned on both successful and message-only paths. Only an exception leaves the
                ' function without a value.
                Return r
            Catch ex As Exception
                MessageBox.Show(
                    "function getAllPages. Error inesperado origen" & ex.TargetSite.Name & vbNewLine & "Message: " + ex.Message(),
                    "Minetra", MessageBoxButtons.OK,
                    MessageBoxIcon.Error)
            End Try
        End Function

        ''' <summary>
        ''' Elimina una pestaña de encabezado
        ''' </summary>
        ''' <param name="num_doc">Id de la pestaña de encabezado</param>
        ''' <returns>Retorna el número de registros afectados por consulta SQL</returns>
        Public Shared Function deletelogic(num_doc As Integer) As Integer
            ' Deletes only logically. No row is removed; the method runs two UPDATE statements
            ' keyed by the same ID in two tables, both named by the lookup row.
            Dim cms As String
            Dim dt As DataTable
            Dim numrows As Integer
            Dim bookname As String = String.Empty
            Dim temname As String = String.Empty
            Dim username As String = String.Empty
            Try
                If Not [GLOBAL].CONFIG Is Nothing AndAlso Not [GLOBAL].CONFIG.SystemConnectionString.Trim = String.Empty Then
                    cms = CLS_INTERNALBOOK.checkBookSql
                    dt = SqlHelper.ExecuteDatatable(cms, [GLOBAL].CONFIG.SystemConnectionString)
                    If dt IsNot Nothing Then
                        If dt.Rows.Count > 0 Then
                            ' bookname is the tab table (LNGNAME column) and temname is the second
                            ' table (DESCRIPTION column), the same pair that insert requires to be
                            ' non-blank.
                            bookname = dt.Rows(0)(CLS_INTERNALBOOK.LNGNAME_field).ToString.Trim
                            temname = dt.Rows(0)(CLS_INTERNALBOOK.DESCRIPTION_field).ToString.Trim
                            If Not [GLOBAL].gUsuario Is Nothing Then

                                If (Not ([GLOBAL].gUsuario.Login.Trim = String.Empty)) Then
                                    username = [GLOBAL].gUsuario.Login
                                End If

                            End If
                            If bookname.Trim <> String.Empty AndAlso temname.Trim <> String.Empty Then
                                ' The first UPDATE stamps the current login on the tab row. The
                                ' second sets the column named by CLS_INTERNALTEMPLATE.MOD_field
                                ' to -4 for the row with the same ID in the second table.
                                cms = "UPDATE [" & bookname & "] SET " & CLS_USERREGISTER.fieldname2_Name & "='" & Funciones.sqlEscape(username) & "' WHERE ID=" & num_doc &
                                      " UPDATE [" & temname & "] SET " & CLS_INTERNALTEMPLATE.MOD_field & "=-4 WHERE ID=" & num_doc & ""
                                ' Both updates run in one transaction, so they are committed
                                ' together.
                                cms = "BEGIN TRANSACTION; " & cms & "; COMMIT TRANSACTION"
                                ' Returns whatever affected-row count SqlHelper.ExecuteNonQuery
                                ' reports for the whole batch.
                                numrows = SqlHelper.ExecuteNonQuery(cms, [GLOBAL].CONFIG.SystemConnectionString)
                            Else
                                MessageBox.Show("No se ha encontrado la versión del libro seleccionado en el libro externo")
                            End If
                        Else
                            MessageBox.Show("No se ha encontrado la versión del libro seleccionado en el libro externo")
                        End If
                    Else
                        MessageBox.Show("No se ha encontrado la versión del libro seleccionado en el libro externo")
                    End If
                Else
                    MessageBox.Show("La configuración de la conexión de sistema no es válida")
                End If
            Catch ex As Exception
                MessageBox.Show(
                        "function deletelogic. Error inesperado origen" & ex.TargetSite.Name & vbNewLine & "Message: " + ex.Message(),
                        "Minetra", MessageBoxButtons.OK,
                        MessageBoxIcon.Error)
            End Try

            ' numrows is 0 on every path that shows a message or throws, so a 0 result means
            ' nothing was changed.
            Return numrows
        End Function

        ''' <summary>
        ''' Obtiene la pestaña de encabezado
        ''' </summary>
        ''' <param name="page_id">Id de la pestaña de encabezado</param>
        ''' <returns>Retorna un objeto DataTable con los datos</returns>
        Public Shared Function getPageEnc(page_id As Integer) As DataTable
            Dim res As DataTable = Nothing
            Dim encTableName As String
            Try
                ' This method does not check [GLOBAL].CONFIG. A missing configuration makes the
                ' next line throw and land in the catch, which leaves res as Nothing.
                encTableName = getEncTableName()
                ' Filters only by ID. getData reads the first row, so the ID column is treated as
                ' unique.
                res = SqlHelper.ExecuteDatatable("SELECT * FROM [" + encTableName + "] WHERE ID=" & page_id & "", [GLOBAL].CONFIG.SystemConnectionString)
            Catch ex As Exception
                MessageBox.Show("function getPage. Error inesperado origen" & ex.TargetSite.Name & vbNewLine & "Message: " + ex.Message(),
                    "Minetra", MessageBoxButtons.OK,
                    MessageBoxIcon.Error)
            End Try
            Return res
        End Function
    End Class
End Namespace
