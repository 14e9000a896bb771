' Holds one message or flag record as plain properties: its type and read state as enums, plus
' sender, destination, dates, text and help references. The nested FieldName class gives the field
' name that goes with each property, so code that reads or writes these records can look names up
' in one place instead of repeating string literals.
Namespace ABCP.EntityObjects
Public Class CLS_MessageInfo

    Public Property Id As Integer

    ''' <summary>
    ''' The enum is backed by Integer and Message is 0, so a new instance has MessageType Message
    ''' until it is set.
    ''' </summary>
    Public Enum eMessageType
        Message = 0
        Flag = 1
    End Enum

    Public Property MessageType As eMessageType

    ''' <summary>
    ''' New is bracketed because it is a Visual Basic keyword; Read is 0, so a fresh instance
    ''' reports Read rather than New.
    ''' </summary>
    Public Enum eStatus
        Read = 0
        [New] = 1
    End Enum

    Public Property Status As eStatus

    Public Property DestinationId As Integer

    Public Property SenderName As String

    Public Property CreationDate As Date

    ''' <summary>
    ''' The creation time is kept as text, separate from the Date held in CreationDate.
    ''' </summary>
    Public Property CreationHour As String

    Public Property InitialDate As Date

    Public Property FinalDate As Date

    Public Property Message As String

    Public Property SenderId As Integer

    Public Property NeedReadConfirmation As Boolean

    ''' <summary>
    ''' Asunto, Ubicacion and DestinoMails start as String.Empty, while the other String properties
    ''' start as Nothing, so callers must allow for both.
    ''' </summary>
    Public Property Asunto As String = String.Empty

    Public Property Ubicacion As String = String.Empty

    Public Property ScheduleCode As String

    Public Property ActivityId As Integer

    Public Property HTMLField As String

    Public Property IdConfirmationMessage As Integer

    Public Property DestinoMails As String = String.Empty

    Public Property IdHelp1 As Integer
    Public Property IdHelp2 As Integer
    Public Property IdHelp3 As Integer
    Public Property Ayuda1 As String
    Public Property Ayuda2 As String
    Public Property Ayuda3 As String
    Public Property InitialHour As String

    Public Class FieldName
        Public Const Id As String = "ID"
        ''' <summary>
        ''' Each constant is concatenated at compile time, so Type holds "MTIPO__77" and Status
        ''' holds "MSTATUS77".
        ''' </summary>
        Public Const Type As String = "MTIPO" & "__77"
        Public Const Status As String = "MSTATUS" & "77"
        Public Const DestinationId As String = "MCVEDES" & "77"
        Public Const SenderName As String = "MNOMORI" & "77"
        Public Const CreationDate As String = "MFHACAP" & "77"
        Public Const CreationHour As String = "MHRACAP" & "77"
        Public Const InitialDate As String = "MFHAINI" & "77"
        Public Const FinalDate As String = "MFHAFIN" & "77"
        ''' <summary>
        ''' There are five line constants, but the class has only the single Message property to
        ''' hold text.
        ''' </summary>
        Public Const MessageLine1 As String = "MLINEA1" & "77"
        Public Const MessageLine2 As String = "MLINEA2" & "77"
        Public Const MessageLine3 As String = "MLINEA3" & "77"
        Public Const MessageLine4 As String = "MLINEA4" & "77"
        Public Const MessageLine5 As String = "MLINEA5" & "77"
        Public Const SenderId As String = "MSENDER" & "77"
        Public Const RequireConfirmation As String = "MCONFIRM" & "77"
        Public Const Asunto As String = "mAsunto"
        Public Const Ubicacion As String = "mUbicacion"
        Public Const ScheduleCode As String = "ScheduleCode"
        Public Const ActivityId As String = "ActivityId"
        Public Const HTMLField As String = "HTMLField"

        Public Const IdConfirmationMessage As String = "MCIDCONFIRM" & "77"
        Public Const DestinoMails As String = "DestinoMails"

        Public Const IdHelp1 As String = "IdHelp1"
        Public Const IdHelp2 As String = "IdHelp2"
        Public Const IdHelp3 As String = "IdHelp3"
        Public Const Ayuda1 As String = "Ayuda1"
        Public Const Ayuda2 As String = "Ayuda2"
        Public Const Ayuda3 As String = "Ayuda3"
        Public Const InitialHour As String = "MHORAINI"
    End Class

End Class
End Namespace
