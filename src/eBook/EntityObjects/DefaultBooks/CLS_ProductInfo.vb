' Holds the data of one product as a property bag with no logic, no validation and no required
' call order. Id, Code, Name, Description, CategoryId, Price and Tax store their values in
' Protected fields that derived classes can read or set directly. The remaining members are
' auto-properties. The nested FieldName class pairs most properties with a fixed text key. Option
' Strict On rejects implicit narrowing conversions, so moving values between the Double and
' Decimal members here needs an explicit CDec or CDbl.
Option Strict On


Namespace eBook.EntityObjects.DefaultBooks
    Public Class CLS_ProductInfo
        ''' <summary>
        ''' These two auto-properties have no initializer, so on a new instance they are Nothing
        ''' rather than empty strings, and callers must check for Nothing before using them.
        ''' </summary>
        Public Property RFCProveedor As String
        Public Property RazonSocialProveedor As String

        ''' <summary>
        ''' Protected rather than Private, so a subclass can assign m_Id without going through the
        ''' setter. Its starting value is 0, the Long default.
        ''' </summary>
        Protected m_Id As Long
        Public Property Id() As Long
            Get
                Return m_Id
            End Get

            Set(value As Long)
                m_Id = value
            End Set
        End Property

        ''' <summary>
        ''' Code, Name and Description start as String.Empty, so reading Length on a new instance is
        ''' safe. The setters accept Nothing, though, so that holds only until a caller assigns one.
        ''' </summary>
        Protected m_Code As String = String.Empty
        Public Property Code() As String
            Get
                Return m_Code
            End Get
            Set(value As String)
                m_Code = value
            End Set
        End Property

        Protected m_Name As String = String.Empty
        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(value As String)
                m_Name = value
            End Set
        End Property

        Protected m_Description As String = String.Empty
        Public Property Description() As String
            Get
                Return m_Description
            End Get
            Set(value As String)
                m_Description = value
            End Set
        End Property
        ''' <summary>
        ''' A new instance reports -1 here, not the Integer default of 0, so an unset CategoryId can
        ''' be told apart from one explicitly set to 0.
        ''' </summary>
        Protected m_CategoryId As Integer = -1
        Public Property CategoryId() As Integer
            Get
                Return m_CategoryId
            End Get
            Set(value As Integer)
                m_CategoryId = value
            End Set
        End Property
        Protected m_Price As Decimal = 0D
        Public Property Price() As Decimal
            Get
                Return m_Price
            End Get
            Set(value As Decimal)
                m_Price = value
            End Set
        End Property

        ''' <summary>
        ''' m_Tax has no initializer but still starts at 0, because that is the Decimal default. It
        ''' behaves the same as m_Price's explicit 0D.
        ''' </summary>
        Protected m_Tax As Decimal
        Public Property Tax() As Decimal
            Get
                Return m_Tax
            End Get
            Set(value As Decimal)
                m_Tax = value
            End Set
        End Property
        ''' <summary>
        ''' CurrencyId is the only auto-property with a non-default starting value; a new instance
        ''' reports 1.
        ''' </summary>
        Public Property CurrencyId As Integer = 1
        Public Property BarCode As String
        Public Property MeasureUnit As String
        Public Property AccountNumber As String
        Public Property PackingUnit As String
        Public Property Group1 As String
        Public Property Group2 As String
        ''' <summary>
        ''' Quantities are Double while prices are Decimal. Under Option Strict, a product such as
        ''' Price * QuantityStock does not compile until one side is converted, for example Price *
        ''' CDec(QuantityStock).
        ''' </summary>
        Public Property PackingQuantity As Double
        Public Property MeasureUnitQuantity As Double
        Public Property MinimumQuantity As Double
        Public Property MaximumQuantity As Double
        Public Property Price2 As Decimal
        Public Property Price3 As Decimal
        Public Property Price4 As Decimal
        Public Property Weight As Double
        Public Property ApplicableTaxes As String
        Public Property ApplicableTaxesMultId As Integer
        Public Property MonetaryStock As Decimal
        Public Property QuantityStock As Double
        Public Property LastEntryPrice As Decimal
        ''' <summary>
        ''' Unset Date properties hold Date's default, midnight on 1 January of year 1, not Nothing
        ''' in the reference sense.
        ''' </summary>
        Public Property LastEntryDate As Date
        Public Property LastOutputPrice As Decimal
        Public Property LastOutputDate As Date
        Public Property FactorConversion As String
        Public Property ClaveIngrediente As String
        ''' <summary>
        ''' PrecioMinimo, PrecioMaximo and IEPS are Double, unlike Price through Price4, so
        ''' comparing them with a Decimal price needs a conversion.
        ''' </summary>
        Public Property PrecioMinimo As Double
        Public Property PrecioMaximo As Double
        Public Property IEPS As Double
        ''' <summary>
        ''' AfectaExistencia and Descuento are typed as String, so any numeric or yes/no reading of
        ''' them is up to the caller.
        ''' </summary>
        Public Property AfectaExistencia As String
        Public Property ClaveProdServ As String
        Public Property ClaveUnidad As String
        Public Property Descuento As String
        Public Property AgrupadorSAT As String
        Public Property ValidaCtaContable As Integer

        ''' <summary>
        ''' Each constant is a text key for the property of the same name. Id maps to NUM_DOC and
        ''' Price maps to ValorUnitario, so the keys cannot be derived from the property names.
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const Code As String = "Clave"
            Public Const Name As String = "Descripcion"
            Public Const Description As String = "DescripcionLarga"
            Public Const CategoryId As String = "IdCategoria"
            Public Const Price As String = "ValorUnitario"
            ''' <summary>
            ''' Tax has no constant of its own; its key sits under Taxes as Impuesto.
            ''' ApplicableTaxes uses Impuestos, which differs by one letter.
            ''' </summary>
            Public Const Taxes As String = "Impuesto"
            Public Const CurrencyId As String = "IdMoneda"
            Public Const BarCode As String = "CodigoProducto"
            Public Const MeasureUnit As String = "Medida"
            Public Const AccountNumber As String = "CveCtaContable"
            Public Const PackingUnit As String = "Empaque"
            Public Const Group1 As String = "Agrupacion1"
            Public Const Group2 As String = "Agrupacion2"
            Public Const PackingQuantity As String = "CanEmp"
            Public Const MeasureUnitQuantity As String = "CanUM"
            Public Const MinimumQuantity As String = "CantidadMinima"
            Public Const MaximumQuantity As String = "CantidadMaxima"
            Public Const Price2 As String = "PrecioDeVenta2"
            Public Const Price3 As String = "PrecioDeVenta3"
            Public Const Price4 As String = "PrecioDeVenta4"
            Public Const Weight As String = "Peso"
            Public Const ApplicableTaxes As String = "Impuestos"
            Public Const ApplicableTaxesMultId As String = "Impuestos_multid"
            Public Const MonetaryStock As String = "Exis_TeorC"
            Public Const QuantityStock As String = "Exis_TeorU"
            Public Const LastEntryPrice As String = "Ult_Prec"
            Public Const LastEntryDate As String = "fha_ent"
            Public Const LastOutputPrice As String = "Ult_Prsa"
            Public Const LastOutputDate As String = "fhaSal"
            Public Const FactorConversion As String = "factor_con"
            Public Const ClaveIngrediente As String = "Cve_Ingred"
            ''' <summary>
            ''' From here on, every key except ValidaCtaContable's neighbours is written exactly as
            ''' its property name, unlike the mapped keys above.
            ''' </summary>
            Public Const RazonSocialProveedor As String = "RazonSocialProveedor"
            Public Const RFCProveedor As String = "RFCProveedor"
            Public Const PrecioMinimo As String = "PrecioMinimo"
            Public Const PrecioMaximo As String = "PrecioMaximo"
            Public Const IEPS As String = "IEPS"
            Public Const AfectaExistencia As String = "AfectaExistencia"
            Public Const AgrupadorSAT As String = "AgrupadorSAT"
            Public Const ClaveProdServ As String = "ClaveProdServ"
            Public Const ClaveUnidad As String = "ClaveUnidad"
            Public Const Descuento As String = "Descuento"
            Public Const ValidaCtaContable As String = "ValidaCtaContable"
        End Class
    End Class
End Namespace
