Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.CRM.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Public Class EntityObjectsTests
    <Fact>
    Public Sub HotelCompanySettersNormaliseCutAndReject()
        Dim c As New CLS_HotelCompanyInfo
        ' Trimmed and uppercased: "ab  " is stored as "AB".
        c.CveCia = "ab  "
        Assert.Equal("AB", c.CveCia)
        ' A value still too long after trimming, or an empty one, throws a plain Exception instead
        ' of being cut.
        Assert.Throws(Of Exception)(Sub() c.CveCia = " abcd")
        Assert.Throws(Of Exception)(Sub() c.CveCia = "")
        c.NomCia = " hotel "
        Assert.Equal("HOTEL", c.NomCia)
        ' A 101-character name is refused.
        Assert.Throws(Of Exception)(Sub() c.NomCia = New String("x"c, 101))
        c.Email = " a@b.com "
        Assert.Equal("A@B.COM", c.Email)
        ' An empty email is ignored, and the previous value stays.
        c.Email = ""
        Assert.Equal("A@B.COM", c.Email)
        ' The postal code is cut to its first ten characters rather than refused.
        c.CodPos = "1234567890123"
        Assert.Equal("1234567890", c.CodPos)
    End Sub

    <Fact>
    Public Sub TemplateFieldNormalisesTypeStoresShortAndComparesNames()
        ' FieldType is trimmed and uppercased; Length reads 50 without being set.
        Dim f As New CLS_TemplateFieldInfo With {.FieldType = " text ", .FieldName = "Amount"}
        Assert.Equal("TEXT", f.FieldType)
        Assert.Equal(50, f.Length)
        Assert.Throws(Of OverflowException)(Sub() f.Width = 40000)
        ' Equality compares FieldName without regard to case and is False for Nothing.
        Assert.True(f.Equals(New CLS_TemplateFieldInfo With {.FieldName = "AMOUNT"}))
        Assert.False(f.Equals(New CLS_TemplateFieldInfo With {.FieldName = "Other"}))
        Assert.False(f.Equals(CType(Nothing, CLS_TemplateFieldInfo)))
    End Sub

    <Fact>
    Public Sub CompaniaRfcDropsDashesAndSpaces()
        ' The en dash U+2013 and the ASCII hyphen are both dropped, along with spaces.
        Dim c As New CLS_CompaniaInfo With {.Rfc = " AB" & ChrW(&H2013) & "12-3 "}
        Assert.Equal("AB123", c.Rfc)
    End Sub

    <Fact>
    Public Sub EmployeeStartDateRoundTripsAndIsNoDateWhileUnset()
        Dim e As New CLS_EmployeeInfo
        ' An unset start date reads as Date.MinValue.
        Assert.Equal(Date.MinValue, e.FechaInicioRelLaboral)
        e.FechaInicioRelLaboral = #3/4/2020#
        Assert.Equal(#3/4/2020#, e.FechaInicioRelLaboral)
    End Sub

    <Fact>
    Public Sub MenuButtonColumnsAreNamedAsItsProperties()
        ' Every field but Id holds its own name as its value; GetValue(Nothing) works because
        ' these fields are shared.
        Assert.All(GetType(CLS_MenuVisualBotonInfo.FieldName).GetFields().Where(Function(f) f.Name <> "Id"), Sub(f) Assert.Equal(f.Name, f.GetValue(Nothing)))
    End Sub

    <Fact>
    Public Sub ToStringShowsTheName()
        ' ToString returns the name property.
        Assert.Equal("Norte", New CLS_ClientSubsetInfo With {.Nombre = "Norte"}.ToString())
        Assert.Equal("Agenda", New CLS_ScheduleConfigInfo With {.Name = "Agenda"}.ToString())
    End Sub
End Class
