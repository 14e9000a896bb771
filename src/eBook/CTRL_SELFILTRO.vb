' Builds one row of a filter panel: a read-only field label, a locked operator, and a value entry
' that is either a date picker or a text box. The row is set up either from a CTRL_FILTRO or from
' loose strings given to the second constructor. addControl then copies that setup into the child
' controls and stacks the row below those already on the work panel. Once shown, the text box
' limits Int16 input to digits and writes a hint to the status bar on focus. On F4 or double-click
' it queries the field's distinct values and lets the user pick one. Call a constructor and then
' addControl before the row is usable.
Imports LORVAVEX.PROCNASA

Namespace eBook
Partial Public Class CTRL_SELFILTRO

    ''' <summary>
    ''' Status bar supplied by the caller; the focus handlers write to its panel at index 1, so it
    ''' needs at least two panels.
    ''' </summary>
    Private StatusBar As System.Windows.Forms.StatusBar

#Region "vars"
    ''' <summary>
    ''' Panel that hosts every filter row; addControl counts its children to place this one and then
    ''' adds itself there.
    ''' </summary>
    Private _pnlAreaTrabajo As Panel
    Public Property pnlAreaTrabajo() As Panel
        Get
            Return _pnlAreaTrabajo
        End Get
        Set(ByVal Value As Panel)
            _pnlAreaTrabajo = Value
        End Set
    End Property

    ''' <summary>
    ''' When set, the row mirrors this grid filter; when Nothing, the loose string fields below
    ''' drive addControl, the key filter and the F4 lookup.
    ''' </summary>
    Private _ctrlFiltro As CTRL_FILTRO
    Public Property ctrlFiltro() As CTRL_FILTRO
        Get
            Return _ctrlFiltro
        End Get
        Set(ByVal Value As CTRL_FILTRO)
            _ctrlFiltro = Value
        End Set
    End Property

    Private _nomFiltro As String
    Public Property nomFiltro() As String
        Get
            Return _nomFiltro
        End Get
        Set(ByVal Value As String)
            _nomFiltro = Value
        End Set
    End Property

    Private _descFiltro As String
    Public Property descFiltro() As String
        Get
            Return _descFiltro
        End Get
        Set(ByVal Value As String)
            _descFiltro = Value
            ' Setting the description also updates the label text box, so the property is only
            ' usable after InitializeComponent has created txtNomCampo.
            txtNomCampo.Text = _descFiltro
        End Set
    End Property

    ''' <summary>
    ''' Type name compared with "System.Int16" by the key filter, and with the date constant by
    ''' addControl, when no CTRL_FILTRO is set.
    ''' </summary>
    Private _tipoCampo As String
    Public Property tipoCampo() As String
        Get
            Return _tipoCampo
        End Get
        Set(ByVal Value As String)
            _tipoCampo = Value
        End Set
    End Property

    ''' <summary>
    ''' Table queried by the F4 lookup for rows without a CTRL_FILTRO; an empty value turns off both
    ''' the lookup and the status bar hint.
    ''' </summary>
    Private _TablaAyuda As String
    Public Property TablaAyuda() As String
        Get
            Return _TablaAyuda
        End Get
        Set(ByVal Value As String)
            _TablaAyuda = Value
        End Set
    End Property

    Private _nomCampo As String
    Public Property nomCampo() As String
        Get
            Return _nomCampo
        End Get
        Set(ByVal Value As String)
            _nomCampo = Value
        End Set
    End Property

    ''' <summary>
    ''' Operator text shown as the only, disabled choice of the operator combo in the loose-field
    ''' path.
    ''' </summary>
    Private _Compara As String
    Public Property Compara() As String
        Get
            Return _Compara
        End Get
        Set(ByVal Value As String)
            _Compara = Value
        End Set
    End Property
#End Region

