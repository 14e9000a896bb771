' Provides a user control that stacks itself in a shared work panel and carries prompt, help and
' order ids read from a data row. The constructor stores the panel and row values, then addControl
' places the control using ControlCount; in selection mode the text box opens a help list keyed by
' the help id when F4 is pressed.
Namespace eBook
Public Class CTRL_PARTBOOK
    Inherits System.Windows.Forms.UserControl
    Private pnlAreaTrabajo As System.Windows.Forms.Panel
    ''' <summary>
    ''' Starts True; switching on selection mode sets it False.
    ''' </summary>
    Dim blnPreguntar As Boolean = True
    Private blnViewSeleccion As Boolean = False

    Private intIdPrompt As Integer
    Private intIdHelp As Integer
    Private intlistOrder As Integer

    Public Sub New(ByVal pnlAreaTrabajo As System.Windows.Forms.Panel, ByVal RowPrompt As DataRow)
        MyBase.New()
        InitializeComponent()

        Me.pnlAreaTrabajo = pnlAreaTrabajo

        If Not RowPrompt Is Nothing Then
            ' All three ids are copied only when every column is non-null; otherwise they all stay
            ' 0.
            If Not IsDBNull(RowPrompt(n.a(396778966))) AndAlso Not IsDBNull(RowPrompt(n.a(396783851))) AndAlso Not IsDBNull(RowPrompt(n.a(396839247))) Then
                Me.intIdPrompt = CInt(RowPrompt(n.a(396778966)))
                Me.intIdHelp = CInt(RowPrompt(n.a(396783851)))
                Me.intlistOrder = CInt(RowPrompt(n.a(396839247)))
            End If
        End If

    End Sub

    Public WriteOnly Property ViewSeleccion() As Boolean
        Set(ByVal Value As Boolean)
            Me.blnViewSeleccion = Value
            ' Only True has an effect; setting False later does not show the checkbox again.
            If Me.blnViewSeleccion Then
                Me.blnPreguntar = False
                chkPreguntar.Visible = False
                txtSeleccion.Visible = True
            End If
        End Set
    End Property

    Public Property IdPrompt() As Integer
        Get
            Return Me.intIdPrompt
        End Get
        Set(ByVal Value As Integer)
            Me.intIdPrompt = Value
        End Set
    End Property
    Public Property IdHelp() As Integer
        Get
            Return Me.intIdHelp
        End Get
        Set(ByVal Value As Integer)
            Me.intIdHelp = Value
        End Set
    End Property
    Public Property listOrder() As Integer
        Get
            Return Me.intlistOrder
        End Get
        Set(ByVal Value As Integer)
            Me.intlistOrder = Value
        End Set
    End Property
    Public Sub addControl()
        Try
            ' The count is taken before Add, so each control sits 25 pixels below the last: with
            ' two already present, the new one goes to y = 50.
            Me.Location = New System.Drawing.Point(10, Me.ControlCount * 25)
            Me.pnlAreaTrabajo.Controls.Add(Me)

        Catch ex As Exception
            MessageBox.Show(n.a(396839139) + ex.TargetSite.Name + n.a(396774992) + ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub partbookControlFocused(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSeleccion.GotFocus
        ' The panel's form must be a frmInputRepPrompts or the cast throws; panel index 1 is the
        ' second panel.
        CType(Me.pnlAreaTrabajo.FindForm(), Wizards.frmInputRepPrompts).dtpckFromto.Panels.Item(1).Text = n.a(396838967)
    End Sub
    Private Sub txtSeleccion_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSeleccion.KeyDown
        Dim OTabEst As New CloushCA.CLS_TAB_EST(Me.intIdHelp)
        If e.KeyCode = System.Windows.Forms.Keys.F4 Then
            ' A Nothing result leaves the text unchanged.
            Dim simpleRow As DataRow = OTabEst.showSimpleHelp
            If Not simpleRow Is Nothing Then
                txtSeleccion.Text = simpleRow.Item(OTabEst.CAMPO1).ToString.Trim
            End If
        End If
    End Sub

    Public Function ControlCount() As Integer
        Dim intCount As Integer = 0
        Try
            If Not Me.pnlAreaTrabajo Is Nothing Then
                ' Each child is cast to CTRL_PARTBOOK, so a control of any other type throws, the
                ' message is shown and the function returns 0.
                For Each myCTRL_PARTBOOK As CTRL_PARTBOOK In Me.pnlAreaTrabajo.Controls
                    intCount += 1
                Next
                ' Without a panel, the function also returns 0.
                Return intCount
            End If
        Catch ex As Exception
            MessageBox.Show(n.a(396838929) + ex.TargetSite.Name + n.a(396774992) + ex.Message, n.a(396775006), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

End Class
End Namespace
