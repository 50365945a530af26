' Holds one electronic invoice record in memory and names the database columns it maps to. Every
' public property of the outer class reads or writes its own private storage with no checks,
' conversion or side effects, so a caller gets back exactly what it assigned. The nested
' FieldNames class gives the column names as overridable instance properties, and
' DataBaseFieldName gives them as constants, so code that reads or writes rows can pair each
' entity property with a column name. Nothing here loads, saves or validates data, and no property
' depends on another or on any order of calls.
Namespace Entity
''' <summary>
''' One imported electronic invoice: header data, issuer (Emisor*), recipient (Receptor*), totals,
''' stamps and its detail lines in Detalle. No field is checked on assignment, so empty or Nothing
''' strings and zero amounts are stored as given. Column names for each field live in the nested
''' FieldNames and DataBaseFieldName classes, and both must change together.
''' </summary>
Public Class CLS_gComprobanteInfo
    ''' <summary>
    ''' Defaults to 0 because the class declares no constructor and Integer fields start at zero, so
    ''' a record that was never given a key reads as Id 0.
    ''' </summary>
    Private _Id As Integer
    ''' <summary>
    ''' Also an Integer with no setter logic. Like _Id it reads 0 until assigned, and nothing in
    ''' this class relates it to any other record.
    ''' </summary>
    Private _IdgMaestra As Integer
    ''' <summary>
    ''' Serie and Folio are kept as String, so a folio such as "0012" keeps its leading zeros.
    ''' Sorting by Folio orders it as text, which puts "10" before "9".
    ''' </summary>
    Private _Serie As String
    Private _Folio As String

    ''' <summary>
    ''' Kept as plain text rather than as a Guid, so no format check is made and letter case is
    ''' stored as given. Under the default Option Compare Binary, VB's = compares strings by ordinal
    ''' value, so two UUIDs that differ only in case do not match.
    ''' </summary>
    Private _UUID As String
    ''' <summary>
    ''' Also plain text. A certificate number made of digits is never converted to a number, so its
    ''' full length and any leading zeros are kept.
    ''' </summary>
    Private _NoCertificadoSAT As String
    ''' <summary>
    ''' The DateTime fields are value types. A date that is never set holds DateTime.MinValue, not
    ''' Nothing, so "no date" cannot be told apart from a real value by a null check.
    ''' </summary>
    Private _InvoiceDate As DateTime
    ''' <summary>
    ''' Follows the same DateTime rule as _InvoiceDate. The setter keeps the Kind of the assigned
    ''' value (Local, Utc or Unspecified) without converting it, so comparing it with InvoiceDate
    ''' only gives a meaningful result when both were assigned with the same Kind.
    ''' </summary>
    Private _FechaTimbrado As DateTime

    ''' <summary>
    ''' Nothing and an empty string both stay in the field exactly as assigned. However, VB's =
    ''' operator treats Nothing and "" as equal, while IsNothing tells them apart.
    ''' </summary>
    Private _Confirmacion As String
    ''' <summary>
    ''' Only one relation type and one related UUID fit in this pair, so this class can record just
    ''' one related document per invoice.
    ''' </summary>
    Private _CfdiRelacionadoTipoRelacion As String
    Private _CfdiRelacionadoUUID As String

    ''' <summary>
    ''' Each of the nine issuer fields has a column of identical name in both FieldNames and
    ''' DataBaseFieldName, so name-based mapping holds for this whole block.
    ''' </summary>
    Private _EmisorRFC As String
    Private _EmisorRazonSocial As String
    Private _EmisorCalle As String
    Private _EmisorNoExterior As String
    Private _EmisorColonia As String
    Private _EmisorCodigoPostal As String
    Private _EmisorMunicipio As String
    Private _EmisorEstado As String
    Private _EmisorPais As String

    ''' <summary>
    ''' The receiver block mirrors the issuer fields, adds ReceptorResidenciafiscal, and is followed
    ''' by the two auto-properties below. Every column name here matches its property name exactly,
    ''' except for the casing of ReceptorNumRegIdTrib.
    ''' </summary>
    Private _ReceptorRFC As String
    Private _ReceptorRazonSocial As String
    Private _ReceptorCalle As String
    Private _ReceptorNoExterior As String
    Private _ReceptorColonia As String
    Private _ReceptorCodigoPostal As String
    Private _ReceptorMunicipio As String
    Private _ReceptorEstado As String
    Private _ReceptorPais As String
    Private _ReceptorResidenciafiscal As String
    ''' <summary>
    ''' This is a private auto-property rather than a plain field. The public ReceptorNumregidtrib
    ''' below reads and writes through it, so callers see the same behaviour as for the field-backed
    ''' properties.
    ''' </summary>
    Private Property _ReceptorNumregidtrib As String
    Public Property ReceptorNumregidtrib() As String
        Get
            Return _ReceptorNumregidtrib
        End Get
        Set(value As String)
            _ReceptorNumregidtrib = value
        End Set
    End Property
    ''' <summary>
    ''' Same private auto-property pattern as _ReceptorNumregidtrib; ReceptorUsoCFDI simply passes
    ''' values through.
    ''' </summary>
    Private Property _ReceptorUsoCFDI As String
    Public Property ReceptorUsoCFDI() As String
        Get
            Return _ReceptorUsoCFDI
        End Get
        Set(value As String)
            _ReceptorUsoCFDI = value
        End Set
    End Property
    ''' <summary>
    ''' Payment terms and payment method are stored as free text. No list of allowed codes is
    ''' checked, so any string, including Nothing, is kept.
    ''' </summary>
    Private _CondicionesDePago As String
    Private _FormaDePago As String

    ''' <summary>
    ''' Kept apart from Total and never derived from it. Setting Total to 1160 leaves this text as
    ''' it was, so a caller that changes an amount must also update this wording.
    ''' </summary>
    Private _CantidadConLetra As String

    ''' <summary>
    ''' Amounts are Double, binary floating point, so a value such as 0.1 is not held exactly.
    ''' Checks like Subtotal - Descuento + Iva = Total may differ in the last digits, and
    ''' comparisons need a tolerance. Unset amounts are 0.
    ''' </summary>
    Private _Subtotal As Double
    ''' <summary>
    ''' Descuento and Iva are independent fields. No property recomputes Total from them, so Total
    ''' holds whatever was assigned, even when it disagrees with Subtotal - Descuento + Iva.
    ''' </summary>
    Private _Descuento As Double
    Private _Iva As Double
    ''' <summary>
    ''' As a worked case, 0.1 + 0.2 evaluates to 0.30000000000000004 as a Double, so Subtotal + Iva
    ''' = Total can be False for amounts that look equal on paper. Comparing Math.Abs(a - b) against
    ''' a small tolerance such as 0.005 avoids that.
    ''' </summary>
    Private _Total As Double


    ''' <summary>
    ''' The two stamps are long text values stored whole, with no trimming or length limit in this
    ''' class.
    ''' </summary>
    Private _SelloCFD As String
    Private _SelloSAT As String


    ''' <summary>
    ''' Not created by this class, so Detalle is Nothing until a caller assigns a list. Code that
    ''' loops over the lines must handle Nothing as well as an empty list.
    ''' </summary>
    Private _Detalle As List(Of CLS_gComprobanteDetalleInfo)


    ''' <summary>
    ''' Stored in column "Num_Doc", not "Id". See FieldNames.Id and DataBaseFieldName.Id.
    ''' </summary>
    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property
    Public Property IdgMaestra() As Integer
        Get
            Return _IdgMaestra
        End Get
        Set(ByVal value As Integer)
            _IdgMaestra = value
        End Set
    End Property
    Public Property Serie() As String
        Get
            Return _Serie
        End Get
        Set(ByVal value As String)
            _Serie = value
        End Set
    End Property
    Public Property Folio() As String
        Get
            Return _Folio
        End Get
        Set(ByVal value As String)
            _Folio = value
        End Set
    End Property
    Public Property UUID() As String
        Get
            Return _UUID
        End Get
        Set(ByVal value As String)
            _UUID = value
        End Set
    End Property
    Public Property NoCertificadoSAT() As String
        Get
            Return _NoCertificadoSAT
        End Get
        Set(ByVal value As String)
            _NoCertificadoSAT = value
        End Set
    End Property
    Public Property InvoiceDate() As DateTime
        Get
            Return _InvoiceDate
        End Get
        Set(ByVal value As DateTime)
            _InvoiceDate = value
        End Set
    End Property
    Public Property FechaTimbrado() As DateTime
        Get
            Return _FechaTimbrado
        End Get
        Set(ByVal value As DateTime)
            _FechaTimbrado = value
        End Set
    End Property
    Public Property Confirmacion() As String
        Get
            Return _Confirmacion
        End Get
        Set(ByVal value As String)
            _Confirmacion = value
        End Set
    End Property
    Public Property CfdiRelacionadoTipoRelacion() As String
        Get
            Return _CfdiRelacionadoTipoRelacion
        End Get
        Set(ByVal value As String)
            _CfdiRelacionadoTipoRelacion = value
        End Set
    End Property
    Public Property CfdiRelacionadoUUID() As String
        Get
            Return _CfdiRelacionadoUUID
        End Get
        Set(ByVal value As String)
            _CfdiRelacionadoUUID = value
        End Set
    End Property
    Public Property EmisorRFC() As String
        Get
            Return _EmisorRFC
        End Get
        Set(ByVal value As String)
            _EmisorRFC = value
        End Set
    End Property
    Public Property EmisorRazonSocial() As String
        Get
            Return _EmisorRazonSocial
        End Get
        Set(ByVal value As String)
            _EmisorRazonSocial = value
        End Set
    End Property
    Public Property EmisorCalle() As String
        Get
            Return _EmisorCalle
        End Get
        Set(ByVal value As String)
            _EmisorCalle = value
        End Set
    End Property
    Public Property EmisorNoExterior() As String
        Get
            Return _EmisorNoExterior
        End Get
        Set(ByVal value As String)
            _EmisorNoExterior = value
        End Set
    End Property
    Public Property EmisorColonia() As String
        Get
            Return _EmisorColonia
        End Get
        Set(ByVal value As String)
            _EmisorColonia = value
        End Set
    End Property
    Public Property EmisorCodigoPostal() As String
        Get
            Return _EmisorCodigoPostal
        End Get
        Set(ByVal value As String)
            _EmisorCodigoPostal = value
        End Set
    End Property
    Public Property EmisorMunicipio() As String
        Get
            Return _EmisorMunicipio
        End Get
        Set(ByVal value As String)
            _EmisorMunicipio = value
        End Set
    End Property
    Public Property EmisorEstado() As String
        Get
            Return _EmisorEstado
        End Get
        Set(ByVal value As String)
            _EmisorEstado = value
        End Set
    End Property
    Public Property EmisorPais() As String
        Get
            Return _EmisorPais
        End Get
        Set(ByVal value As String)
            _EmisorPais = value
        End Set
    End Property
    Public Property ReceptorRFC() As String
        Get
            Return _ReceptorRFC
        End Get
        Set(ByVal value As String)
            _ReceptorRFC = value
        End Set
    End Property
    Public Property ReceptorRazonSocial() As String
        Get
            Return _ReceptorRazonSocial
        End Get
        Set(ByVal value As String)
            _ReceptorRazonSocial = value
        End Set
    End Property
    Public Property ReceptorCalle() As String
        Get
            Return _ReceptorCalle
        End Get
        Set(ByVal value As String)
            _ReceptorCalle = value
        End Set
    End Property
    Public Property ReceptorNoExterior() As String
        Get
            Return _ReceptorNoExterior
        End Get
        Set(ByVal value As String)
            _ReceptorNoExterior = value
        End Set
    End Property
    Public Property ReceptorColonia() As String
        Get
            Return _ReceptorColonia
        End Get
        Set(ByVal value As String)
            _ReceptorColonia = value
        End Set
    End Property
    Public Property ReceptorCodigoPostal() As String
        Get
            Return _ReceptorCodigoPostal
        End Get
        Set(ByVal value As String)
            _ReceptorCodigoPostal = value
        End Set
    End Property
    Public Property ReceptorMunicipio() As String
        Get
            Return _ReceptorMunicipio
        End Get
        Set(ByVal value As String)
            _ReceptorMunicipio = value
        End Set
    End Property
    Public Property ReceptorEstado() As String
        Get
            Return _ReceptorEstado
        End Get
        Set(ByVal value As String)
            _ReceptorEstado = value
        End Set
    End Property
    Public Property ReceptorPais() As String
        Get
            Return _ReceptorPais
        End Get
        Set(ByVal value As String)
            _ReceptorPais = value
        End Set
    End Property
    Public Property ReceptorResidenciafiscal() As String
        Get
            Return _ReceptorResidenciafiscal
        End Get
        Set(ByVal value As String)
            _ReceptorResidenciafiscal = value
        End Set
    End Property
    Public Property CondicionesDePago() As String
        Get
            Return _CondicionesDePago
        End Get
        Set(ByVal value As String)
            _CondicionesDePago = value
        End Set
    End Property
    Public Property FormaDePago() As String
        Get
            Return _FormaDePago
        End Get
        Set(ByVal value As String)
            _FormaDePago = value
        End Set
    End Property
    Public Property CantidadConLetra() As String
        Get
            Return _CantidadConLetra
        End Get
        Set(ByVal value As String)
            _CantidadConLetra = value
        End Set
    End Property
    ''' <summary>
    ''' The setter accepts any Double, including negatives, NaN and infinity. None of them is
    ''' rejected, and Descuento, Iva and Total behave the same way.
    ''' </summary>
    Public Property Subtotal() As Double
        Get
            Return _Subtotal
        End Get
        Set(ByVal value As Double)
            _Subtotal = value
        End Set
    End Property
    Public Property Descuento() As Double
        Get
            Return _Descuento
        End Get
        Set(ByVal value As Double)
            _Descuento = value
        End Set
    End Property
    Public Property Iva() As Double
        Get
            Return _Iva
        End Get
        Set(ByVal value As Double)
            _Iva = value
        End Set
    End Property
    Public Property Total() As Double
        Get
            Return _Total
        End Get
        Set(ByVal value As Double)
            _Total = value
        End Set
    End Property
    Public Property SelloCFD() As String
        Get
            Return _SelloCFD
        End Get
        Set(ByVal value As String)
            _SelloCFD = value
        End Set
    End Property
    Public Property SelloSAT() As String
        Get
            Return _SelloSAT
        End Get
        Set(ByVal value As String)
            _SelloSAT = value
        End Set
    End Property
    ''' <summary>
    ''' Get returns the held list itself, not a copy. Adding or removing lines through this
    ''' reference changes this invoice, and Set keeps the caller's list the same way.
    ''' </summary>
    Public Property Detalle() As List(Of CLS_gComprobanteDetalleInfo)
        Get
            Return _Detalle
        End Get
        Set(ByVal value As List(Of CLS_gComprobanteDetalleInfo))
            ' Assigning Nothing leaves the invoice with no lines at all. Assigning another
            ' invoice's list makes both invoices share one list object, so a change made through
            ' either one shows in both.
            _Detalle = value
        End Set
    End Property

    ''' <summary>
    ''' Column names exposed as Overridable instance properties, so a subclass can remap single
    ''' columns. DataBaseFieldName holds the same names as constants, and renaming a column means
    ''' updating both classes. Neither class has an entry for Detalle, because the lines are not a
    ''' column of this record.
    ''' </summary>
    Public Class FieldNames
        ''' <summary>
        ''' The key column is "Num_Doc" even though the property is Id.
        ''' </summary>
        Public Overridable ReadOnly Property Id As String
            Get
                ' These are instance members, so they are read through an object, as in New
                ' CLS_gComprobanteInfo.FieldNames().Id. Each call returns the same literal unless
                ' a subclass overrides it, and an override applies to every caller that holds the
                ' subclass instance.
                Return "Num_Doc"
            End Get
        End Property
        ''' <summary>
        ''' From here on, each returned string equals the name of the matching entity property. The
        ''' exceptions are TipoRelacion, the casing of ReceptorNumRegIdTrib, and six names that have
        ''' no entity property at all.
        ''' </summary>
        Public Overridable ReadOnly Property IdgMaestra As String
            Get
                Return "IdgMaestra"
            End Get
        End Property
        Public Overridable ReadOnly Property Serie As String
            Get
                Return "Serie"
            End Get
        End Property
        Public Overridable ReadOnly Property Folio As String
            Get
                Return "Folio"
            End Get
        End Property
        Public Overridable ReadOnly Property UUID As String
            Get
                Return "UUID"
            End Get
        End Property
        Public Overridable ReadOnly Property NoCertificadoSAT As String
            Get
                Return "NoCertificadoSAT"
            End Get
        End Property
        Public Overridable ReadOnly Property InvoiceDate As String
            Get
                Return "InvoiceDate"
            End Get
        End Property
        Public Overridable ReadOnly Property FechaTimbrado As String
            Get
                Return "FechaTimbrado"
            End Get
        End Property
        Public Overridable ReadOnly Property Confirmacion As String
            Get
                Return "Confirmacion"
            End Get
        End Property
        ''' <summary>
        ''' The column is "TipoRelacion", without the CfdiRelacionado prefix the property carries,
        ''' so name-matching between property and column does not hold here.
        ''' </summary>
        Public Overridable ReadOnly Property CfdiRelacionadoTipoRelacion As String
            Get
                Return "TipoRelacion"
            End Get
        End Property
        Public Overridable ReadOnly Property CfdiRelacionadoUUID As String
            Get
                Return "CfdiRelacionadoUUID"
            End Get
        End Property
        Public Overridable ReadOnly Property EmisorRFC As String
            Get
                Return "EmisorRFC"
            End Get
        End Property
        Public Overridable ReadOnly Property EmisorRazonSocial As String
            Get
                Return "EmisorRazonSocial"
            End Get
        End Property
        Public Overridable ReadOnly Property EmisorCalle As String
            Get
                Return "EmisorCalle"
            End Get
        End Property
        Public Overridable ReadOnly Property EmisorNoExterior As String
            Get
                Return "EmisorNoExterior"
            End Get
        End Property
        Public Overridable ReadOnly Property EmisorColonia As String
            Get
                Return "EmisorColonia"
            End Get
        End Property
        Public Overridable ReadOnly Property EmisorCodigoPostal As String
            Get
                Return "EmisorCodigoPostal"
            End Get
        End Property
        Public Overridable ReadOnly Property EmisorMunicipio As String
            Get
                Return "EmisorMunicipio"
            End Get
        End Property
        Public Overridable ReadOnly Property EmisorEstado As String
            Get
                Return "EmisorEstado"
            End Get
        End Property
        Public Overridable ReadOnly Property EmisorPais As String
            Get
                Return "EmisorPais"
            End Get
        End Property
        Public Overridable ReadOnly Property ReceptorRFC As String
            Get
                Return "ReceptorRFC"
            End Get
        End Property
        Public Overridable ReadOnly Property ReceptorRazonSocial As String
            Get
                Return "ReceptorRazonSocial"
            End Get
        End Property
        Public Overridable ReadOnly Property ReceptorCalle As String
            Get
                Return "ReceptorCalle"
            End Get
        End Property
        Public Overridable ReadOnly Property ReceptorNoExterior As String
            Get
                Return "ReceptorNoExterior"
            End Get
        End Property
        Public Overridable ReadOnly Property ReceptorColonia As String
            Get
                Return "ReceptorColonia"
            End Get
        End Property
        Public Overridable ReadOnly Property ReceptorCodigoPostal As String
            Get
                Return "ReceptorCodigoPostal"
            End Get
        End Property
        Public Overridable ReadOnly Property ReceptorMunicipio As String
            Get
                Return "ReceptorMunicipio"
            End Get
        End Property
        Public Overridable ReadOnly Property ReceptorEstado As String
            Get
                Return "ReceptorEstado"
            End Get
        End Property
        Public Overridable ReadOnly Property ReceptorPais As String
            Get
                Return "ReceptorPais"
            End Get
        End Property
        Public Overridable ReadOnly Property ReceptorResidenciafiscal As String
            Get
                Return "ReceptorResidenciafiscal"
            End Get
        End Property
        ''' <summary>
        ''' Capitalisation differs from the entity property ReceptorNumregidtrib. Any lookup that
        ''' pairs properties with columns by name must compare without case.
        ''' </summary>
        Public Overridable ReadOnly Property ReceptorNumRegIdTrib As String
            Get
                Return "ReceptorNumRegIdTrib"
            End Get
        End Property
        Public Overridable ReadOnly Property ReceptorUsoCFDI As String
            Get
                Return "ReceptorUsoCFDI"
            End Get
        End Property
        ''' <summary>CFDI 4.0's global-information period and months, export key, issuer's acquiring-party attribute and the receiver's fiscal address and regime.</summary>
        Public Overridable ReadOnly Property PeriodicidadSAT As String
            Get
                ' The six names from PeriodicidadSAT through RegimenFiscalReceptor exist only in
                ' FieldNames. CLS_gComprobanteInfo has no property to hold their values, and
                ' DataBaseFieldName has no constant for them, so a caller that reads one gets a
                ' column name with nothing on the entity to copy it into.
                Return "PeriodicidadSAT"
            End Get
        End Property
        Public Overridable ReadOnly Property Meses As String
            Get
                Return "Meses"
            End Get
        End Property
        Public Overridable ReadOnly Property Exportacion As String
            Get
                Return "Exportacion"
            End Get
        End Property
        Public Overridable ReadOnly Property EmisorFacAtrAdquerente As String
            Get
                Return "EmisorFacAtrAdquerente"
            End Get
        End Property
        Public Overridable ReadOnly Property DomicilioFiscalReceptor As String
            Get
                Return "DomicilioFiscalReceptor"
            End Get
        End Property
        Public Overridable ReadOnly Property RegimenFiscalReceptor As String
            Get
                Return "RegimenFiscalReceptor"
            End Get
        End Property
        ''' <summary>
        ''' From CondicionesDePago through SelloSAT, every name matches an entity property name
        ''' exactly.
        ''' </summary>
        Public Overridable ReadOnly Property CondicionesDePago As String
            Get
                Return "CondicionesDePago"
            End Get
        End Property
        Public Overridable ReadOnly Property FormaDePago As String
            Get
                Return "FormaDePago"
            End Get
        End Property
        Public Overridable ReadOnly Property CantidadConLetra As String
            Get
                Return "CantidadConLetra"
            End Get
        End Property
        Public Overridable ReadOnly Property Subtotal As String
            Get
                Return "Subtotal"
            End Get
        End Property
        Public Overridable ReadOnly Property Descuento As String
            Get
                Return "Descuento"
            End Get
        End Property
        Public Overridable ReadOnly Property Iva As String
            Get
                Return "Iva"
            End Get
        End Property
        Public Overridable ReadOnly Property Total As String
            Get
                Return "Total"
            End Get
        End Property
        Public Overridable ReadOnly Property SelloCFD As String
            Get
                Return "SelloCFD"
            End Get
        End Property
        Public Overridable ReadOnly Property SelloSAT As String
            Get
                Return "SelloSAT"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same names as FieldNames, but as Const values. Const values are copied into referencing code
    ''' at compile time, so a change here only reaches other assemblies after they are rebuilt.
    ''' </summary>
    Public Class DataBaseFieldName
        ''' <summary>
        ''' Const values need no instance and can be used wherever a constant expression is
        ''' required, such as attribute arguments or other Const declarations. They cannot be
        ''' overridden, so a subclass of FieldNames that remaps Id does not change what code using
        ''' DataBaseFieldName.Id sees.
        ''' </summary>
        Public Const Id As String = "Num_Doc"
        Public Const IdgMaestra As String = "IdgMaestra"
        Public Const Serie As String = "Serie"
        Public Const Folio As String = "Folio"

        ''' <summary>
        ''' The header constants from Id through Confirmacion follow FieldNames entry for entry,
        ''' with the same text.
        ''' </summary>
        Public Const UUID As String = "UUID"
        Public Const NoCertificadoSAT As String = "NoCertificadoSAT"
        Public Const InvoiceDate As String = "InvoiceDate"
        Public Const FechaTimbrado As String = "FechaTimbrado"
        Public Const Confirmacion As String = "Confirmacion"

        ''' <summary>
        ''' Stored as "TipoRelacion", matching FieldNames.CfdiRelacionadoTipoRelacion; keep the two
        ''' in step.
        ''' </summary>
        Public Const CfdiRelacionadoTipoRelacion As String = "TipoRelacion"
        Public Const CfdiRelacionadoUUID As String = "CfdiRelacionadoUUID"


        ''' <summary>
        ''' The issuer constants equal their FieldNames counterparts character for character.
        ''' </summary>
        Public Const EmisorRFC As String = "EmisorRFC"
        Public Const EmisorRazonSocial As String = "EmisorRazonSocial"
        Public Const EmisorCalle As String = "EmisorCalle"
        Public Const EmisorNoExterior As String = "EmisorNoExterior"
        Public Const EmisorColonia As String = "EmisorColonia"
        Public Const EmisorCodigoPostal As String = "EmisorCodigoPostal"
        Public Const EmisorMunicipio As String = "EmisorMunicipio"
        Public Const EmisorEstado As String = "EmisorEstado"
        Public Const EmisorPais As String = "EmisorPais"

        ''' <summary>
        ''' The receiver constants match FieldNames up to ReceptorUsoCFDI. The six FieldNames-only
        ''' names that follow ReceptorUsoCFDI there have no constant here.
        ''' </summary>
        Public Const ReceptorRFC As String = "ReceptorRFC"
        Public Const ReceptorRazonSocial As String = "ReceptorRazonSocial"
        Public Const ReceptorCalle As String = "ReceptorCalle"
        Public Const ReceptorNoExterior As String = "ReceptorNoExterior"
        Public Const ReceptorColonia As String = "ReceptorColonia"
        Public Const ReceptorCodigoPostal As String = "ReceptorCodigoPostal"
        Public Const ReceptorMunicipio As String = "ReceptorMunicipio"
        Public Const ReceptorEstado As String = "ReceptorEstado"
        Public Const ReceptorPais As String = "ReceptorPais"
        Public Const ReceptorResidenciafiscal As String = "ReceptorResidenciafiscal"
        ''' <summary>
        ''' Note the casing "NumRegIdTrib" against the property ReceptorNumregidtrib.
        ''' </summary>
        Public Const ReceptorNumRegIdTrib As String = "ReceptorNumRegIdTrib"
        Public Const ReceptorUsoCFDI As String = "ReceptorUsoCFDI"

        ''' <summary>
        ''' From CondicionesDePago through SelloSAT, the constants again match both the FieldNames
        ''' values and the entity property names.
        ''' </summary>
        Public Const CondicionesDePago As String = "CondicionesDePago"
        Public Const FormaDePago As String = "FormaDePago"

        Public Const CantidadConLetra As String = "CantidadConLetra"

        ''' <summary>
        ''' These constants only name the amount columns. The values written under them come from
        ''' the Double properties and carry their rounding behaviour.
        ''' </summary>
        Public Const Subtotal As String = "Subtotal"
        Public Const Descuento As String = "Descuento"
        Public Const Iva As String = "Iva"
        Public Const Total As String = "Total"

        Public Const SelloCFD As String = "SelloCFD"
        Public Const SelloSAT As String = "SelloSAT"

    End Class

End Class
End Namespace
