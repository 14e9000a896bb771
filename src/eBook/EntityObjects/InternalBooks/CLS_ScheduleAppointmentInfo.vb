' Holds one scheduled activity as a plain data object. Its properties carry the values, and the
' nested FieldName class supplies the string key that each property is stored or read under
' elsewhere. Nothing here reads or writes those keys, so calling code must pair each key with its
' property. Defaults are applied when an instance is created, and some of them come from
' [GLOBAL].gUsuario.Login.
Imports LORVAVEX.PROCNASA

Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_ScheduleAppointmentInfo

#Region "Fields"

    ''' <summary>
    ''' Backing store for Id. It is protected so derived classes can set it directly without going
    ''' through the property.
    ''' </summary>
    Protected m_Id As Long

    ''' <summary>
    ''' Keys are stored field names and may differ from property names: Resultado maps to
    ''' "NoUsado1", and the key for StartMinute is the constant StartMinutes.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "num_doc"
        Public Const CreationDate As String = "fha_alta"
        Public Const ActivityTypeName As String = "TipoActividad"
        Public Const Comment As String = "Comentario"
        Public Const AssignedUser As String = "UsuarioAsignado"
        Public Const Supervisor As String = "Supervisor"
        Public Const Help1 As String = "Ayuda1"
        Public Const HelpId1 As String = "IdHelp1"
        Public Const Help2 As String = "Ayuda2"
        Public Const HelpId2 As String = "IdHelp2"
        Public Const Help3 As String = "Ayuda3"
        Public Const HelpId3 As String = "IdHelp3"
        Public Const SubActivityTypeName As String = "SubTipoAct"
        Public Const HighPriority As String = "AltaPrioridad"
        Public Const ModificationDate As String = "FechaCambio"
        Public Const StartDate As String = "FechaInicio"
        Public Const ReprogDate As String = "FechaReprog"
        Public Const EstimatedDate As String = "FechaEstimada"
        Public Const OriginalDate As String = "FechaOriginal"
        Public Const EndDate As String = "FechaTerminacion"
        Public Const CancelationDate As String = "FechaCancelacion"
        Public Const StartHour As String = "HoraInicio"
        Public Const StartMinutes As String = "MinutosInicio"
        Public Const StatusId As String = "Estatus"
        Public Const ScheduleConfigCode As String = "ScheduleConfigCode"
        Public Const Notify As String = "Notify"
        Public Const Resultado As String = "NoUsado1"
        Public Const Supervisor2 As String = "Supervisor2"
        Public Const AsignadoPor As String = "AsignadoPor"
        Public Const Meta As String = "Meta"
        Public Const Enterado As String = "Enterado"

        Public Const AllDay As String = "AllDay"
        Public Const Location As String = "Location"
        Public Const PercentComplete As String = "PercentComplete"
        Public Const ReminderInfo As String = "ReminderInfo"
        Public Const Type As String = "Type"
    End Class

#End Region

#Region "Properties"

    Public Property Id() As Long
        Get
            Return m_Id
        End Get
        Set(ByVal value As Long)
            m_Id = value
        End Set
    End Property

    Public Property CreationDate() As DateTime


    Public Property ActivityTypeName() As String = String.Empty


    Public Property Comment() As String = String.Empty


    ''' <summary>
    ''' Evaluated once per new instance, so [GLOBAL].gUsuario must already be usable at
    ''' construction. Since the Login string is copied in at that point, existing objects keep the
    ''' old value if gUsuario is replaced later.
    ''' </summary>
    Public Property AssignedUser() As String = [GLOBAL].gUsuario.Login


    Public Property Supervisor() As String = [GLOBAL].gUsuario.Login


    Public Property Help1() As String = String.Empty


    Public Property HelpId1() As Integer


    Public Property Help2() As String = String.Empty


    Public Property HelpId2() As Integer


    Public Property Help3() As String = String.Empty


    Public Property HelpId3() As Integer


    Public Property SubActivityTypeName() As String = String.Empty


    ''' <summary>
    ''' Priority is held as text rather than a Boolean, and a new instance starts at "Normal".
    ''' </summary>
    Public Property HighPriority() As String = "Normal"


    ''' <summary>
    ''' Stamped with the time the instance was created and not refreshed by any code here on later
    ''' edits.
    ''' </summary>
    Public Property ModificationDate() As DateTime = Now


    ''' <summary>
    ''' Defaults to today with the time part at zero, because the time of day is kept separately in
    ''' StartHour and StartMinute.
    ''' </summary>
    Public Property StartDate() As DateTime = New DateTime(Now.Year, Now.Month, Now.Day, 0, 0, 0)


    ''' <summary>
    ''' Date properties without an initializer start at DateTime.MinValue, because DateTime is a
    ''' value type and cannot be Nothing.
    ''' </summary>
    Public Property ReprogDate() As DateTime


    Public Property EstimatedDate() As DateTime


    Public Property OriginalDate() As DateTime


    Public Property EndDate() As DateTime


    Public Property CancelationDate() As DateTime


    Public Property StartHour() As Integer


    Public Property StartMinute() As Integer


    ''' <summary>
    ''' Each member has an explicit number, so reordering them keeps their stored codes, but
    ''' renumbering one changes what existing data means.
    ''' </summary>
    Public Enum eStatus
        [New] = 0
        Programmed = 1
        InCurse = 2
        Finished = 3
        Cancelled = 4
    End Enum

    ''' <summary>
    ''' A new instance starts as eStatus.[New], because that member is 0.
    ''' </summary>
    Public Property StatusId() As eStatus


    ''' <summary>
    ''' Unlike most string properties here, this one and Supervisor2 have no initializer, so they
    ''' start as Nothing instead of an empty string.
    ''' </summary>
    Public Property ScheduleConfigCode() As String

    Public Property Notify() As Boolean


    Public Property Resultado() As String = String.Empty


    Public Property Supervisor2() As String


    Public Property AsignadoPor() As String = String.Empty


    Public Property Meta() As String = String.Empty

    Public Property Enterado() As String = String.Empty

    ''' <summary>
    ''' The keys for these five properties match their property names exactly.
    ''' </summary>
    Public Property AllDay() As Boolean = False
    Public Property Location() As String = String.Empty
    Public Property PercentComplete() As Integer = 0
    Public Property ReminderInfo() As String = String.Empty
    Public Property Type() As Integer = 0
#End Region

End Class
End Namespace
