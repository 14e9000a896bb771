Namespace eBook
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCopiarTablero
    Inherits LORVAVEX.PROCNASA.Forms.Generic.FRM_EBook_Grl1

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents LblNombreTablero As System.Windows.Forms.Label
    Friend WithEvents LblNombreConfiguracionTablero As System.Windows.Forms.Label
    Friend WithEvents TxtNombreConfiguracionTablero As System.Windows.Forms.TextBox
    Friend WithEvents BtnCopiarTablero As System.Windows.Forms.Button
    Friend WithEvents TxtNombreTablero As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCopiarTablero))
        Me.LblNombreTablero = New System.Windows.Forms.Label
        Me.LblNombreConfiguracionTablero = New System.Windows.Forms.Label
        Me.TxtNombreConfiguracionTablero = New System.Windows.Forms.TextBox
        Me.TxtNombreTablero = New System.Windows.Forms.TextBox
        Me.BtnCopiarTablero = New System.Windows.Forms.Button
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
        Me.lblTitulo.Size = New System.Drawing.Size(432, 30)
        Me.lblTitulo.Text = "Copiar Tablero"
        '
        'btnCancelar
        '
        Me.btnCancelar.Location = New System.Drawing.Point(322, 16)
        Me.btnCancelar.Name = "btnCancelar"
        '
        'StaBar
        '
        Me.StaBar.Location = New System.Drawing.Point(0, 228)
        Me.StaBar.Name = "StaBar"
        Me.StaBar.Size = New System.Drawing.Size(448, 24)
        '
        'pnlPantalla
        '
        Me.pnlPantalla.Name = "pnlPantalla"
        Me.pnlPantalla.Size = New System.Drawing.Size(434, 220)
        '
        'StbpnlMensaje
        '
        Me.StbpnlMensaje.Width = 282
        '
        'grpBotones
        '
        Me.grpBotones.Controls.Add(Me.BtnCopiarTablero)
        Me.grpBotones.Location = New System.Drawing.Point(0, 164)
        Me.grpBotones.Name = "grpBotones"
        Me.grpBotones.Size = New System.Drawing.Size(434, 56)
        Me.grpBotones.Controls.SetChildIndex(Me.BtnCopiarTablero, 0)
        Me.grpBotones.Controls.SetChildIndex(Me.btnCancelar, 0)
        '
        'grpAreaTrabajo
        '
        Me.grpAreaTrabajo.Controls.Add(Me.TxtNombreTablero)
        Me.grpAreaTrabajo.Controls.Add(Me.TxtNombreConfiguracionTablero)
        Me.grpAreaTrabajo.Controls.Add(Me.LblNombreConfiguracionTablero)
        Me.grpAreaTrabajo.Controls.Add(Me.LblNombreTablero)
        Me.grpAreaTrabajo.Name = "grpAreaTrabajo"
        Me.grpAreaTrabajo.Size = New System.Drawing.Size(434, 132)
        '
        'LblNombreTablero
        '
        Me.LblNombreTablero.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblNombreTablero.Location = New System.Drawing.Point(24, 64)
        Me.LblNombreTablero.Name = "LblNombreTablero"
        Me.LblNombreTablero.Size = New System.Drawing.Size(152, 16)
        Me.LblNombreTablero.TabIndex = 0
        Me.LblNombreTablero.Text = "Nombre Tablero"
        '
        'LblNombreConfiguracionTablero
        '
        Me.LblNombreConfiguracionTablero.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblNombreConfiguracionTablero.Location = New System.Drawing.Point(24, 32)
        Me.LblNombreConfiguracionTablero.Name = "LblNombreConfiguracionTablero"
        Me.LblNombreConfiguracionTablero.Size = New System.Drawing.Size(152, 16)
        Me.LblNombreConfiguracionTablero.TabIndex = 1
        Me.LblNombreConfiguracionTablero.Text = "Archivo de Configuración"
        '
        'TxtNombreConfiguracionTablero
        '
        Me.TxtNombreConfiguracionTablero.Location = New System.Drawing.Point(176, 32)
        Me.TxtNombreConfiguracionTablero.MaxLength = 20
        Me.TxtNombreConfiguracionTablero.Name = "TxtNombreConfiguracionTablero"
        Me.TxtNombreConfiguracionTablero.Size = New System.Drawing.Size(216, 20)
        Me.TxtNombreConfiguracionTablero.TabIndex = 2
        Me.TxtNombreConfiguracionTablero.Text = String.Empty
        '
        'TxtNombreTablero
        '
        Me.TxtNombreTablero.Location = New System.Drawing.Point(176, 64)
        Me.TxtNombreTablero.MaxLength = 50
        Me.TxtNombreTablero.Name = "TxtNombreTablero"
        Me.TxtNombreTablero.Size = New System.Drawing.Size(216, 20)
        Me.TxtNombreTablero.TabIndex = 3
        Me.TxtNombreTablero.Text = String.Empty
        '
        'BtnCopiarTablero
        '
        Me.BtnCopiarTablero.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnCopiarTablero.Image = CType(resources.GetObject("BtnCopiarTablero.Image"), System.Drawing.Image)
        Me.BtnCopiarTablero.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnCopiarTablero.Location = New System.Drawing.Point(208, 16)
        Me.BtnCopiarTablero.Name = "BtnCopiarTablero"
        Me.BtnCopiarTablero.Size = New System.Drawing.Size(104, 32)
        Me.BtnCopiarTablero.TabIndex = 1
        Me.BtnCopiarTablero.Text = "&Aceptar"
        '
        'frmCopiarTablero
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(448, 252)
        Me.Name = "frmCopiarTablero"
        Me.pnlPantalla.ResumeLayout(False)
        CType(Me.StbpnlMensaje, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBotones.ResumeLayout(False)
        Me.grpAreaTrabajo.ResumeLayout(False)
        CType(Me.StbpnlEstatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
