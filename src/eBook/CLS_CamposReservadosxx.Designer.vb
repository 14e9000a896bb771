Namespace eBook
    Partial Class CLS_CamposReservadosxx
        Inherits System.Windows.Forms.UserControl

        'UserControl reemplaza a Dispose para limpiar la lista de componentes.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Requerido por el Diseñador de Windows Forms
        Private components As System.ComponentModel.IContainer
        Public WithEvents lstCamposReservados As System.Windows.Forms.ListBox

        'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
        'Se puede modificar usando el Diseñador de Windows Forms. 
        'No lo modifique con el editor de código.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lstCamposReservados = New System.Windows.Forms.ListBox
            Me.SuspendLayout()
            '
            'lstCamposReservados
            '
            Me.lstCamposReservados.Items.AddRange(New Object() {"Type", "Field_Name", "Export_Format", "Is_Null", "Description", "Size", "Align", "STR", "Field_Alias", "Calculated_Formula", "Default_Value", "Field_Show_Calculation", "Rule_Value", "Rule_Message"})
            Me.lstCamposReservados.Location = New System.Drawing.Point(8, 8)
            Me.lstCamposReservados.Name = "lstCamposReservados"
            Me.lstCamposReservados.Size = New System.Drawing.Size(56, 17)
            Me.lstCamposReservados.TabIndex = 49
            '
            'CLS_CamposReservados
            '
            Me.Controls.Add(Me.lstCamposReservados)
            Me.Name = "CLS_CamposReservados"
            Me.Size = New System.Drawing.Size(72, 32)
            Me.ResumeLayout(False)

        End Sub
    End Class
End Namespace
