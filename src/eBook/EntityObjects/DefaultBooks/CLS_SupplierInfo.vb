' Holds one supplier record as a plain set of properties, with a nested FieldName class giving
' column names and an eRFCType enum typing the RFCType property. The constructor replaces Nothing
' with String.Empty on most string properties, so they can be read or concatenated without null
' checks. Numeric, Boolean and enum properties keep their language defaults. No other logic is
' present.
Namespace eBook.EntityObjects.DefaultBooks
    Public Class CLS_SupplierInfo
        ''' <summary>
        ''' Every string property except Observaciones and ValInterna is set here, so those two stay
        ''' Nothing until assigned.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            Clave = String.Empty
            RFC = String.Empty
            NombreComercial = String.Empty
            RazonSocial = String.Empty
            Calle = String.Empty
            ' CStr(0) yields "0", so a new supplier's CodigoPostal reads as "0" rather than empty,
            ' unlike every other string set here.
            CodigoPostal = CStr(0)
            NoExterior = String.Empty
            NoInterior = String.Empty
            Referencia = String.Empty
            Colonia = String.Empty
            Localidad = String.Empty
            Municipio = String.Empty
            Estado = String.Empty
            Pais = String.Empty
            Telefono = String.Empty
            Telefono2 = String.Empty
            CveCtaContable = String.Empty
            CveCtaContableExtra = String.Empty
            CveDeptoContableExtra = String.Empty
            Fax = String.Empty
            Web = String.Empty
            Email = String.Empty
        End Sub
        Public Class FieldName
            ''' <summary>
            ''' Unlike the other constants, Id's value does not match its property name: the column
            ''' is "num_doc".
            ''' </summary>
            Public Const Id As String = "num_doc"
            Public Const Clave As String = "Clave"
            Public Const RFC As String = "RFC"
            Public Const NombreComercial As String = "NombreComercial"
            Public Const RazonSocial As String = "RazonSocial"
            Public Const Calle As String = "Calle"
            Public Const NoExterior As String = "NoExterior"
            Public Const NoInterior As String = "NoInterior"
            Public Const Referencia As String = "Referencia"
            Public Const Colonia As String = "Colonia"
            Public Const Localidad As String = "Localidad"
            Public Const Municipio As String = "Municipio"
            Public Const Estado As String = "Estado"
            Public Const Pais As String = "Pais"
            Public Const Telefono As String = "Telefono"
            Public Const Telefono2 As String = "Telefono2"
            Public Const Fax As String = "Fax"
            Public Const Web As String = "Web"
            ''' <summary>
            ''' IdPais has a constant but no property in this class, while EmpresaPadre has a
            ''' property but no constant.
            ''' </summary>
            Public Const IdPais As String = "IdPais"
            Public Const IdEstado As String = "IdEstado"
            Public Const CodigoPostal As String = "CodigoPostal"
            Public Const ParentId As String = "ParentId"
            Public Const IsActive As String = "IsActive"
            Public Const RFCType As String = "RFCType"
            Public Const CoreBusinessId As String = "CoreBusinessId"
            Public Const ExecutiveId As String = "ExecutiveId"
            Public Const MarketSegmentId As String = "MarketSegmentId"
            Public Const Email As String = "Email"
            Public Const CveCtaContable As String = "CveCtaContable"
            Public Const CveCtaContableExtra As String = "CveCtaContableExtra"
            Public Const CveDeptoContableExtra As String = "CveDeptoContableExtra"
            Public Const Observaciones As String = "Observaciones"
            Public Const ValInterna As String = "ValInterna"
        End Class

        ''' <summary>
        ''' The explicit values fix the stored integer for each kind. National is 0, so an RFCType
        ''' that is never assigned reads as National.
        ''' </summary>
        Public Enum eRFCType
            National = 0
            Foreigner = 1
        End Enum

        Public Property Id As Integer
        Public Property Clave As String
        Public Property RFC As String
        Public Property NombreComercial As String
        Public Property RazonSocial As String
        Public Property Calle As String
        Public Property CodigoPostal As String
        Public Property NoExterior As String
        Public Property NoInterior As String
        Public Property Referencia As String
        Public Property Colonia As String
        Public Property Localidad As String
        Public Property Municipio As String
        Public Property Estado As String
        Public Property Pais As String
        Public Property Web As String
        Public Property IdEstado As Integer
        Public Property EmpresaPadre As Integer
        ''' <summary>
        ''' IsActive defaults to False and each Integer property to 0, because the constructor only
        ''' touches string properties.
        ''' </summary>
        Public Property IsActive As Boolean
        Public Property RFCType As eRFCType
        Public Property CoreBusinessId As Integer
        Public Property ExecutiveId As Integer
        Public Property MarketSegmentId As Integer
        Public Property Email As String
        Public Property Fax As String
        Public Property ParentId As Integer
        Public Property Telefono As String
        Public Property Telefono2 As String
        Public Property CveCtaContable As String
        Public Property CveCtaContableExtra As String
        Public Property CveDeptoContableExtra As String
        Public Property Observaciones As String
        Public Property ValInterna As String
    End Class
End Namespace
