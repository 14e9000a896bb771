' Holds one training satellite record; CreationDate is kept as text, unlike the Date used by the
' serial key record.
Option Explicit On
Option Infer On
Option Strict On

Namespace Chk_Net.EntityObjects
Public Class CLS_TrainingSatelliteInfo
    Public Property ProgramCode As String
    Public Property Description As String
    Public Property CreationDate As String
    Public Property TrainingProject As Integer
    Public Property TrainingProjectVersion As String
    Public Property UrlTrainingVideo As String

End Class
End Namespace
