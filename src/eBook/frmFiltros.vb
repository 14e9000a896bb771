Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook
    ''' <summary>
    ''' Asks the values of a report's or workspace's filters: one CTRL_SELFILTRO row in pnlAreaTrabajo per row of
    ''' the table it is given (columns as CLS_ReportQuestionInfo.FieldsNames names them). Aceptar sets SeleccionOK
    ''' and closes; Cancelar closes with SeleccionOK False. The caller reads the values from the rows.
    ''' </summary>
    Public Class frmFiltros
        Inherits LORVAVEX.PROCNASA.Forms.Generic.FRM_EBook_Grl1

        Public WithEvents btnAceptar As New Button With {.Name = "btnAceptar", .Text = "&Aceptar", .Size = New Size(104, 32), .Location = New Point(392, 16)}
        Public ReadOnly pnlAreaTrabajo As New Panel With {.Name = "pnlAreaTrabajo", .Dock = DockStyle.Fill, .AutoScroll = True}
        Private _SeleccionOK As Boolean = False

        Public Sub New(ByVal dt As DataTable)
            MyBase.New()
            Text = "Filtros"
            lblTitulo.Text = "Valores de los filtros"
            btnCancelar.Location = New Point(504, 16)
            grpBotones.Controls.Add(btnAceptar)
            grpAreaTrabajo.Controls.Add(pnlAreaTrabajo)
            AcceptButton = btnAceptar
            ClientSize = New Size(640, Math.Min(480, cargarFiltros(dt, pnlAreaTrabajo, StaBar) * 40 + 170))
        End Sub

        Public ReadOnly Property SeleccionOK As Boolean
            Get
                Return _SeleccionOK
            End Get
        End Property

        Private Sub btnAceptar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAceptar.Click
            _SeleccionOK = True
            Close()
        End Sub

        ''' <summary>
        ''' Adds one CTRL_SELFILTRO row to pnl per row of dt (filter name, caption, operator, type, help table and
        ''' field, prefilled with the default value) and returns how many were added. The date types that the
        ''' callers read from the date picker (DATE, TIME, F, DTP) show the picker.
        ''' </summary>
        Friend Shared Function cargarFiltros(ByVal dt As DataTable, ByVal pnl As Panel, ByVal stabar As StatusBar) As Integer
            If dt Is Nothing Then Return 0
            Dim campo = Function(r As DataRow, col As String) If(r.Table.Columns.Contains(col), r(col).ToString.Trim, String.Empty)
            For Each r As DataRow In dt.Rows
                With New CTRL_SELFILTRO(pnl, campo(r, CLS_ReportQuestionInfo.FieldsNames.FilterNAme), campo(r, CLS_ReportQuestionInfo.FieldsNames.Description),
                                        campo(r, CLS_ReportQuestionInfo.FieldsNames.[Operator]), campo(r, CLS_ReportQuestionInfo.FieldsNames.FieldType),
                                        campo(r, CLS_ReportQuestionInfo.FieldsNames.FieldTable), campo(r, CLS_ReportQuestionInfo.FieldsNames.FieldName), stabar)
                    .txtFiltro.Text = campo(r, CLS_ReportQuestionInfo.FieldsNames.DefaultValue)
                    .addControl()
                    If {"DATE", "TIME", "F", "DTP"}.Contains(.tipoCampo.ToUpper) Then
                        .dtpFiltro.Visible = True
                        .txtFiltro.Visible = False
                    End If
                End With
            Next
            Return dt.Rows.Count
        End Function
    End Class
End Namespace