#Region "sub-funciones"
    Public Sub New(ByVal pnlAreatrabajo As Panel, ByVal ctrlFiltro As CTRL_FILTRO, ByVal stabar As System.Windows.Forms.StatusBar)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        'Inicializando las variables
        _pnlAreaTrabajo = pnlAreatrabajo
        ' Only the grid filter is stored here and the loose string fields stay Nothing, so this
        ' row must take the CTRL_FILTRO path everywhere.
        _ctrlFiltro = ctrlFiltro
        StatusBar = stabar
    End Sub

    Public Sub New(ByVal pnlAreatrabajo As Panel, ByVal nomFiltro As String, ByVal descFiltro As String, ByVal Compara As String, ByVal tipoCampo As String, ByVal tablaAyuda As String, ByVal Campo As String, ByVal stabar As System.Windows.Forms.StatusBar)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        'Inicializando las variables
        _pnlAreaTrabajo = pnlAreatrabajo
        _nomFiltro = nomFiltro
        ' Assigned through the field rather than the property, so txtNomCampo is not touched here;
        ' addControl copies the text later.
        _descFiltro = descFiltro
        _Compara = Compara
        _TablaAyuda = tablaAyuda
        _nomCampo = Campo
        _tipoCampo = tipoCampo
        StatusBar = stabar
    End Sub


    Public Sub addControl()
        Try
            If ctrlFiltro IsNot Nothing Then
                'si es un columna de la tabla del grid entonces Obtengo la informacion desde las columnas del GRID
                If txtNomCampo IsNot Nothing Then txtNomCampo.Text = ctrlFiltro.txtCampo.Text
                If txtOperador IsNot Nothing Then
                    ' The operator combo takes the grid filter's list and selection and is then
                    ' locked, so the user can change only the value.
                    txtOperador.DataSource = ctrlFiltro.cboOperador.DataSource
                    txtOperador.DisplayMember = ctrlFiltro.cboOperador.DisplayMember
                    txtOperador.ValueMember = ctrlFiltro.cboOperador.ValueMember
                    txtOperador.SelectedIndex = ctrlFiltro.cboOperador.SelectedIndex
                    txtOperador.Enabled = False
                End If

                ' Only the exact type name "System.DateTime" selects the date picker; every other
                ' type gets the text box.
                If ctrlFiltro.tipoCampo = "System.DateTime" Then
                    'Agregar el data
                    If dtpFiltro IsNot Nothing Then
                        dtpFiltro.Visible = True
                        txtFiltro.Visible = False

                        ' Index 0 never loads a value. A higher selection is passed to
                        ' GetEnvironmentVariableValue, and the result is used only when IsDate
                        ' accepts it.
                        If ctrlFiltro.EnvironmentVariablesComboBoxEdit.SelectedIndex > 0 Then
                            Dim valor = LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects.CLS_EnvironmentVariables.GetEnvironmentVariableValue(ctrlFiltro.EnvironmentVariablesComboBoxEdit.SelectedIndex)
                            If valor IsNot Nothing AndAlso IsDate(valor) Then
                                dtpFiltro.Value = CType(valor, Date)
                            End If
                        End If
                    End If
                Else
                    'Agregar el text
                    If txtFiltro IsNot Nothing Then
                        dtpFiltro.Visible = False
                        txtFiltro.Visible = True

                        'como el tipo de dato no es Date entonces debo ver si tengo alguna variable de entorno
                        If ctrlFiltro.EnvironmentVariablesComboBoxEdit.SelectedIndex > 0 Then
                            Dim valor = LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects.CLS_EnvironmentVariables.GetEnvironmentVariableValue(ctrlFiltro.EnvironmentVariablesComboBoxEdit.SelectedIndex)
                            If valor IsNot Nothing Then
                                txtFiltro.Text = valor.ToString
                            End If
                        End If
                    End If
                End If

            Else
                'si es un columna nueva no esta en el GRID entonces utilizo la informacion que me enviaron
                If Not (descFiltro.Trim = String.Empty) AndAlso Not (tipoCampo.Trim = String.Empty) AndAlso Not (pnlAreaTrabajo Is Nothing) Then
                    If txtNomCampo IsNot Nothing Then txtNomCampo.Text = descFiltro
                    If txtOperador IsNot Nothing Then
                        ' The operator list holds just this one entry, selected and then disabled.
                        txtOperador.Items.Add(Compara)
                        txtOperador.Text = Compara
                        txtOperador.Enabled = False
                    End If

                    ' The type is upper-cased before it is compared with the fecha constant, while
                    ' "Date" is matched case-sensitively.
                    If tipoCampo.ToUpper = cte_enumTipoDato.fecha OrElse tipoCampo = "Date" Then
                        'Agregar el data
                        If dtpFiltro IsNot Nothing Then
                            dtpFiltro.Visible = True
                            txtFiltro.Visible = False
                        End If
                    Else
                        'Agregar el text
                        If txtFiltro IsNot Nothing Then
                            dtpFiltro.Visible = False
                            txtFiltro.Visible = True
                        End If
                    End If
                End If

            End If

            ' The count is taken before this row is added, so rows stack downward: with a height
            ' of 30 and two rows already present, y = 2 * 30 + 20 = 80.
            Me.Location = New Point(25, obtenerCantidadControl() * Me.Height + 20)
            pnlAreaTrabajo.Controls.Add(Me)
        Catch ex As Exception
            ' Any failure is shown with the failing method's name instead of being rethrown.
            MessageBox.Show("Error en el procedimiento " + ex.TargetSite.Name + " mensaje : " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "Functiones"
    ''' <summary>
    ''' For Int16 fields, characters that are neither digits nor control keys such as Backspace are
    ''' dropped by setting Handled.
    ''' </summary>
    Private Sub txtFiltro_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFiltro.KeyPress
        If Me.ctrlFiltro IsNot Nothing Then
            If Me.ctrlFiltro.tipoCampo = "System.Int16" Then
                If (Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar)) Then
                    e.Handled = True
                End If
            End If
        Else
            ' Without a grid filter, the type comes from the string passed to the second
            ' constructor.
            If _tipoCampo = "System.Int16" Then
                If (Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar)) Then
                    e.Handled = True
                End If
            End If
        End If
    End Sub

    Private Sub txtFiltro_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFiltro.KeyDown
        manejoF4(e)
    End Sub

    Private Sub txtFiltro_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFiltro.GotFocus
        Try
            If Not Me.ctrlFiltro Is Nothing Then
                ' The hint lists the grid filter's fields; with loose fields it is written only
                ' when a help table is set.
                StatusBar.Panels(1).Text = "Buscar : " + Me.ctrlFiltro.descCampos
            ElseIf (Not Me.TablaAyuda.Trim = String.Empty) = True Then
                'si no es una columna del grid entonces
                StatusBar.Panels(1).Text = "Buscar : " + Me.descFiltro
            End If
        Catch ex As Exception
            MessageBox.Show("Error en el procedimiento " + ex.TargetSite.Name + " mensaje : " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub txtFiltro_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFiltro.Leave
        Try
            ' Clears the hint whenever focus leaves, whichever branch set it.
            StatusBar.Panels(1).Text = String.Empty
        Catch ex As Exception
            MessageBox.Show("Error en el procedimiento " + ex.TargetSite.Name + " mensaje : " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub txtFiltro_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFiltro.DoubleClick
        ' Double-click opens the same lookup as F4.
        ayuda_F4()
    End Sub

    ''' <summary>
    ''' Only F4 starts the lookup; any exception here is discarded without a message.
    ''' </summary>
    Private Sub manejoF4(ByVal e As KeyEventArgs)
        Try
            If e.KeyCode = Keys.F4 Then
                ayuda_F4()
            End If
        Catch
            Exit Sub
        End Try
    End Sub
    Private Sub ayuda_F4()
        Try
            If ctrlFiltro IsNot Nothing Then
                ' Grouping by the field returns each distinct value once; a tipoSec of "1" queries
                ' Tab_Enc and any other value queries Tab_Det.
                Dim dtAyuda As DataTable = DataAccess.SqlHelper.ExecuteDatatable("Select " + ctrlFiltro.nomCampo + " From " & IIf(ctrlFiltro.tipoSec = "1", ctrlFiltro.Tab_Enc, ctrlFiltro.Tab_Det) & " Group By " & ctrlFiltro.nomCampo, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                If Not dtAyuda Is Nothing Then
                    If dtAyuda.Rows.Count > 0 Then
                        ' The picker gets the value column as both key and caption; a Nothing
                        ' result leaves the text box unchanged.
                        Dim drResultado As DataRow = Funciones.ayudaF4x_(dtAyuda, String.Empty, "Ayuda General: " & ctrlFiltro.descCampos, ctrlFiltro.nomCampo, ctrlFiltro.descCampos, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty)
                        If Not drResultado Is Nothing Then
                            ' The chosen row's column value is trimmed before it replaces the
                            ' filter text.
                            txtFiltro.Text = drResultado.Item(ctrlFiltro.nomCampo).ToString.Trim
                        End If
                    End If
                End If
            ElseIf (Not Me.TablaAyuda.Trim = String.Empty) AndAlso (Not Me.nomCampo.Trim = String.Empty) Then
                'Si no es una columna en el grid entonces
                Dim dtAyuda As DataTable = DataAccess.SqlHelper.ExecuteDatatable("Select " + Me.nomCampo + " From " + Me.TablaAyuda + " Group By " + Me.nomCampo, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                If Not dtAyuda Is Nothing Then
                    If dtAyuda.Rows.Count > 0 Then
                        Dim drResultado As DataRow = Funciones.ayudaF4x_(dtAyuda, String.Empty, "Ayuda General: " & Me.descFiltro, Me.nomCampo, Me.descFiltro, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty)
                        If Not drResultado Is Nothing Then
                            txtFiltro.Text = drResultado.Item(Me.nomCampo).ToString.Trim
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error en el procedimiento " + ex.TargetSite.Name + " mensaje : " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function obtenerCantidadControl() As Integer
        Try
            Dim Resultado As Integer = 0
            ' Each child is cast to CTRL_SELFILTRO; another control type throws, the error is
            ' shown, and the function falls through to return 0.
            For Each ctrl As CTRL_SELFILTRO In pnlAreaTrabajo.Controls
                Resultado += 1
            Next
            ' Equals the number of rows already on the panel, which sets this row's vertical slot.
            Return Resultado
        Catch ex As Exception
            MessageBox.Show("Error en el procedimiento " + ex.TargetSite.Name + " mensaje : " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
#End Region

End Class
End Namespace
