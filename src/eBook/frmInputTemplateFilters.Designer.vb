Namespace eBook
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInputTemplateFilters
	Inherits LORVAVEX.PROCNASA.Forms.Generic.FRM_EBook_Grl1

	'Requerido por el Diseñador de Windows Forms
	Private components As System.ComponentModel.IContainer

	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If components IsNot Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	Friend WithEvents pnlPanel As Panel
    Friend WithEvents btnAplicar As Button

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmInputTemplateFilters))
        Me.pnlPanel = New System.Windows.Forms.Panel()
        Me.btnAplicar = New System.Windows.Forms.Button()
        Me.pnlPantalla.SuspendLayout()
        CType(Me.StbpnlMensaje, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpBotones.SuspendLayout()
        Me.grpAreaTrabajo.SuspendLayout()
        CType(Me.StbpnlEstatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTitulo
        '
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(648, 30)
        Me.lblTitulo.Text = "Filtros para exportar registros de una entidad de datos"
        '
        'btnCancelar
        '
        Me.btnCancelar.Location = New System.Drawing.Point(538, 16)
        Me.btnCancelar.Name = "btnCancelar"
        '
        'StaBar
        '
        Me.StaBar.Location = New System.Drawing.Point(0, 292)
        Me.StaBar.Name = "StaBar"
        Me.StaBar.Size = New System.Drawing.Size(664, 24)
        '
        'pnlPantalla
        '
        Me.pnlPantalla.Name = "pnlPantalla"
        Me.pnlPantalla.Size = New System.Drawing.Size(650, 284)
        '
        'StbpnlMensaje
        '
        Me.StbpnlMensaje.Width = 498
        '
        'grpBotones
        '
        Me.grpBotones.Controls.Add(Me.btnAplicar)
        Me.grpBotones.Location = New System.Drawing.Point(0, 228)
        Me.grpBotones.Name = "grpBotones"
        Me.grpBotones.Size = New System.Drawing.Size(650, 56)
        Me.grpBotones.Controls.SetChildIndex(Me.btnAplicar, 0)
        Me.grpBotones.Controls.SetChildIndex(Me.btnCancelar, 0)
        '
        'grpAreaTrabajo
        '
        Me.grpAreaTrabajo.Controls.Add(Me.pnlPanel)
        Me.grpAreaTrabajo.Name = "grpAreaTrabajo"
        Me.grpAreaTrabajo.Size = New System.Drawing.Size(650, 196)
        '
        'pnlPanel
        '
        Me.pnlPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPanel.Location = New System.Drawing.Point(3, 16)
        Me.pnlPanel.Name = "pnlPanel"
        Me.pnlPanel.Size = New System.Drawing.Size(644, 177)
        Me.pnlPanel.TabIndex = 0
        '
        'btnAplicar
        '
        Me.btnAplicar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAplicar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAplicar.Image = CType(resources.GetObject("btnAplicar.Image"), System.Drawing.Image)
        Me.btnAplicar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAplicar.Location = New System.Drawing.Point(426, 16)
        Me.btnAplicar.Name = "btnAplicar"
        Me.btnAplicar.Size = New System.Drawing.Size(104, 32)
        Me.btnAplicar.TabIndex = 1
        Me.btnAplicar.Text = "&Aplicar"
        '
        'frmInputTemplateFilters
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(664, 316)
        Me.Name = "frmInputTemplateFilters"
        Me.pnlPantalla.ResumeLayout(False)
        CType(Me.StbpnlMensaje, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBotones.ResumeLayout(False)
        Me.grpAreaTrabajo.ResumeLayout(False)
        CType(Me.StbpnlEstatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
