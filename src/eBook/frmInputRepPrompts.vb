Namespace eBook.Wizards
    ''' <summary>
    ''' The dialog that asks a report's prompts: CLS_CONFIGIMPORTEXCEL.loadReportConfig(pnlAreaTrabajo) puts one
    ''' CTRL_PARTBOOK per prompt on it, and the row in focus writes its hint in panel 1 of dtpckFromto.
    ''' </summary>
    Public Class frmInputRepPrompts
        Inherits Form

        Public pnlAreaTrabajo As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True}
        Public dtpckFromto As New StatusBar With {.ShowPanels = True}
        Public btnAceptar As New Button With {.Text = "&Aceptar", .DialogResult = DialogResult.OK, .Dock = DockStyle.Right}
        Public btnCancelar As New Button With {.Text = "&Cancelar", .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Right}

        Public Sub New()
            Dim pnlBotones As New Panel With {.Dock = DockStyle.Bottom, .Height = 32}
            pnlBotones.Controls.AddRange({btnAceptar, btnCancelar})
            dtpckFromto.Panels.AddRange({New StatusBarPanel With {.AutoSize = StatusBarPanelAutoSize.Contents},
                                         New StatusBarPanel With {.AutoSize = StatusBarPanelAutoSize.Spring}})
            Controls.AddRange({pnlAreaTrabajo, pnlBotones, dtpckFromto})
            AcceptButton = btnAceptar
            CancelButton = btnCancelar
            ClientSize = New Size(360, 240)
            StartPosition = FormStartPosition.CenterScreen
        End Sub
    End Class
End Namespace
