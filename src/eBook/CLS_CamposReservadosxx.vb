Namespace eBook
    ''' <summary>
    ''' Always hidden control whose list box holds the reserved field names.
    ''' </summary>
    Public Class CLS_CamposReservadosxx
        Public Sub New()
            MyBase.New()
            'Llamada necesaria para el diseñador.
            InitializeComponent()

            'Agregue cualquier inicialización después de la llamada a InitializeComponent()
            Me.Visible = False
        End Sub
    End Class
End Namespace
