' Dialog form whose apply button closes it and reports OK to whoever showed it.
Namespace eBook
public class frmInputTemplateFilters

    Sub New()
        MyBase.New()
        'Arma la pantalla
        InitializeComponent()
    End Sub
    Private Sub btnAplicar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAplicar.Click
        ' On a modally shown form, setting DialogResult closes it and ShowDialog returns OK.
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
End Namespace
