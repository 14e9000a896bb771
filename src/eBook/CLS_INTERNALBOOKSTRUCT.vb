' Builds and maintains the structure of an internal book: its template, block, field controls,
' field registrations in INTERNAL_BOOK_BLOQUE and per-block data tables. checkBookStruct ties the
' parts together; it asks getInternalBookId whether an active document has the name, then either
' extends the existing book or builds a new one. Both paths take their field lists from
' getEstructura, which returns hard-coded field rows for a few known book names under two schemas,
' BOOK_DOC and BOOK_DET. A new book gets a template, a block, positioned controls for its BOOK_DOC
' fields, registrations and two tables named after the block id; an existing book only gets
' registrations for fields not yet recorded. Errors are caught inside the methods and shown in a
' message box rather than thrown, so callers carry on after a failure.
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Drawing
Imports System.Windows.Forms

Namespace eBook
Partial Public Class CLS_INTERNALBOOKSTRUCT
    ''' <summary>
    ''' The id of the internal book of the saved template filters (CLS_TEMPLATEFILTERS.bookName_), read
    ''' as getInternalBookId reads it; run whole or as a sub-query.
    ''' </summary>
    Public Const req_internalBookId As String = "SELECT CVE_DOC FROM DOCUMENTO WHERE ESTADO = 'ACTIVO' AND DESC_DOC = '" & CLS_TEMPLATEFILTERS.bookName_ & "'"

    ''' <summary>
    ''' Counts the text fields that insertFromConsecutivos has given a letter: the first gets "A"
    ''' (Chr(65 + 0)), the second "B", and so on. It lives on the instance, so it starts at 0 for
    ''' each checkBookStruct call, which makes a fresh instance, but keeps counting across several
    ''' createInternalBook calls on the same instance.
    ''' </summary>
    Private Property conta_letra As Integer = 0

    ''' <summary>
    ''' Chooses between building and extending a book; the new instance lets the instance methods
    ''' run with conta_letra at 0.
    ''' </summary>
    Public Shared Sub checkBookStruct(ByVal bookName As String)
        Dim objAuxiliar As New CLS_INTERNALBOOKSTRUCT
        Try
            If Not PROCNASA.[GLOBAL].CONFIG Is Nothing AndAlso PROCNASA.[GLOBAL].CONFIG.CONN_STRING_BOOK <> String.Empty Then
                ' getInternalBookId gives 0 both when no active document has this name and when
                ' its query fails, so either case leads to createInternalBook.
                If getInternalBookId(bookName) > 0 Then
                    objAuxiliar.updateInternalBook(bookName)
                Else
                    objAuxiliar.createInternalBook(bookName)
                End If
            Else
                MessageBox.Show("Configure la conexión a la(s) base(s) de datos.", "Estructura de libro", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' TargetSite names the method where the exception was raised, which may be a called
            ' method rather than this one.
            MessageBox.Show("Ocurrió un error en el método: " & ex.TargetSite.Name & "." & vbCrLf & vbCrLf & ex.Message, "Creando estructura del libro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a new book in a fixed order: template, then a block under that template, then
    ''' controls and field registrations, then the two data tables. Each step needs the id returned
    ''' by the one before it, so a template or block insert that returns 0 or less stops the build
    ''' before anything depends on it.
    ''' </summary>
    Public Sub createInternalBook(ByVal BookName As String)
        Dim sqlINSERT As String
        Dim bookBlock As CLS_BLOQUE, idbloque As Integer, id_Documento As Integer
        Try
            If Not PROCNASA.[GLOBAL].CONFIG Is Nothing AndAlso PROCNASA.[GLOBAL].CONFIG.CONN_STRING_BOOK <> String.Empty Then
                'Creamos objeto plantila
                Dim objBook As New CLS_PLANTILLA With {
                        .DESC_DOC = BookName
                    }
                'Creamos plantilla
                id_Documento = objBook.insert()
                If id_Documento <= 0 Then
                    MessageBox.Show("No se pudo crear la plantilla para el documento.")
                    Exit Sub
                End If
                bookBlock = New CLS_BLOQUE()
                bookBlock.CVE_DOC = id_Documento
                bookBlock.DES_BLOQ = BookName
                bookBlock.INTERNO = True
                idbloque = bookBlock.insert()
                If idbloque <= 0 Then
                    MessageBox.Show("No se pudo crear el bloque para el documento.")
                    Exit Sub
                End If
                ' Runs before the tables are created; both methods it calls catch their own
                ' errors, so the CREATE TABLE batch below still runs when they fail.
                updateInternalBook(BookName, id_Documento, idbloque)
                ' Table names carry the block id, so block 12 gives INTERNAL_BOOK_DOC_12. A new
                ' book's tables start empty.
                sqlINSERT = "CREATE TABLE INTERNAL_BOOK_DOC_" & idbloque & " (" & vbCrLf & vbTab & "NOMBRE_CAMPO VARCHAR(150), NOMBRE_CLAVE VARCHAR(50), VALOR_CAMPO SQL_VARIANT)" & vbCrLf & vbTab & "CREATE TABLE INTERNAL_BOOK_DET_" & idbloque & " (REGISTRO_DET" & idbloque & " INT, NOMBRE_CAMPO VARCHAR(255), VALOR_CAMPO SQL_VARIANT)"
                ' Both CREATE TABLE statements go in one batch, and the detail table's first
                ' column also carries the id, e.g. REGISTRO_DET12 for block 12. The template and
                ' block rows inserted above are not undone if this batch fails.
                SqlHelper.ExecuteNonQuery(sqlINSERT, PROCNASA.[GLOBAL].CONFIG.CONN_STRING_BOOK)
            Else
                MessageBox.Show("Configure la conexión a la(s) base(s) de datos.", "Estructura de libro", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Ocurrió un error en el método: " & ex.TargetSite.Name & "." & vbCrLf & vbCrLf & ex.Message, "Creando estructura del libro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Fills in a freshly created book: controls for its BOOK_DOC fields first, then
    ''' INTERNAL_BOOK_BLOQUE rows for both schemas. Only createInternalBook calls this overload; an
    ''' existing book goes through the one-argument overload, which adds registrations but no
    ''' controls.
    ''' </summary>
    Private Sub updateInternalBook(ByVal bookName As String, ByVal templateId As Integer, ByVal blockId As Integer)
        insertFromConsecutivos(bookName, templateId, blockId)
        getNuevosCampos(bookName, templateId, blockId)
    End Sub

    ''' <summary>
    ''' Registers in INTERNAL_BOOK_BLOQUE the fields of the book that are not registered yet: the BOOK_DOC
    ''' fields under the template id, the BOOK_DET fields under the block id.
    ''' </summary>
    Private Sub getNuevosCampos(ByVal bookName As String, ByVal templateId As Integer, ByVal blockId As Integer)
        Dim esquemas() As String = {"BOOK_DOC", "BOOK_DET"}
        Dim claves() As Integer = {templateId, blockId}
        Try
            ' One connection serves every insert of both schemas.
            Using cn As New SqlClient.SqlConnection(PROCNASA.[GLOBAL].CONFIG.CONN_STRING_BOOK)
                cn.Open()
                For i As Integer = 0 To 1
                    ' If getEstructura returns Nothing, reading Rows throws and the catch below
                    ' reports it, so no further fields are registered.
                    For Each filEst As DataRow In getEstructura(bookName, esquemas(i)).Rows
                        ' Rows without a name or a type are skipped, the same filter
                        ' insertFromConsecutivos applies.
                        If filEst("NOMBRE_CAMPO").ToString().Trim() = String.Empty OrElse filEst("TIPO_VARIABLE").ToString().Trim() = String.Empty Then Continue For
                        ' The IF NOT EXISTS guard lets this run again without adding a second
                        ' ACTIVO row for the same key and field. The VALOR_CAMPO text from
                        ' getEstructura is stored as NOMBRE_CLAVE.
                        Using cmd As New SqlClient.SqlCommand("IF NOT EXISTS (SELECT NOMBRE_CAMPO FROM INTERNAL_BOOK_BLOQUE WHERE ESTADO = 'ACTIVO' AND COD_BLOQ = @cod AND NOMBRE_CAMPO = @campo) " &
                                                              "INSERT INTO INTERNAL_BOOK_BLOQUE (COD_BLOQ, NOMBRE_CAMPO, NOMBRE_CLAVE, TIPO_DATO, ESTADO) VALUES (@cod, @campo, @clave, @tipo, 'ACTIVO')", cn)
                            cmd.Parameters.AddWithValue("@cod", claves(i))
                            cmd.Parameters.AddWithValue("@campo", filEst("NOMBRE_CAMPO").ToString().Trim())
                            cmd.Parameters.AddWithValue("@clave", filEst("VALOR_CAMPO").ToString().Trim())
                            cmd.Parameters.AddWithValue("@tipo", filEst("TIPO_VARIABLE").ToString().Trim())
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                Next
            End Using
        Catch ex As Exception
            MessageBox.Show("Ocurrió un error en el método: " & ex.TargetSite.Name & "." & vbCrLf & vbCrLf & ex.Message, "Creando estructura del libro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Turns each BOOK_DOC field of the book into a control on template templateId, placed top to
    ''' bottom in columns.
    ''' </summary>
    Private Sub insertFromConsecutivos(ByVal bookName As String, ByVal templateId As Integer, ByVal blockId As Integer)
        Dim campo As CLS_ControlBase
        ' Each saved control moves Y down by 20, and once Y passes 220 the next control starts a
        ' new column 300 to the right. So Y runs 5, 25, ..., 205 for 11 controls, and the 12th
        ' lands at (305, 5).
        Dim X = 5, Y = 5
        ' Counts saved controls; TabIndex is four times this count, giving 0, 4, 8 and so on.
        Dim tIndex = 0
        Try
            Dim result As DataTable = getEstructura(bookName, "BOOK_DOC")
            ' A book name that getEstructura doesn't know gives an empty table, so no controls are
            ' made.
            If Not result Is Nothing AndAlso result.Rows.Count > 0 Then

                For Each filEst As DataRow In result.Rows
                    If filEst("NOMBRE_CAMPO").ToString().Trim() = String.Empty Then Continue For
                    If filEst("TIPO_VARIABLE").ToString().Trim() <> String.Empty Then
                        campo = New CLS_ControlBase()
                        ' Three fields of known books get fixed settings instead of the type
                        ' mapping below; they are numeric and never take a letter. Book and field
                        ' names are matched trimmed and upper-cased.
                        If bookName.Trim().ToUpper = "CONSECUTIVOS" AndAlso filEst("NOMBRE_CAMPO").ToString().Trim().ToUpper = "ID_REALIZADO" Then
                            With campo
                                .TipoCampo = "N"
                                .esCampoBase = "S"
                                .Obligatorio = "S"
                                .SoloLectura = "N"
                                .Longitud = 4000
                            End With
                        ElseIf bookName.Trim().ToUpper = "CONSECUTIVOS" AndAlso filEst("NOMBRE_CAMPO").ToString().Trim().ToUpper = "IDJURIS" Then
                            With campo
                                .TipoCampo = "N"
                                .esCampoBase = "S"
                                .Obligatorio = "S"
                                .SoloLectura = "N"
                                .Longitud = 1000
                            End With
                        ElseIf bookName.Trim().ToUpper = "TIPO_DOC" AndAlso filEst("NOMBRE_CAMPO").ToString().Trim().ToUpper = "ID_DOC" Then
                            With campo
                                .TipoCampo = "N"
                                .esCampoBase = "S"
                                .Longitud = 500
                            End With
                        Else
                            ' int, decimal and smallint give N, datetime and date give D, and the
                            ' character types give C; only C fields draw a letter from
                            ' conta_letra. A type outside these lists leaves TipoCampo as the new
                            ' control holds it.
                            Dim typeVar As String = filEst("TIPO_VARIABLE").ToString().Trim().ToLower()
                            Select Case typeVar
                                Case "int", "decimal", "smallint"
                                    campo.TipoCampo = "N"
                                Case "datetime", "date"
                                    campo.TipoCampo = "D"
                                Case "text", "varchar", "nvarchar", "char", "nchar", "ntext", "xml"
                                    campo.TipoCampo = "C"
                                    ' For CONSECUTIVOS, ID_TIPO_DOC (text) gets A and IDCENTRO
                                    ' (varchar) gets B, because the two int fields between them go
                                    ' through the fixed cases above.
                                    campo.Letra = Chr(65 + conta_letra)
                                    conta_letra += 1
                            End Select
                        End If
                        ' Only a field whose kind got set is placed and saved.
                        If campo.TipoCampo.Trim() <> String.Empty Then
                            campo.ID_Plantilla = templateId
                            campo.Nombre = filEst("NOMBRE_CAMPO").ToString().Trim()
                            campo.Descripcion = filEst("DESC_CAMPO").ToString().Trim()
                            campo.TabIndex = tIndex * 4
                            If Y > 220 Then
                                Y = 5
                                X += 300
                            End If
                            campo.Location = New Point(X, Y)
                            ' Letters A to H (Chr(65) to Chr(72)) cover eight text fields. The
                            ' ninth gets I, fails this string comparison and isn't saved, and
                            ' since conta_letra keeps counting, every later text field is refused
                            ' as well.
                            If campo.Letra <= "H" Then
                                Dim idCampo = campo.Insert()
                                ' Position and tab order advance only after a successful insert,
                                ' so a failed one leaves its slot to the next field.
                                If idCampo > 0 Then
                                    Y += 20
                                    tIndex += 1
                                End If
                            Else
                                MessageBox.Show("No puede agregar más de 8 combos a un control tipo bloque (Consecutivo).")
                            End If
                        End If
                        campo = Nothing
                    End If
                Next

            End If
        Catch ex As Exception
            MessageBox.Show("Ocurrió un error en el método: " & ex.TargetSite.Name & "." & vbCrLf & vbCrLf & ex.Message, "Creando estructura del libro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the hard-coded field list of one book for one schema, with columns for field name,
    ''' label, SQL type name and a key text that callers store as NOMBRE_CLAVE. An unknown book or
    ''' schema, or the BOOK_DET schema of TIPO_DOC, PERSONA_REL or CALIDAD, gives an empty table
    ''' that still has these four columns.
    ''' </summary>
    Private Function getEstructura(ByVal tableName As String, ByVal schema As String) As DataTable
        Dim estructuraDT As New DataTable
        Try
            estructuraDT.Columns.Add("NOMBRE_CAMPO", GetType(String))
            estructuraDT.Columns.Add("DESC_CAMPO", GetType(String))
            estructuraDT.Columns.Add("TIPO_VARIABLE", GetType(String))
            estructuraDT.Columns.Add("VALOR_CAMPO", GetType(String))
            ' Book and schema names are compared trimmed and upper-cased, so " consecutivos "
            ' matches CONSECUTIVOS.
            Select Case tableName.Trim().ToUpper()
                Case "CONSECUTIVOS"
                    Select Case schema.Trim().ToUpper
                        Case "BOOK_DOC"
                            estructuraDT.Rows.Add("ID_TIPO_DOC", "Tipo documento", "text", String.Empty)
                            estructuraDT.Rows.Add("ID_REALIZADO", "Realizado", "int", "Funcionalidad aún no implementada")
                            estructuraDT.Rows.Add("IDJURIS", "Id. documento", "int", "Funcionalidad aún no implementada")
                            estructuraDT.Rows.Add("IDCENTRO", "Id. centro", "varchar", "Funcionalidad aún no implementada")
                        Case "BOOK_DET"
                            estructuraDT.Rows.Add("ID_DOCTO", "Documento", "int", "Funcionalidad aún no implementada")
                            estructuraDT.Rows.Add("IDNOMBRE", "Tipo de nombre", "int", "Funcionalidad aún no implementada")
                            estructuraDT.Rows.Add("ID_NOMBRE", "Nombre", "int", "Funcionalidad aún no implementada")
                            estructuraDT.Rows.Add("IDRELACION", "Relacionado a", "int", "Funcionalidad aún no implementada")
                            estructuraDT.Rows.Add("SUBREGISTRO", "Subregistro", "int", "Funcionalidad aún no implementada")
                            estructuraDT.Rows.Add("IDCALIDAD", "Calidad", "int", "Funcionalidad aún no implementada")
                            estructuraDT.Rows.Add("ID_INV", "Investigado", "int", "Funcionalidad aún no implementada")
                            estructuraDT.Rows.Add("IDESTADO", "Estado", "int", "Funcionalidad aún no implementada")
                            estructuraDT.Rows.Add("STATUS", "Estatus", "nvarchar", String.Empty)
                    End Select
                Case "TIPO_DOC"
                    Select Case schema.Trim().ToUpper
                        Case "BOOK_DOC"
                            estructuraDT.Rows.Add("ID_TIPO_DOC", "Tipo documento", "text", String.Empty)
                            estructuraDT.Rows.Add("IDAREA", "Id. area", "int", "Funcionalidad aún no implementada")
                            estructuraDT.Rows.Add("ID_DOC", "Id. documento", "int", "Funcionalidad aún no implementada")
                            estructuraDT.Rows.Add("COLOREDO", "Color", "text", String.Empty)
                        Case "BOOK_DET"
                    End Select
                Case "PERSONA_REL"
                    Select Case schema.Trim().ToUpper
                        Case "BOOK_DOC"
                            estructuraDT.Rows.Add("PERSONA", "Persona", "text", String.Empty)
                            estructuraDT.Rows.Add("ID_PERSONA", "Id. persona", "int", "Funcionalidad aún no implementada")
                        Case "BOOK_DET"
                    End Select
                Case "CALIDAD"
                    Select Case schema.Trim().ToUpper
                        Case "BOOK_DOC"
                            estructuraDT.Rows.Add("ID_CALIDAD", "Id. Calidad", "text", String.Empty)
                            estructuraDT.Rows.Add("CALIDAD", "Calidad", "text", String.Empty)
                            estructuraDT.Rows.Add("NUMERODEMESES", "Cat. Calidad", "text", String.Empty)
                            estructuraDT.Rows.Add("NUMERODEDIAS", "Días hábiles", "int", "Funcionalidad aún no implementada")
                        Case "BOOK_DET"
                    End Select
            End Select
            Return estructuraDT
        Catch ex As Exception
            MessageBox.Show("Ocurrió un error en el método: " & ex.TargetSite.Name & "." & vbCrLf & vbCrLf & ex.Message, "Creando estructura del libro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Reached only after the catch above has shown the error, so Nothing means the table could
        ' not be built.
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks up CVE_DOC of the active DOCUMENTO row with this exact name, doubling single quotes so
    ''' the name stays one SQL literal. A name with no match, a missing connection and a failed
    ''' query all end with 0 as the result.
    ''' </summary>
    Public Shared Function getInternalBookId(ByVal bookName As String) As Integer
        Try
            If Not PROCNASA.[GLOBAL].CONFIG Is Nothing AndAlso PROCNASA.[GLOBAL].CONFIG.CONN_STRING_BOOK <> String.Empty Then
                Return CType(SqlHelper.ExecuteScalar("SELECT CVE_DOC FROM DOCUMENTO (NOLOCK) WHERE ESTADO = 'ACTIVO' AND DESC_DOC = '" & Replace(bookName, "'", "''") & "'", PROCNASA.[GLOBAL].CONFIG.CONN_STRING_BOOK), Integer)
            Else
                MessageBox.Show("Configure la conexión a la(s) base(s) de datos.", "Estructura de libro", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Ocurrió un error en el método: " & ex.TargetSite.Name & "." & vbCrLf & vbCrLf & ex.Message, "Creando estructura del libro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Extends an existing book by registering fields that getEstructura lists but
    ''' INTERNAL_BOOK_BLOQUE doesn't hold yet. The PLANTILLA row named after the book supplies both
    ''' keys: CVE_PLA for BOOK_DOC fields and TIPO_BLOQ for BOOK_DET fields. Only the first matching
    ''' row is read, and no controls or tables are made here.
    ''' </summary>
    Private Sub updateInternalBook(ByVal bookName As String)
        Dim estructuraDT As DataTable
        Dim filEst As DataRow
        Dim nuevosCampos As String = String.Empty
        Try
            Dim resultDT As DataTable
            ' The name is trimmed and its quotes doubled before it goes into the query.
            resultDT = SqlHelper.ExecuteDatatable("SELECT CVE_PLA, TIPO_BLOQ FROM [PLANTILLA] (NOLOCK) WHERE ESTADO = 'ACTIVO' AND DESC_DOC = '" & bookName.Trim().Replace("'", "''") & "'", PROCNASA.[GLOBAL].CONFIG.CONN_STRING_BOOK)
            If Not resultDT Is Nothing AndAlso resultDT.Rows.Count > 0 Then
                Dim codeDoc = resultDT.Rows(0)("CVE_PLA").ToString().Trim()
                Dim blockType = resultDT.Rows(0)("TIPO_BLOQ").ToString().Trim()
                ' Both keys must be non-blank, since they are pasted unquoted into the later
                ' queries and VALUES lists.
                If codeDoc.Trim() <> String.Empty AndAlso blockType.Trim() <> String.Empty Then
                    'Actualizmos la tabla consolidada
                    estructuraDT = getEstructura(bookName, "BOOK_DOC")
                    If Not estructuraDT Is Nothing AndAlso estructuraDT.Rows.Count > 0 Then
                        ' Existing ACTIVO registrations under the template key form the set
                        ' compared against below; if this query gives Nothing, the detail pass is
                        ' skipped too.
                        Dim internalBookBloquesDT As DataTable = SqlHelper.ExecuteDatatable("SELECT NOMBRE_CAMPO, NOMBRE_CLAVE FROM INTERNAL_BOOK_BLOQUE(NOLOCK) WHERE ESTADO = 'ACTIVO' AND COD_BLOQ = " & codeDoc & " ORDER BY 1 ASC", PROCNASA.[GLOBAL].CONFIG.CONN_STRING_BOOK)
                        If internalBookBloquesDT Is Nothing Then Exit Sub
                        For Each filEst In estructuraDT.Rows
                            If filEst("NOMBRE_CAMPO").ToString().Trim() = String.Empty Then Continue For
                            ' A field counts as new when it has a type and no existing row has
                            ' exactly its NOMBRE_CAMPO.
                            If filEst("TIPO_VARIABLE").ToString().Trim() <> String.Empty AndAlso internalBookBloquesDT.Select("NOMBRE_CAMPO = '" & filEst("NOMBRE_CAMPO").ToString().Trim() & "'", String.Empty, DataViewRowState.CurrentRows).Length = 0 Then
                                ' Collects the new fields into one VALUES list, comma-separated
                                ' after the first. With key 5 and only ID_TIPO_DOC on record,
                                ' CONSECUTIVOS adds tuples for ID_REALIZADO, IDJURIS and IDCENTRO,
                                ' each as (5,'name','key text','type').
                                nuevosCampos &= IIf(nuevosCampos.Trim() = String.Empty, "", ",") & "(" & codeDoc & ",'" & filEst("NOMBRE_CAMPO").ToString().Trim() & "','" & filEst("VALOR_CAMPO").ToString().Trim() & "','" & filEst("TIPO_VARIABLE").ToString().Trim() & "')"
                            End If
                        Next
                        If nuevosCampos.Trim <> String.Empty Then
                            ' One INSERT adds every new field; unlike getNuevosCampos, its column
                            ' list leaves out ESTADO.
                            SqlHelper.ExecuteNonQuery("INSERT INTO INTERNAL_BOOK_BLOQUE (COD_BLOQ, NOMBRE_CAMPO, NOMBRE_CLAVE, TIPO_DATO) VALUES " & nuevosCampos, PROCNASA.[GLOBAL].CONFIG.CONN_STRING_BOOK)
                        End If
                    End If
                    ' Cleared so the detail list doesn't carry the header fields over.
                    nuevosCampos = String.Empty
                    'Actualizamos la tabla detalle
                    estructuraDT = getEstructura(bookName, "BOOK_DET")
                    If Not estructuraDT Is Nothing AndAlso estructuraDT.Rows.Count > 0 Then
                        ' Same comparison for detail fields, against rows keyed by TIPO_BLOQ; a
                        ' Nothing result skips only this pass.
                        Dim internalBookDetallesDT As DataTable = SqlHelper.ExecuteDatatable("SELECT NOMBRE_CAMPO, NOMBRE_CLAVE FROM INTERNAL_BOOK_BLOQUE(NOLOCK) WHERE ESTADO = 'ACTIVO' AND COD_BLOQ = " & blockType & " ORDER BY 1 ASC", PROCNASA.[GLOBAL].CONFIG.CONN_STRING_BOOK)
                        If Not internalBookDetallesDT Is Nothing Then
                            For Each filEst In estructuraDT.Rows
                                If filEst("NOMBRE_CAMPO").ToString().Trim() <> String.Empty AndAlso filEst("TIPO_VARIABLE").ToString().Trim() <> String.Empty AndAlso internalBookDetallesDT.Select("NOMBRE_CAMPO = '" & filEst("NOMBRE_CAMPO").ToString().Trim() & "'", String.Empty, DataViewRowState.CurrentRows).Length = 0 Then
                                    nuevosCampos &= IIf(nuevosCampos.Trim = String.Empty, "", ",") & "(" & blockType & ",'" & filEst("NOMBRE_CAMPO").ToString().Trim() & "','" & filEst("VALOR_CAMPO").ToString().Trim() & "','" & filEst("TIPO_VARIABLE").ToString().Trim() & "')"
                                End If
                            Next
                            If nuevosCampos.Trim <> String.Empty Then
                                SqlHelper.ExecuteNonQuery("INSERT INTO INTERNAL_BOOK_BLOQUE (COD_BLOQ, NOMBRE_CAMPO, NOMBRE_CLAVE, TIPO_DATO) VALUES " & nuevosCampos, PROCNASA.[GLOBAL].CONFIG.CONN_STRING_BOOK)
                            End If
                        End If
                    End If
                Else
                    ' Reached when a PLANTILLA row exists but its CVE_PLA or TIPO_BLOQ is blank.
                    MessageBox.Show("No se encontró el bloque " & bookName & ". No se crearán los nuevos campos.")
                End If
            Else
                ' Reached when no active PLANTILLA row has this name.
                MessageBox.Show("No se encontró información relacionada al bloque " & bookName & ". No se crearán los nuevos campos.")
            End If
        Catch ex As Exception
            MessageBox.Show("Ocurrió un error en el método: " & ex.TargetSite.Name & "." & vbCrLf & vbCrLf & ex.Message, "Creando estructura del libro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
End Namespace
