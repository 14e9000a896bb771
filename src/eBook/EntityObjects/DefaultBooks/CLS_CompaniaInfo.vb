' Holds a company's name, tax identifier, address and phone, returning the RFC normalized on each
' read while keeping the assigned text as stored.
Namespace eBook.EntityObjects.DefaultBooks
Public Class CLS_CompaniaInfo
    Private _rfc As String

    Public Property Id As Integer = 0
    Public Property Rfc As String
        Get
            Return ParseRfcString(_rfc)
        End Get
        Set(value As String)
            _rfc = value
        End Set
    End Property
    Public Property NombreComercial As String = String.Empty
    Public Property RazonSocial As String = String.Empty
    Public Property DomicilioFical As New CLS_DomicilioInfo
    Public Property Telefono As String = String.Empty

    ''' <summary>
    ''' Trims, then strips en dashes and hyphens, so " ABC–12-3 " becomes "ABC123"; null or empty
    ''' input comes back unchanged.
    ''' </summary>
    Public Function ParseRfcString(Rfc As String) As String
        ParseRfcString = Rfc
        If Not String.IsNullOrEmpty(Rfc) Then
            ParseRfcString = Rfc.Trim()
            ParseRfcString = Replace(ParseRfcString, "–", String.Empty)
            ParseRfcString = Replace(ParseRfcString, "-", String.Empty)
        End If
    End Function


End Class
End Namespace
