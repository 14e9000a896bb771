' Holds one satellite serial key record: its program, key, creation and expiration dates, active
' flag, and sale code and quantity.
Option Explicit On
Option Infer Off
Option Strict On

Namespace Chk_Net.EntityObjects
Public Class CLS_SatelliteSerialKeyInfo
    Public Property ProgramCode As String
    Public Property SerialKey As String
    Public Property CreationDate As Date
    Public Property IsActive As Boolean
    Public Property ExpirationDate As Date
    Public Property SaleCode As String
    Public Property SaleQuantity As Double
End Class
End Namespace
