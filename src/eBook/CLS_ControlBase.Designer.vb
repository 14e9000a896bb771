Namespace eBook
Partial Class CLS_ControlBase
    Inherits System.Windows.Forms.UserControl

    Private Sub InitializeComponent()
        '
        'CLS_ControlBase
        '
        Me.Name = "36f2ee37-28c8-4dff-8f18-918b62bec930"
        Me.Size = New System.Drawing.Size(200, 32)

    End Sub

End Class
End Namespace
