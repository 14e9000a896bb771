Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects

Namespace eBook
''' <summary>
''' One row of a saved template filter: the field, how it joins the rows above (AND/OR), the operator, the
''' value (a text box, or a date picker for date fields), whether the value is asked when the filter runs,
''' and an environment variable that can give the value.
''' </summary>
Public Class CTRL_FILTRO
    Inherits UserControl

    Public txtCampo As New TextBox With {.ReadOnly = True, .Location = New Point(0, 8), .Width = 150}
    Public cboConcatena As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(155, 8), .Width = 55}
    Public cboOperador As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(215, 8), .Width = 90}
    Public WithEvents txtFiltro As New TextBox With {.Location = New Point(310, 8), .Width = 150}
    Public dtpFiltro As New DateTimePicker With {.Format = DateTimePickerFormat.Short, .Location = New Point(310, 8), .Width = 150}
    Public EnvironmentVariablesComboBoxEdit As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(465, 8), .Width = 120}
    Public chkPreguntar As New CheckBox With {.Text = "Preguntar", .Location = New Point(590, 8), .Width = 80}
    Public WithEvents btnCerrar As New Button With {.Text = "X", .Location = New Point(675, 7), .Size = New Size(24, 23), .Visible = False}

    Public Property nomCampo As String
    Public Property descCampos As String
    Public Property tipoSec As String
    Public Property tipoCampo As String
    Public Property Tab_Enc As String = String.Empty
    Public Property Tab_Det As String = String.Empty
    Public Property [OPERATOR] As String = String.Empty

    Private ReadOnly mIndex As Integer

    ''' <summary>The placeholder that stands for this row's value in a saved filter text.</summary>
    Public ReadOnly Property NombreFiltro As String
        Get
            Return "@" & nomCampo & "_" & mIndex
        End Get
    End Property

    Public Property DisplayBotonCerrar As Boolean
        Get
            Return btnCerrar.Visible
        End Get
        Set(value As Boolean)
            btnCerrar.Visible = value
        End Set
    End Property

    Public Property DisplaychkPreguntar As Boolean
        Get
            Return chkPreguntar.Visible
        End Get
        Set(value As Boolean)
            chkPreguntar.Visible = value
        End Set
    End Property

    ''' <summary>Builds the row for one field; with a panel, the row joins it below the rows before it.</summary>
    Public Sub New(ByVal panel As Panel, ByVal campo As String, ByVal descCampo As String, ByVal seccion As String, ByVal tipo As String, ByVal margen As Integer, ByVal index As Integer)
        nomCampo = campo
        descCampos = descCampo
        tipoSec = seccion
        tipoCampo = tipo
        mIndex = index
        Size = New Size(705, 38)
        txtCampo.Text = descCampo
        Controls.AddRange({txtCampo, cboConcatena, cboOperador, txtFiltro, dtpFiltro, EnvironmentVariablesComboBoxEdit, chkPreguntar, btnCerrar})
        cboConcatena.Items.AddRange({"AND", "OR"})
        cboConcatena.SelectedIndex = 0
        Dim operadores As New DataTable
        operadores.Columns.Add("Descripcion")
        operadores.Columns.Add("Operador")
        For Each op As String In {"=", "<>", ">", ">=", "<", "<=", "LIKE", cte_enumTipoSeleccion.between}
            operadores.Rows.Add(op, op)
        Next
        cboOperador.DisplayMember = "Descripcion"
        cboOperador.ValueMember = "Operador"
        ' Bound once the combo sits in this control, which gives it the binding context that fills its items.
        cboOperador.DataSource = operadores
        EnvironmentVariablesComboBoxEdit.Items.AddRange([Enum].GetNames(GetType(CLS_EnvironmentVariables.eVariable)))
        Dim esFecha As Boolean = tipo.Trim.ToUpper = cte_enumTipoDato.fecha
        dtpFiltro.Visible = esFecha
        txtFiltro.Visible = Not esFecha
        If panel IsNot Nothing Then
            Location = New Point(margen, index * Height)
            panel.Controls.Add(Me)
        End If
        ' The combo is filled before the control is shown, so its first item is the "None" variable.
        EnvironmentVariablesComboBoxEdit.SelectedIndex = 0
    End Sub

    Private Sub btnCerrar_Click(sender As Object, e As EventArgs) Handles btnCerrar.Click
        If Parent IsNot Nothing Then Parent.Controls.Remove(Me)
        Dispose()
    End Sub
End Class
End Namespace
