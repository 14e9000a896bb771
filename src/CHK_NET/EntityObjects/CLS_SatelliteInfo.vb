' Holds one satellite program's serial key, active flag, dates and version, with FieldName
' constants whose strings match the property names exactly.
Namespace CHK_NET.EntityObjects
Public Class CLS_SatelliteInfo
    Public Property ProgramCode As String
    Public Property SerialKey As String
    Public Property CreationDate As Date
    Public Property IsActive As Boolean
    ''' <summary>
    ''' Unset, this is Date.MinValue, the same as an unset CreationDate.
    ''' </summary>
    Public Property ExpirationDate As Date
    Public Property Version As String

    Public Class FieldName
        Public Const ProgramCode As String = "ProgramCode"
        Public Const SerialKey As String = "SerialKey"
        Public Const CreationDate As String = "CreationDate"
        Public Const IsActive As String = "IsActive"
        Public Const ExpirationDate As String = "ExpirationDate"
        Public Const Version As String = "Version"
    End Class
End Class
End Namespace
