' A user control that turns a report filter string into a table of books and shows each book's
' detail description. The constructor stores the filter string and host panel and builds a
' four-column table. addControl splits the string on "AND". A LIBR operand adds one row flagged
' True, shown in Label5. A NUMERADO EN operand is split on " OR " into rows flagged False,
' appended to TextBox2. The control then adds itself to the panel. UpdateBooks swaps in the table
' given through MODBOOKS and redraws both displays from each row's flag.
Imports DevExpress.XtraEditors

Namespace eBook
Public Class CTRL_REPORTBOOKSINFO
    Inherits System.Windows.Forms.UserControl

#Region "Variables Locales"

    '/////////////////////////////////
    '/////////////////////////////////
    Private _ReportChain As String = String.Empty 'Cadena utilizada para agrupar los reportes
    '/////////////////////////////////
    '/////////////////////////////////
    'Listado de Libros
    Private _Books As DataTable
    '/////////////////////////////////
    Private _ModBooks As DataTable
    Private _pnlContainer As Panel
    '/////////////////////////////////

#End Region

#Region "Constructor de la clase"

    ''' <summary>
    ''' The panel is kept only so addControl can place this control in it; an empty ReportChain
    ''' means addControl adds no rows.
    ''' </summary>
    Public Sub New(ByVal ReportChain As String, ByVal pnlContainer As Panel)
        MyBase.New()

        'Llamada requerida por el diseñador de Windows Form.
        InitializeComponent()

        'Agrega cualquier inicialización después de la llamada a InitializeComponent()

        '/////////////////////////////////
        _ReportChain = ReportChain
        _pnlContainer = pnlContainer
        '/////////////////////////////////
        _Books = New DataTable
        _Books.Columns.Add("Cod_Libr", GetType(System.Int32))
        _Books.Columns.Add("Des_Libr", GetType(System.String))
        ' The CLS_BLOQUE instance itself is stored so UpdateBooks can ask it for its description
        ' again without rebuilding it from the code.
        _Books.Columns.Add("Class_Book", GetType(CLS_BLOQUE))
        ' Chooses which display a row feeds: True for the LIBR book (Label5), False for the
        ' NUMERADO EN books (TextBox2).
        _Books.Columns.Add("ForDeleted", GetType(System.Boolean))
        '/////////////////////////////////

    End Sub

#End Region

#Region "Propiedades"

    'Propiedad que establece el token del reporte
    Public Property REPORTCHAIN() As String
        Get
            Return _ReportChain
        End Get
        Set(ByVal Value As String)
            _ReportChain = Value
        End Set
    End Property

    'Propiedad que devuelve el listado completo de Libros agregados
    Public ReadOnly Property BOOKS() As DataTable
        Get
            Return _Books
        End Get
    End Property

    Public WriteOnly Property MODBOOKS() As DataTable
        Set(ByVal Value As DataTable)
            ' A copy is stored, so later edits to the caller's table do not show until MODBOOKS is
            ' set again and UpdateBooks runs.
            _ModBooks = Value.Copy
        End Set
    End Property

#End Region

