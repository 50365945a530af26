' Holds one product's data as plain properties, alongside a nested FieldName class of string
' constants naming the external field that goes with each value. The class has no methods or
' validation, so any reading or writing goes through the properties directly. Id, Code, Name,
' Description, CategoryId, Price and Tax store their values in protected backing fields, which
' lets derived classes read or set them without going through the properties. The default values
' differ by property, so an object that has just been created is not all zeros.
Namespace eBook.EntityObjects.DefaultBooks
Public Class CLS_ProductInfo

    ''' <summary>
    ''' Each constant is usually named after its property, e.g. FieldName.Price is "ValorUnitario"
    ''' for Price. The names do not always match: Taxes sits beside the property Tax, and Id maps to
    ''' "NUM_DOC".
    ''' </summary>
    Public Class FieldName

        Public Const Id As String = "NUM_DOC"
        Public Const Code As String = "Clave"
        Public Const Name As String = "Descripcion"
        Public Const Description As String = "DescripcionLarga"
        Public Const CategoryId As String = "IdCategoria"
        Public Const Price As String = "ValorUnitario"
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


    ''' <summary>
    ''' These auto-properties have no initializer, so they start as Nothing rather than the empty
    ''' string that Code, Name and Description start with.
    ''' </summary>
    Public Property RFCProveedor As String
    Public Property RazonSocialProveedor As String

    ''' <summary>
    ''' m_Id has no initializer, so Id reads 0 until it is assigned.
    ''' </summary>
    Protected m_Id As Long

    Public Property Id As Long
        Get
            Return m_Id
        End Get
        Set(ByVal Value As Long)
            m_Id = Value
        End Set
    End Property

    ''' <summary>
    ''' Starting these string fields at "" means reading Code, Name or Description on a new object
    ''' never returns Nothing, unless a caller assigns Nothing explicitly.
    ''' </summary>
    Protected m_Code As String = ""

    Public Property Code As String
        Get
            Return m_Code
        End Get
        Set(ByVal Value As String)
            m_Code = Value
        End Set
    End Property


    Protected m_Name As String = ""

    Public Property Name As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Protected m_Description As String = ""

    Public Property Description As String
        Get
            Return m_Description
        End Get
        Set(ByVal Value As String)
            m_Description = Value
        End Set
    End Property

    ''' <summary>
    ''' CategoryId starts at -1 rather than 0, so a category that was never assigned differs from
    ''' category 0.
    ''' </summary>
    Protected m_CategoryId As Int32 = -1

    Public Property CategoryId As Int32
        Get
            Return m_CategoryId
        End Get
        Set(ByVal Value As Int32)
            m_CategoryId = Value
        End Set
    End Property

    ''' <summary>
    ''' Price starts at 0D explicitly; m_Tax below has no initializer but also starts at zero.
    ''' </summary>
    Protected m_Price As Decimal = 0D

    Public Property Price As Decimal
        Get
            Return m_Price
        End Get
        Set(ByVal Value As Decimal)
            m_Price = Value
        End Set
    End Property

    Protected m_Tax As Decimal

    Public Property Tax As Decimal
        Get
            Return m_Tax
        End Get
        Set(ByVal Value As Decimal)
            m_Tax = Value
        End Set
    End Property

    ''' <summary>
    ''' CurrencyId is the only numeric auto-property with a non-zero default (1); every other
    ''' numeric property here starts at 0.
    ''' </summary>
    Public Property CurrencyId As Int32 = 1

    ''' <summary>
    ''' Without initializers, these string properties start as Nothing, so callers must handle
    ''' Nothing before using string methods on them.
    ''' </summary>
    Public Property BarCode As String
    Public Property MeasureUnit As String
    Public Property AccountNumber As String
    Public Property PackingUnit As String
    Public Property Group1 As String
    Public Property Group2 As String
    ''' <summary>
    ''' Quantities and Weight use Double, while Price2 through Price4 and the stock and last-price
    ''' values use Decimal.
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
    ''' Both date properties default to Date.MinValue, which is what Nothing means for Date, until
    ''' assigned.
    ''' </summary>
    Public Property LastEntryDate As Date
    Public Property LastOutputPrice As Decimal
    Public Property LastOutputDate As Date
    ''' <summary>
    ''' FactorConversion is stored as a String, not a number, so any arithmetic needs a conversion
    ''' first.
    ''' </summary>
    Public Property FactorConversion As String

    Public Property ClaveIngrediente As String
    ''' <summary>
    ''' PrecioMinimo, PrecioMaximo and IEPS are Double, unlike Price, which is Decimal.
    ''' </summary>
    Public Property PrecioMinimo As Double
    Public Property PrecioMaximo As Double
    Public Property IEPS As Double
    Public Property AfectaExistencia As String
    Public Property ClaveProdServ As String
    Public Property ClaveUnidad As String
    Public Property Descuento As String
    Public Property AgrupadorSAT As String
    ''' <summary>
    ''' ValidaCtaContable is an Int32, whereas the other flag-like value, AfectaExistencia, is a
    ''' String.
    ''' </summary>
    Public Property ValidaCtaContable As Int32

End Class
End Namespace
