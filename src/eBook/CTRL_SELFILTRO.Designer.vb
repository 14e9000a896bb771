Namespace eBook
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CTRL_SELFILTRO
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtNomCampo As System.Windows.Forms.TextBox
    Friend WithEvents txtOperador As System.Windows.Forms.ComboBox
    Public WithEvents txtFiltro As System.Windows.Forms.TextBox
    Public WithEvents dtpFiltro As System.Windows.Forms.DateTimePicker
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dtpFiltro = New System.Windows.Forms.DateTimePicker
        Me.txtFiltro = New System.Windows.Forms.TextBox
        Me.txtNomCampo = New System.Windows.Forms.TextBox
        Me.txtOperador = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'dtpFiltro
        '
        Me.dtpFiltro.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFiltro.Location = New System.Drawing.Point(360, 8)
        Me.dtpFiltro.Name = "dtpFiltro"
        Me.dtpFiltro.Size = New System.Drawing.Size(184, 20)
        Me.dtpFiltro.TabIndex = 2
        '
        'txtFiltro
        '
        Me.txtFiltro.Location = New System.Drawing.Point(360, 8)
        Me.txtFiltro.Name = "txtFiltro"
        Me.txtFiltro.Size = New System.Drawing.Size(184, 20)
        Me.txtFiltro.TabIndex = 2
        '
        'txtNomCampo
        '
        Me.txtNomCampo.Location = New System.Drawing.Point(8, 8)
        Me.txtNomCampo.Name = "txtNomCampo"
        Me.txtNomCampo.ReadOnly = True
        Me.txtNomCampo.Size = New System.Drawing.Size(216, 20)
        Me.txtNomCampo.TabIndex = 1
        Me.txtNomCampo.TabStop = False
        Me.txtNomCampo.Text = "txtNomCampo"
        Me.txtNomCampo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtOperador
        '
        Me.txtOperador.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtOperador.Location = New System.Drawing.Point(232, 8)
        Me.txtOperador.Name = "txtOperador"
        Me.txtOperador.Size = New System.Drawing.Size(120, 21)
        Me.txtOperador.TabIndex = 6
        '
        'CTRL_SELFILTRO
        '
        Me.Controls.Add(Me.txtOperador)
        Me.Controls.Add(Me.txtNomCampo)
        Me.Controls.Add(Me.dtpFiltro)
        Me.Controls.Add(Me.txtFiltro)
        Me.Name = "CTRL_SELFILTRO"
        Me.Size = New System.Drawing.Size(552, 40)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
