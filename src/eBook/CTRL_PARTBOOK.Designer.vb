Namespace eBook
Partial Class CTRL_PARTBOOK
    Inherits System.Windows.Forms.UserControl

    Private components As System.ComponentModel.IContainer
    Friend WithEvents lblPrompt As System.Windows.Forms.Label
    Friend WithEvents txtSeleccion As System.Windows.Forms.TextBox
    Friend WithEvents chkPreguntar As System.Windows.Forms.CheckBox

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Me.components Is Nothing) Then
                Me.components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblPrompt = New System.Windows.Forms.Label
        Me.txtSeleccion = New System.Windows.Forms.TextBox
        Me.chkPreguntar = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'lblPrompt
        '
        Me.lblPrompt.Font = New System.Drawing.Font(n.a(396839717), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrompt.Location = New System.Drawing.Point(8, 8)
        Me.lblPrompt.Name = n.a(396839103)
        Me.lblPrompt.Size = New System.Drawing.Size(136, 16)
        Me.lblPrompt.TabIndex = 0
        Me.lblPrompt.Text = n.a(396839087)
        '
        'txtSeleccion
        '
        Me.txtSeleccion.Location = New System.Drawing.Point(152, 8)
        Me.txtSeleccion.Name = n.a(396839066)
        Me.txtSeleccion.Size = New System.Drawing.Size(176, 20)
        Me.txtSeleccion.TabIndex = 1
        Me.txtSeleccion.Text = String.Empty
        Me.txtSeleccion.Visible = False
        '
        'chkPreguntar
        '
        Me.chkPreguntar.Font = New System.Drawing.Font(n.a(396839717), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPreguntar.Location = New System.Drawing.Point(160, 8)
        Me.chkPreguntar.Name = n.a(396839689)
        Me.chkPreguntar.Size = New System.Drawing.Size(144, 16)
        Me.chkPreguntar.TabIndex = 2
        Me.chkPreguntar.Text = n.a(396810758)
        '
        'CTRL_PARTBOOK
        '
        Me.Controls.Add(Me.chkPreguntar)
        Me.Controls.Add(Me.txtSeleccion)
        Me.Controls.Add(Me.lblPrompt)
        Me.Font = New System.Drawing.Font(n.a(396839717), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = n.a(396839055)
        Me.Size = New System.Drawing.Size(336, 32)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
