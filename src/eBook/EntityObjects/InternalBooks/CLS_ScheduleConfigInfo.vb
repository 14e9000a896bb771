' Holds two plain data classes for the internal-book schedule feature: one describes a schedule
' configuration record, and the other holds a user's calendar display settings. Each class nests a
' class of string constants that gives the database column name for each of its properties, so
' data-access code can refer to columns through these names. The classes share no state and need
' no call order; values are set directly through their auto-implemented properties.
Imports System.ComponentModel
Imports System.Drawing

Namespace eBook.EntityObjects.InternalBooks
    ''' <summary>
    ''' A schedule configuration record. ToString returns Name, so a list or combo box bound to
    ''' instances displays each record's name.
    ''' </summary>
    Public Class CLS_ScheduleConfigInfo

#Region " Properties "

        ''' <summary>
        ''' Only this property carries designer attributes. A property grid shows it under the Datos
        ''' category, and it is marked as not bindable; every other property uses the default
        ''' attribute values.
        ''' </summary>
        <Category("Datos"), Description("Indica el id de la configuracion de la agenda."), Bindable(False), [ReadOnly](False), DisplayName("Id"), Browsable(True), DesignOnly(False)>
        Public Property Id As Integer

        ''' <summary>
        ''' Code, Name, Description and ViewName start as empty strings rather than Nothing, so a
        ''' new instance can be used without a null check on these four.
        ''' </summary>
        Public Property Code As String = String.Empty

        Public Property Name As String = String.Empty

        Public Property Description As String = String.Empty

        Public Property BookId As Integer

        Public Property Help1Id As Integer

        Public Property Help2Id As Integer

        Public Property Help3Id As Integer

        Public Property IsPublic As Boolean

        Public Property ViewName As String = String.Empty

        Public Property SeguimientoAlTerminar As Boolean

        Public Property Notificar As Boolean


        '[#138]{Reportes en actividades de eventos}
        Public Property CampoFiltroHelp2 As String
        ''' <summary>
        ''' The three filter strings have no initializer and stay Nothing until they are assigned.
        ''' </summary>
        Public Property ValorFiltroHelp2 As String
        Public Property FiltroCadenaHelp2 As String

        ' Configuracion de reportes Y plantillas de correo [#903 ID]
        Public Property ReportId1 As Integer
        ''' <summary>
        ''' The three report ids and three mail template ids are Integers, so a slot that was never
        ''' set reads as 0.
        ''' </summary>
        Public Property ReportId2 As Integer
        Public Property ReportId3 As Integer
        Public Property MailTemplateId1 As Integer
        Public Property MailTemplateId2 As Integer
        Public Property MailTemplateId3 As Integer

        ''' <summary>
        ''' Declared as String, not Boolean, with no initializer, so it defaults to Nothing.
        ''' </summary>
        Public Property EsAvanzada As String

#End Region

        Public Overrides Function ToString() As String
            ' Returns Nothing if Name was set to Nothing; a new instance returns the empty string,
            ' which shows as a blank entry.
            Return Me.Name
        End Function

#Region " Database field names mapping "

        ''' <summary>
        ''' Column names for the properties above. Most match their property name, but Id is stored
        ''' in the NUM_DOC column.
        ''' </summary>
        Public Class DatabaseFieldName

            Public Const Id As String = "NUM_DOC"
            Public Const Code As String = "Code"
            Public Const Name As String = "Name"
            Public Const Description As String = "Description"
            Public Const BookId As String = "BookId"
            Public Const Help1Id As String = "Help1Id"
            Public Const Help2Id As String = "Help2Id"
            Public Const Help3Id As String = "Help3Id"
            Public Const IsPublic As String = "IsPublic"
            Public Const ViewName As String = "ViewName"
            Public Const SeguimientoAlTerminar As String = "SeguimientoAlTerminar"
            Public Const Notificar As String = "Notificar"
            '[#138]
            Public Const CampoFiltroHelp2 As String = "CampoFiltroHelp2"
            Public Const ValorFiltroHelp2 As String = "ValorFiltroHelp2"
            Public Const FiltroCadenaHelp2 As String = "FiltroCadenaHelp2"

            ' Configuracion de reportes Y plantillas de correo [#903 ID]
            Public Const ReportId1 As String = "ReportId1"
            Public Const ReportId2 As String = "ReportId2"
            Public Const ReportId3 As String = "ReportId3"
            Public Const MailTemplateId1 As String = "MailTemplateId1"
            Public Const MailTemplateId2 As String = "MailTemplateId2"
            Public Const MailTemplateId3 As String = "MailTemplateId3"

            Public Const EsAvanzada As String = "EsAvanzada"
        End Class

#End Region

    End Class

    ''' <summary>
    ''' Per-user calendar settings: visible hours, interval, anticipation days, view options and the
    ''' colours for each activity state.
    ''' </summary>
    Public Class CLS_ScheduleUserConfigurationInfo

#Region " Properties "

        ''' <summary>
        ''' Start and end hours are kept as strings, not as time values.
        ''' </summary>
        Public Property InitialHour As String

        Public Property FinalHour As String

        Public Property Interval As Integer

        Public Property AnticipationDays As Integer

        Public Property ViewExpiredActivities As Boolean

        ''' <summary>
        ''' Each activity state has a duration, a text and a background colour. A Color that was
        ''' never assigned is Color.Empty.
        ''' </summary>
        Public Property DurationColor As Color

        Public Property TextColor As Color

        Public Property BackgroundColor As Color

        Public Property DurationInProcessColor As Color

        Public Property TextInProcessColor As Color

        Public Property BackgroundInProcessColor As Color

        Public Property DurationFinishedColor As Color

        Public Property TextFinishedColor As Color

        Public Property BackgroundFinishedColor As Color

        Public Property DurationCancelledColor As Color

        Public Property TextCancelledColor As Color

        Public Property BackgroundCancelledColor As Color

        '[#42]{se agrego el estatus de finalizado con sus propiedades propias}

        Public Property DurationFinalizadoColor As Color

        ''' <summary>
        ''' The Finalizado colours belong to a state separate from Finished and are stored in their
        ''' own columns.
        ''' </summary>
        Public Property TextFinalizadoColor As Color

        Public Property BackgroundFinalizadoColor As Color

        ''' <summary>
        ''' GroupType and ActiveViewType start at 0, which is the same as an Integer's default.
        ''' </summary>
        Public Property GroupType As Integer = 0

        Public Property ActiveViewType As Integer = 0

        Public Property WorkTimeOnly As Boolean

        Public Property SnapToCells As Integer

        Public Property CalendarLocation As Integer

        '[#120] Nueva propiedad para indicar la forma de ver las agendas internas en el panel de Mis Cargas

        Public Property AllowShowMultiSchedule As Boolean

        Public Property AllowScheduleChange As Boolean

#End Region

#Region " Database field names mapping "

        ''' <summary>
        ''' Most columns use short codes. Each colour has a prefix for its role (CDUR, CTEX, CFON)
        ''' and a suffix for its state: no suffix for the default colours, then P, T, C and F for in
        ''' process, finished, cancelled and finalizado.
        ''' </summary>
        Public Class FieldName

            Public Const InitialHour As String = "HINI"

            Public Const FinalHour As String = "HFIN"

            Public Const Interval As String = "INTER"

            Public Const AnticipationDays As String = "DANT"

            Public Const ViewExpiredActivities As String = "PVEN"

            Public Const DurationColor As String = "CDUR"

            Public Const TextColor As String = "CTEX"

            Public Const BackgroundColor As String = "CFON"

            Public Const DurationInProcessColor As String = "CDURP"

            Public Const TextInProcessColor As String = "CTEXP"

            Public Const BackgroundInProcessColor As String = "CFONP"

            Public Const DurationFinishedColor As String = "CDURT"

            Public Const TextFinishedColor As String = "CTEXT"

            Public Const BackgroundFinishedColor As String = "CFONT"

            Public Const DurationCancelledColor As String = "CDURC"

            Public Const TextCancelledColor As String = "CTEXC"

            Public Const BackgroundCancelledColor As String = "CFONC"

            '[#42]{se agrego el estatus de finalizado con sus propiedades propias}

            Public Const DurationFinalizadoColor As String = "CDURF"

            Public Const TextFinalizadoColor As String = "CTEXF"

            Public Const BackgroundFinalizadoColor As String = "CFONF"

            ''' <summary>
            ''' From this point on, each column name is the same as its property name.
            ''' </summary>
            Public Const GroupType As String = "GroupType"

            Public Const ActiveViewType As String = "ActiveViewType"

            Public Const SnapToCells As String = "SnapToCells"

            Public Const WorkTimeOnly As String = "WorkTimeOnly"

            Public Const CalendarLocation As String = "CalendarLocation"

            '[#120] Nueva propiedad para indicar la forma de ver las agendas internas en el panel de Mis Cargas

            Public Const AllowShowMultiSchedule As String = "AllowShowMultiSchedule"

            Public Const AllowScheduleChange As String = "AllowScheduleChange"
        End Class

#End Region

    End Class

End Namespace
