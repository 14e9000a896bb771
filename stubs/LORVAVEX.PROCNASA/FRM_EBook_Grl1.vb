' Stand-in for the maker's base dialog LORVAVEX.PROCNASA.Forms.Generic.FRM_EBook_Grl1, which can't be had
' here: a plain Form with the title, work area, button bar and status bar that its subclasses use.
Namespace LORVAVEX.PROCNASA.Forms.Generic
    Public Class FRM_EBook_Grl1
        Inherits Form

        Public WithEvents lblTitulo As New Label With {.Dock = DockStyle.Top, .Height = 30, .Font = New Font("Arial", 12, FontStyle.Bold)}
        Public WithEvents pnlPantalla As New Panel With {.Dock = DockStyle.Fill}
        Public WithEvents grpAreaTrabajo As New GroupBox With {.Dock = DockStyle.Fill}
        Public WithEvents grpBotones As New GroupBox With {.Dock = DockStyle.Bottom, .Height = 56}
        Public WithEvents btnCancelar As New Button With {.Text = "&Cancelar", .Size = New Size(104, 32), .DialogResult = DialogResult.Cancel}
        Public WithEvents StaBar As New StatusBar With {.ShowPanels = True}
        Public StbpnlMensaje As New StatusBarPanel With {.AutoSize = StatusBarPanelAutoSize.Spring}
        Public StbpnlEstatus As New StatusBarPanel

        Public Sub New()
            StaBar.Panels.AddRange({StbpnlMensaje, StbpnlEstatus})
            grpBotones.Controls.Add(btnCancelar)
            pnlPantalla.Controls.Add(grpAreaTrabajo)
            pnlPantalla.Controls.Add(grpBotones)
            pnlPantalla.Controls.Add(lblTitulo)
            Controls.Add(pnlPantalla)
            Controls.Add(StaBar)
            CancelButton = btnCancelar
            StartPosition = FormStartPosition.CenterScreen
        End Sub
    End Class
End Namespace
