' <summary>
' Formulario para copiar un tablero
' </summary>
' Se captura el nombre del Tablero nuevo y el nombre de su archivo de configuración
' <history>
' Número -----: 01
' Fecha ------: 16/07/2007
' Modificación: Creación del objeto
'                              
' </history>

Namespace eBook
''' <summary>
''' Dialog that collects the new dashboard's name and its config file name, and reports acceptance
''' through SELECCIONOK.
''' </summary>
Public Class frmCopiarTablero
    Inherits LORVAVEX.PROCNASA.Forms.Generic.FRM_EBook_Grl1


#Region "Scope"
    ''' <summary>
    ''' Stays False unless every check passes or is accepted. Closing by any other path leaves it
    ''' False.
    ''' </summary>
    Private SELECCION_OK As Boolean = False

#End Region
    ''' <summary>
    ''' Inicialización del Objeto de Control y sus componentes
    ''' </summary>
    ''' <history>
    ''' Número -----: 450
    ''' Fecha ------: 16/08/2005
    ''' Modificación: Creación del objeto
    '''                              
    ''' </history>
    Public Sub New()
        MyBase.New()

        'El llamado requerido por el Diseñador de Windows Forms
        InitializeComponent()

    End Sub


    ''' <summary>
    ''' This is the only result the caller gets from the dialog, because Close() below does not set
    ''' DialogResult.
    ''' </summary>
    Public ReadOnly Property SELECCIONOK() As Boolean
        Get
            Return Me.SELECCION_OK
        End Get
    End Property

    ''' <summary>
    ''' Checks run in a fixed order: both fields must be non-empty, then the dashboard name must
    ''' pass its structure rule, which blocks the copy. Only the config file name rule can be
    ''' overridden by the user. The validators receive trimmed text, but the text boxes keep any
    ''' surrounding spaces.
    ''' </summary>
    Private Sub BtnCopiarTablero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCopiarTablero.Click

        '                Req00-8-1.-   El nombre de la Configuración de Tablero No 
        '                                    puede ser nulo.
        '
        If Me.TxtNombreConfiguracionTablero.Text.Trim = String.Empty Then ' ¿Tiene Nombre?
            MessageBox.Show("Para el caso del Nombre del Archivo de Configuración del Nuevo Tablero, éste  NO puede ser nulo, ni se aceptan blancos o espacios." + _
                                  " Verifique sus ENTRADAS y reintente.", "Validación de Información de Entrada", MessageBoxButtons.OK, MessageBoxIcon.Information) '<CodLoc+001+CodLoc>
            Me.TxtNombreConfiguracionTablero.Focus()
            Exit Sub

        End If

        '                Req00-8-2.-   El nombre del Tablero  No 
        '                                    puede ser nulo.
        '
        If Me.TxtNombreTablero.Text.Trim = String.Empty Then ' ¿Tiene Nombre?
            MessageBox.Show("Para el caso del Nombre del Nuevo Tablero, éste  NO puede ser nulo, ni se aceptan blancos o espacios." + _
                                    " Verifique sus ENTRADAS y reintente.", "Validación de Información de Entrada", MessageBoxButtons.OK, MessageBoxIcon.Information) '<CodLoc+001+CodLoc>
            Me.TxtNombreTablero.Focus()
            Exit Sub

        End If

        '                Req00-8-4.-   El nombre del Tablero
        '                                   debe tener la estructura requerida.
        '
        If Not CLS_TABLEROCONTROL.validateDashBoardName(Me.TxtNombreTablero.Text.Trim) Then '<CodLoc+003+CodLoc>
            MessageBox.Show("El Nombre de la Configuración del tablero debe tener la siguiente estructura." + vbCrLf +
                                    "1.-" + vbTab + "El número de Caracteres es, Cuando menos, Seis (6)" + vbCrLf +
                                    "2.-" + vbTab + "Los Primero Cuatro Caracteres deben ser Numéricos indicando el Consecutivo de Creación del Archivo" + vbCrLf +
                                    "3.-" + vbTab + "El Siguiente Guión Medio (-)" + vbCrLf +
                                    "4.-" + vbTab + "Se requiere un Número Entero No menor de 1" + vbCrLf +
                                    "Cualquier otra asignación del nombre a la Configuración del Tablero debe ser ", "Validación de Información de Entrada", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.TxtNombreTablero.Focus()
            Exit Sub                                '<CodLoc-003-Validación-CodLoc>

        End If
        '<CodLoc+003+CodLoc>

        '                Req00-8-3.-   El nombre de la Configuración de Tablero 
        '                                   debe tener la estructura requerida.
        '
        '<CodLoc+005+CodLoc>
        If Not CLS_TABLEROCONTROL.validateDashBoardConfigFileName(Me.TxtNombreConfiguracionTablero.Text.Trim) Then  '<CodLoc+005+CodLoc>
            '<CodLoc-006-Validación-CodLoc>
            Select Case MessageBox.Show("El Nombre del Archivo de configuración del Nuevo Tablero no tiene la siguiente estructura." + vbCrLf +
                "1.-" + vbTab + "El número de Caracteres del Nombre de la Configuración del Nuevo Tablero es" _
              + vbCrLf +
                    "2.-" + vbTab + "Los Primero Cuatro Caracteres deben ser Numéricos indicando el Consecutivo de Creación del Archivo" + vbCrLf +
                    "3.-" + vbTab + "El Siguiente Guión Medio (-)" + vbCrLf +
                    "4.-" + vbTab + "Se requiere un Número Entero No menor de 1" + vbCrLf +
                    "Cualquier otra asignación del nombre a la Configuración del Tablero debe ser considerado ERRONEO." + vbCrLf +
                    "El Sistema generará de manera automática el Nombre de la Configuración del Usuario" _
              + vbCrLf +
                    "Se Desea hacerlo manualmente?", "Validación de Información de Entrada", MessageBoxButtons.YesNo, MessageBoxIcon.Question) '<CodLoc+005+CodLoc>

                ' A Yes answer (fix it manually) returns to editing. Any other result falls through and
                ' accepts the config file name that failed the structure check.
                Case Windows.Forms.DialogResult.Yes '<CodLoc>
                    Me.TxtNombreConfiguracionTablero.Focus()
                    Exit Sub

            End Select
        End If      '<CodLoc-006-Validación-CodLoc> <CodLoc+006+CodLoc>


        ' Set before Close() so the value is already True by the time the caller reads it.
        Me.SELECCION_OK = True  '<CodLoc+004+CodLoc>
        Close()

    End Sub

End Class
End Namespace