#Region "Funciones Publicas"

    Public Sub addControl()

        Try
            Me.Cursor = Cursors.WaitCursor


            ' Only the list box text is reset; _Books is not cleared, so calling addControl again
            ' appends another set of rows.
            TextBox2.Text = String.Empty

            If _ReportChain <> String.Empty Then

                Dim Operands As String()
                Dim Operand As String
                Dim NumModel As Integer = 0
                Dim NumDetail As Integer = 0
                Dim NumOperands As Integer = 0
                Dim S_Operands As String()

                Dim oDetail As CLS_BLOQUE

                'Visualizacion de la cadena de sintaxis para el filtrado de Libros
                '-----------------------------------------------------------------
                Operands = Split(_ReportChain, "AND", , CompareMethod.Binary)
                If Operands.Length > 0 Then
                    For Each Operand In Operands
                        If Operand IsNot Nothing Then
                            If Operand.Trim <> String.Empty Then
                                ' Example: "LIBR 12 AND NUMERADO EN 3 OR 5" gives the first
                                ' operand "LIBR 12 ", where Mid from position 6 is "12 ", so the
                                ' book code is 12.
                                If InStr(Operand.Trim, "LIBR") > 0 AndAlso Operand.Length > 5 AndAlso Mid(Operand, 6).Trim <> String.Empty AndAlso IsNumeric(Mid(Operand, 6)) Then
                                    NumModel = CInt(Mid(Operand.Trim, 6))
                                    oDetail = New CLS_BLOQUE(NumModel)

                                    'Asignando el ID del Listado de Detalle al control
                                    Label5.Text = oDetail.getDetailDescription

                                    Dim dr As DataRow = _Books.NewRow
                                    dr.Item("Cod_Libr") = NumModel
                                    dr.Item("Class_Book") = oDetail
                                    dr.Item("Des_Libr") = oDetail.DES_BLOQ
                                    dr.Item("ForDeleted") = True
                                    _Books.Rows.Add(dr)

                                ElseIf InStr(Operand.Trim, "NUMERADO EN") > 0 AndAlso Operand.Length > 5 AndAlso Mid(Operand, 6).Trim <> String.Empty Then
                                    ' The offset 11 is the length of "NUMERADO EN", so Mid starts
                                    ' right after the keyword; for " NUMERADO EN 3 OR 5" it yields
                                    ' " 3 OR 5", split into " 3" and "5", giving codes 3 and 5.
                                    S_Operands = Split(Mid(Operand, InStr(Operand, "NUMERADO EN") + 11), " OR ")

                                    If S_Operands.Length > 0 Then
                                        For Each Str_Operand As String In S_Operands
                                            If Str_Operand IsNot Nothing Then

                                                If Str_Operand.Trim <> String.Empty AndAlso IsNumeric(Str_Operand) Then
                                                    NumModel = CInt(Str_Operand)
                                                    oDetail = New CLS_BLOQUE(NumModel)

                                                    'Asignando el ID del Listado de Detalle al control()
                                                    TextBox2.Text &= oDetail.getDetailDescription & ControlChars.NewLine

                                                    Dim dr As DataRow = _Books.NewRow
                                                    dr.Item("Cod_Libr") = NumModel
                                                    dr.Item("Class_Book") = oDetail
                                                    dr.Item("Des_Libr") = oDetail.DES_BLOQ
                                                    dr.Item("ForDeleted") = False
                                                    _Books.Rows.Add(dr)

                                                End If

                                            End If
                                        Next

                                    End If

                                End If
                            End If

                        End If

                    Next
                End If
            End If

            'Agrega control Report Info al formulario
            '----------------------------------------
            _pnlContainer.Controls.Add(Me)

        Catch ex As Exception
            ' An exception anywhere in the parsing skips the Controls.Add above, so the control is
            ' not placed in the panel.
            MessageBox.Show("Problemas al agregar libros a reportados." & ex.TargetSite.Name & " : " & ex.Message, "Aviso", _
            MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on success or failure so the wait cursor never stays set.
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Public Sub UpdateBooks()

        Dim i As Integer
        Dim drs As DataRow()
        Dim dr As DataRow

        Try
            TextBox2.Text = String.Empty
            Label5.Text = String.Empty

            If _ModBooks IsNot Nothing Then
                ' Rows built by addControl are replaced, not merged; if MODBOOKS was never set,
                ' the current table is redrawn as is.
                _Books = _ModBooks.Copy
            End If

            'Actualizar Detalles de Libros
            '=============================
            drs = _Books.Select(String.Empty, String.Empty, DataViewRowState.CurrentRows)
            ' An empty filter and sort with CurrentRows returns every non-deleted row in table
            ' order.
            For i = 0 To drs.Length - 1
                dr = drs(i)
                If dr.Item("Class_Book") IsNot Nothing Then

                    ' Mirrors addControl's placement: flagged rows overwrite Label5, so the last
                    ' one wins, while the others are appended one per line to TextBox2.
                    If dr("ForDeleted") = True Then

                        Label5.Text = CType(dr.Item("Class_Book"), CLS_BLOQUE).getDetailDescription

                    Else

                        TextBox2.Text &= CType(dr.Item("Class_Book"), CLS_BLOQUE).getDetailDescription & ControlChars.NewLine

                    End If

                End If
            Next

        Catch ex As Exception
            MessageBox.Show("Problemas al agregar libros a reportados." & ex.TargetSite.Name & " : " & ex.Message, "Aviso", _
            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region

End Class
End Namespace
