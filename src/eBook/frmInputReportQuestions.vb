Namespace eBook
    ''' <summary>
    ''' Asks the questions of a workspace report before it runs: shows the books the report prints
    ''' (CTRL_PNLBOOKINFO), the book prompts given as arg1 and arg2 (CTRL_PNLBOOKPROMPTS) and one CTRL_SELFILTRO row
    ''' per question of the report (CTRL_FILTERS.pnlAreaTrabajo). With a SessionId the answers start from that
    ''' session's values and are stored back in it. Aceptar puts the answers into the report's query (REPORTQUERY)
    ''' and sets SELECCIONOK; Cancelar leaves SELECCIONOK False and REPORTQUERY as the report has it.
    ''' </summary>
    Public Class frmInputReportQuestions
        Inherits LORVAVEX.PROCNASA.Forms.Generic.FRM_EBook_Grl1

        Public WithEvents btnAceptar As New Button With {.Name = "btnAceptar", .Text = "&Aceptar", .Size = New Size(104, 32), .Location = New Point(696, 16)}
        Public ReadOnly CTRL_FILTERS As New CTRL_REPORTFILTERS
        Public ReadOnly CTRL_PNLBOOKPROMPTS As New CTRL_BOOKPROMPTS
        Private ReadOnly pnlLibros As New Panel With {.Name = "pnlLibros", .Dock = DockStyle.Left, .Width = 296}
        Private _CTRL_PNLBOOKINFO As CTRL_REPORTBOOKSINFO
        Private _SELECCIONOK As Boolean = False

        ''' <summary>The session whose variables keep the answers; empty for none.</summary>
        Public Property SessionId As String = String.Empty
        ''' <summary>The report's query; after Aceptar, with the answers in place of the question names.</summary>
        Public Property REPORTQUERY As String

        Public Sub New(ByVal report As CLS_Reportes, ByVal vars As DataTable)
            MyBase.New()
            REPORTQUERY = report.SentenciaSql
            Text = report.Nombre
            lblTitulo.Text = report.Nombre
            btnCancelar.Location = New Point(808, 16)
            grpBotones.Controls.Add(btnAceptar)
            grpAreaTrabajo.Controls.Add(CTRL_FILTERS)
            grpAreaTrabajo.Controls.Add(CTRL_PNLBOOKPROMPTS)
            grpAreaTrabajo.Controls.Add(pnlLibros)
            AcceptButton = btnAceptar
            ClientSize = New Size(940, Math.Min(560, Math.Max(frmFiltros.cargarFiltros(vars, CTRL_FILTERS.pnlAreaTrabajo, StaBar) * 40 + 90, 150) + 150))
        End Sub

        ''' <summary>The books the report prints, shown beside the questions.</summary>
        Public Property CTRL_PNLBOOKINFO As CTRL_REPORTBOOKSINFO
            Get
                Return _CTRL_PNLBOOKINFO
            End Get
            Set(ByVal value As CTRL_REPORTBOOKSINFO)
                _CTRL_PNLBOOKINFO = value
                pnlLibros.Controls.Clear()
                If value IsNot Nothing Then pnlLibros.Controls.Add(value)
            End Set
        End Property

        Public Property arg1 As String
            Get
                Return CTRL_PNLBOOKPROMPTS.txtPrompt1.Text
            End Get
            Set(ByVal value As String)
                CTRL_PNLBOOKPROMPTS.txtPrompt1.Text = value
            End Set
        End Property

        Public Property arg2 As String
            Get
                Return CTRL_PNLBOOKPROMPTS.txtPrompt2.Text
            End Get
            Set(ByVal value As String)
                CTRL_PNLBOOKPROMPTS.txtPrompt2.Text = value
            End Set
        End Property

        Public ReadOnly Property SELECCIONOK As Boolean
            Get
                Return _SELECCIONOK
            End Get
        End Property

        Private Sub frmInputReportQuestions_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            If String.IsNullOrEmpty(SessionId) Then Return
            Dim sesion As New CLS_SESS_VARS(SessionId)
            Dim encontrado As Boolean
            For Each fila As CTRL_SELFILTRO In CTRL_FILTERS.pnlAreaTrabajo.Controls
                Dim valor As String = sesion.getVar(fila.nomFiltro, encontrado)
                If encontrado Then
                    fila.txtFiltro.Text = valor
                    If IsDate(valor) Then fila.dtpFiltro.Value = CDate(valor)
                End If
            Next
        End Sub

        ''' <summary>Puts each answer in place of its question name, as CLS_WORKSPACE.refresh does.</summary>
        Private Sub btnAceptar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAceptar.Click
            Dim consulta As String = Replace(REPORTQUERY, "?", "'")
            Dim sesion As CLS_SESS_VARS = If(String.IsNullOrEmpty(SessionId), Nothing, New CLS_SESS_VARS(SessionId))
            For Each fila As CTRL_SELFILTRO In CTRL_FILTERS.pnlAreaTrabajo.Controls
                Dim valor As String = If(fila.tipoCampo = "DATE" OrElse fila.tipoCampo = "TIME", fila.dtpFiltro.Value.ToShortDateString, fila.txtFiltro.Text.Trim)
                If {"DATE", "TIME", "NUMERIC", "INTEGER"}.Contains(fila.tipoCampo) Then
                    consulta = Replace(consulta, fila.nomFiltro.Trim.ToUpper, "'" & valor.Replace("'", "''") & "'", 1, -1, CompareMethod.Binary)
                Else
                    consulta = Replace(consulta, fila.nomFiltro.Trim.ToUpper, valor.Replace("'", "''"), 1, -1, CompareMethod.Binary)
                End If
                If sesion IsNot Nothing Then sesion.putVar(fila.nomFiltro, valor)
            Next
            REPORTQUERY = consulta
            _SELECCIONOK = True
            Close()
        End Sub
    End Class

    ''' <summary>The question rows of frmInputReportQuestions: pnlAreaTrabajo holds only CTRL_SELFILTRO rows.</summary>
    Public Class CTRL_REPORTFILTERS
        Inherits UserControl

        Public ReadOnly pnlAreaTrabajo As New Panel With {.Name = "pnlAreaTrabajo", .Dock = DockStyle.Fill, .AutoScroll = True}

        Public Sub New()
            Dock = DockStyle.Fill
            Controls.Add(pnlAreaTrabajo)
        End Sub
    End Class

    ''' <summary>The book prompts of frmInputReportQuestions (branch and schema of the detail books), read-only.</summary>
    Public Class CTRL_BOOKPROMPTS
        Inherits UserControl

        Public ReadOnly txtPrompt1 As New TextBox With {.Name = "txtPrompt1", .ReadOnly = True, .Location = New Point(96, 8), .Width = 120}
        Public ReadOnly txtPrompt2 As New TextBox With {.Name = "txtPrompt2", .ReadOnly = True, .Location = New Point(328, 8), .Width = 120}

        Public Sub New()
            Dock = DockStyle.Top
            Height = 36
            Controls.Add(New Label With {.Text = "Sucursal", .Location = New Point(16, 11), .Width = 76})
            Controls.Add(txtPrompt1)
            Controls.Add(New Label With {.Text = "Esquema", .Location = New Point(248, 11), .Width = 76})
            Controls.Add(txtPrompt2)
        End Sub

        ''' <summary>The prompts as the report ran with them: "branch schema", empty when none was given.</summary>
        Public ReadOnly Property PROMPTSSELECTED As String
            Get
                Return (txtPrompt1.Text.Trim & " " & txtPrompt2.Text.Trim).Trim
            End Get
        End Property
    End Class
End Namespace
