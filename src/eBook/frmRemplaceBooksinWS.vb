Namespace eBook
    ''' <summary>
    ''' Lets the user replace the books (tables) of a workspace query: one CTRL_SELFILTRO row per header or detail
    ''' table (TAB_ENC, TAB_DET columns of the table it is given) that the query names, prefilled with that name;
    ''' F4 lists the book tables of BLOQUES_AREAS. Aceptar gives the query with each name replaced by the value
    ''' typed (QueryResult; whole names only, any case) and sets SeleccionOk; Cancelar leaves SeleccionOk False.
    ''' </summary>
    Public Class frmRemplaceBooksinWS
        Inherits LORVAVEX.PROCNASA.Forms.Generic.FRM_EBook_Grl1

        Public WithEvents btnAceptar As New Button With {.Name = "btnAceptar", .Text = "&Aceptar", .Size = New Size(104, 32), .Location = New Point(392, 16)}
        Public ReadOnly pnlAreaTrabajo As New Panel With {.Name = "pnlAreaTrabajo", .Dock = DockStyle.Fill, .AutoScroll = True}
        Public ReadOnly txtCadena As New TextBox With {.Name = "txtCadena", .Dock = DockStyle.Top, .ReadOnly = True, .Multiline = True, .Height = 40, .ScrollBars = ScrollBars.Vertical}
        Private ReadOnly _query As String
        Private _SeleccionOk As Boolean = False
        Private _QueryResult As String = String.Empty

        Public Sub New(ByVal query As String, ByVal chain As String, ByVal dt As DataTable)
            MyBase.New()
            _query = query
            Text = "Reemplazar libros"
            lblTitulo.Text = "Libros del área de trabajo"
            txtCadena.Text = chain
            btnCancelar.Location = New Point(504, 16)
            grpBotones.Controls.Add(btnAceptar)
            grpAreaTrabajo.Controls.Add(pnlAreaTrabajo)
            grpAreaTrabajo.Controls.Add(txtCadena)
            AcceptButton = btnAceptar
            Dim libros As New List(Of String)
            If dt IsNot Nothing AndAlso query IsNot Nothing Then
                For Each r As DataRow In dt.Rows
                    For Each col As String In {"TAB_ENC", "TAB_DET"}
                        If dt.Columns.Contains(col) AndAlso r(col).ToString.Trim <> String.Empty AndAlso Not libros.Contains(r(col).ToString.Trim) AndAlso InStr(query, r(col).ToString.Trim, CompareMethod.Text) > 0 Then
                            libros.Add(r(col).ToString.Trim)
                            With New CTRL_SELFILTRO(pnlAreaTrabajo, r(col).ToString.Trim, r(col).ToString.Trim, "=", "TX", "BLOQUES_AREAS", col, StaBar)
                                .txtFiltro.Text = r(col).ToString.Trim
                                .addControl()
                            End With
                        End If
                    Next
                Next
            End If
            ClientSize = New Size(640, Math.Min(480, libros.Count * 40 + 210))
        End Sub

        Public ReadOnly Property SeleccionOk As Boolean
            Get
                Return _SeleccionOk
            End Get
        End Property

        Public ReadOnly Property QueryResult As String
            Get
                Return _QueryResult
            End Get
        End Property

        Private Sub btnAceptar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAceptar.Click
            _QueryResult = _query
            For Each fila As CTRL_SELFILTRO In pnlAreaTrabajo.Controls
                If fila.txtFiltro.Text.Trim <> String.Empty Then
                    _QueryResult = System.Text.RegularExpressions.Regex.Replace(_QueryResult, "\b" & System.Text.RegularExpressions.Regex.Escape(fila.nomFiltro) & "\b", fila.txtFiltro.Text.Trim.Replace("$", "$$"), System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                End If
            Next
            _SeleccionOk = True
            Close()
        End Sub
    End Class
End Namespace
