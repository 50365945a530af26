''' <summary>
''' Mutable holder for one invoice. Every property stores and returns values as given, with no
''' validation, rounding or recalculation of totals. Keeping amounts, taxes, folio and status flags
''' consistent is left to the code that fills the object. The nested FieldName lists the column
''' names used to read header and line rows.
''' </summary>
Public Class CLS_OperacionInfo

    ''' <summary>
    ''' Every backing field is Protected, so a derived class can read or overwrite it directly
    ''' without going through the matching property. The properties add no checks of their own, so a
    ''' value written either way is stored exactly as given.
    ''' </summary>
    Protected m_ID As Integer
    ''' <summary>
    ''' FechaFactura and InvoiceDate are two separate Date fields. Setting one leaves the other as
    ''' it was, so an invoice can carry two different dates, or a real date in one and Date.MinValue
    ''' in the other.
    ''' </summary>
    Protected m_FechaFactura As Date
    ''' <summary>
    ''' Both strings start empty. Their header columns are "FormaDePago" and "CondicionesPago", so
    ''' only the second matches its property name. The EnumFieldsHead captions "FormaPago" and
    ''' "CondicionesPago" both follow the property names.
    ''' </summary>
    Protected m_FormaPago, m_CondicionesPago As String
    ''' <summary>
    ''' MetodoPago follows the same split. The header column is "MetodoDePago", while the
    ''' EnumFieldsHead caption is "MetodoPago".
    ''' </summary>
    Protected m_MetodoPago As String
    ''' <summary>
    ''' MotivoDescuento is free text stored apart from DescuentoImporte and DescuentoPorciento.
    ''' Setting an amount of 0 does not clear the reason, and setting a reason does not imply any
    ''' amount.
    ''' </summary>
    Protected m_MotivoDescuento As String
    ''' <summary>
    ''' Moneda and Paridad are independent. Changing Moneda from one currency code to another leaves
    ''' Paridad at whatever rate it held before, for example the starting 1.
    ''' </summary>
    Protected m_Moneda As String
    Protected m_Paridad As Decimal
    ''' <summary>
    ''' Three strings on one declaration, each starting empty. Their header columns shorten the
    ''' names to "NoDeOrden", "NoControl" and "NoRemision", while the EnumFieldsHead captions keep
    ''' the property names NumeroOrden, NumeroControl and NumeroRemision.
    ''' </summary>
    Protected m_NumeroOrden, m_NumeroControl, m_NumeroRemision As String
    Protected m_Departamento As String
    ''' <summary>
    ''' Invoice-level customs data, all three held as strings that start empty. FieldName.Header
    ''' lists no column for them. The like-named columns "Pedimento", "FhaPedimento" and "Aduana"
    ''' appear only in FieldName.Detail, for line rows.
    ''' </summary>
    Protected m_Pedimento, m_FechaPedimento, m_Aduana As String
    ''' <summary>
    ''' The receiver and the delivery party have separate header columns. EntregarA has
    ''' "EntregarAClave" through "EntregarAEstado", apart from the receiver's "ClaveCliente",
    ''' "RazonSocial" and address columns, so filling one object from a row does not fill the other.
    ''' </summary>
    Protected m_RECEPTOR As CLS_ClienteInfo
    Protected m_ENTREGARa As CLS_ClienteInfo
    Protected m_SUCURSAL As CLS_SurcursalInfo
    ''' <summary>
    ''' Amounts and percentages sit side by side with no link between them. Setting
    ''' DescuentoPorciento to 10 on a Subtotal of 500 leaves DescuentoImporte at 0 until a caller
    ''' stores 50 itself.
    ''' </summary>
    Protected m_SubTotal, m_DescuentoPorciento, m_DescuentoImporte As Decimal
    ''' <summary>
    ''' The constructor sets IepsPorciento and IepsImporte to 0. IvaRetenido and IsrRetenido get no
    ''' assignment there, but as Decimal fields they also read 0 on a new instance.
    ''' </summary>
    Protected m_IepsPorciento, m_IepsImporte, m_IvaRetenido, m_IsrRetenido As Decimal
    ''' <summary>
    ''' m_IvaPorciento backs TasaIva and m_IvaImporte backs TotalIva. With TasaIva at 16 and
    ''' Subtotal at 100, TotalIva still reads 0 until a caller stores 16.
    ''' </summary>
    Protected m_IvaPorciento, m_IvaImporte As Decimal
    ''' <summary>
    ''' m_Total backs TotalImporte. GranTotal has its own field, so the two totals can hold
    ''' different values, and neither setter touches the other.
    ''' </summary>
    Protected m_Total As Decimal
    ''' <summary>
    ''' The ISH rate and amount start at 0. Their header columns "ISHPorciento" and "ISHImporte"
    ''' match the property names exactly.
    ''' </summary>
    Protected m_ISHPorciento, m_ISHImporte As Decimal
    ''' <summary>
    ''' The retained local tax fields use an underscore prefix instead of m_. The constructor starts
    ''' the description as an empty string and the rate and amount at 0.
    ''' </summary>
    Protected _ImpLocRetenidoDesc As String
    Protected _ImpLocRetenidoTasa As Decimal
    Protected _ImpLocRetenidoImporte As Decimal
    ''' <summary>
    ''' Propina is a Decimal that starts at 0 and is stored apart from m_Total. Storing a tip of 20
    ''' on an invoice whose TotalImporte is 100 leaves TotalImporte at 100.
    ''' </summary>
    Protected m_Propina As Decimal
#Region "Impuestos Locales Trasladados"
    ''' <summary>
    ''' The transferred local tax trio mirrors the retained one. A new instance has an empty
    ''' description, rate 0 and amount 0, and each value changes only through its own property.
    ''' </summary>
    Protected _ImpLocTrasladoDescripcion As String
    Protected _ImpLocTrasladoTasa As Decimal
    Protected _ImpLocTrasladoImporte As Decimal
#End Region 'Impuestos Locales Trasladados
    ''' <summary>
    ''' Invoice lines. Starts as an empty list, never Nothing, until a caller assigns Nothing
    ''' through Detalle.
    ''' </summary>
    Protected m_DETALLE As List(Of CLS_OperacionDetalleInfo)
    ''' <summary>
    ''' PDFFile is plain text that starts empty. This class never opens, reads or checks anything at
    ''' that value.
    ''' </summary>
    Protected m_PDFFile As String
    ''' <summary>
    ''' Pago is a String, not an amount, unlike Propina and the totals. Its header column is "Pago".
    ''' </summary>
    Protected m_Pago As String
    ''' <summary>
    ''' m_cvectacontable backs CveCtaContable. The auto-property CveCtaContablePago keeps its own
    ''' hidden value, so the two account strings are independent even though both start empty.
    ''' </summary>
    Protected m_cvectacontable As String

    Protected m_CCE As List(Of Entity.CLS_ComercioExteriorInfo)
    Protected m_Saldo As Decimal
    Protected m_Liquidado As Decimal
    ''' <summary>
    ''' GenPago and GenNotaAnticipo are plain flags that start False. Nothing in this class reads
    ''' them or acts on them.
    ''' </summary>
    Protected m_GenPago As Boolean
    Protected m_GenNotaAnticipo As Boolean
    ''' <summary>
    ''' The two environmental tax values share one declaration. The constructor leaves them at the
    ''' Decimal default, so both start at 0.
    ''' </summary>
    Protected m_ImpSanAmbientalPorciento As Decimal, m_ImpSanAmbientalImporte As Decimal
    ''' <summary>
    ''' ImpuestosLocales is a single String kept apart from the ImpLocRetenido and ImpLocTraslado
    ''' members. Storing text here fills none of them, and setting them does not change this string.
    ''' </summary>
    Protected m_ImpuestosLocales As String
    ''' <summary>
    ''' Per-rate taxable bases and their IVA amounts. All start at 0 and are set only by callers.
    ''' </summary>
    Protected m_TotalGravable_0 As Decimal,
            m_TotalGravable_10 As Decimal,
            m_TotalGravable_15 As Decimal,
            m_TotalIva_10 As Decimal,
            m_TotalIva_15 As Decimal

    ''' <summary>
    ''' The special discount, Castigo and FalsoManejo pairs all start at 0. FieldName.Header has no
    ''' column for any of the six, while EnumFieldsHead has a caption for each.
    ''' </summary>
    Protected m_DescuentoEspecialImporte, m_DescuentoEspecialPorciento As Decimal
    Protected m_CastigoImporte, m_CastigoPorciento As Decimal
    Protected m_FalsoManejoImporte, m_FalsoManejoPorciento As Decimal

    ''' <summary>
    ''' m_SumaOferta backs the plural SumaOfertas property. Header has a "SumaHoja" column but none
    ''' for SumaOfertas, while EnumFieldsHead has captions for both.
    ''' </summary>
    Protected m_SumaOferta, m_SumaHoja As Decimal

    ''' <summary>
    ''' Backs TipoComprobante. It starts as a new CLS_TipoComprobanteInfo, so a new instance already
    ''' has a type object before any caller assigns one.
    ''' </summary>
    Protected m_TYPEdoc As CLS_TipoComprobanteInfo

    ''' <summary>
    ''' Backs Impuestos and starts as an empty list. The invoice-level IEPS, IVA and retention
    ''' amounts are stored in separate fields and are not summed from this list.
    ''' </summary>
    Protected m_IMPUESTOS As List(Of CLS_ImpuestoInfo)

    Protected m_SERIE As CLS_SerieInfo

    ''' <summary>
    ''' Observaciones1 to Observaciones25 each map one property to one field, and all start empty.
    ''' The number-one name differs in three places: the first header column is "Observaciones", the
    ''' first EnumFieldsHead caption is "Observaciones1", and the first line column is
    ''' "ObservacionesDET".
    ''' </summary>
    Protected m_Observaciones1 As String
    Protected m_Observaciones2 As String
    Protected m_Observaciones3 As String
    Protected m_Observaciones4 As String
    Protected m_Observaciones5 As String
    Protected m_Observaciones6 As String
    Protected m_Observaciones7 As String
    Protected m_Observaciones8 As String
    Protected m_Observaciones9 As String
    Protected m_Observaciones10 As String

    Protected m_Observaciones11 As String
    Protected m_Observaciones12 As String
    Protected m_Observaciones13 As String
    Protected m_Observaciones14 As String
    Protected m_Observaciones15 As String
    Protected m_Observaciones16 As String
    Protected m_Observaciones17 As String
    Protected m_Observaciones18 As String
    Protected m_Observaciones19 As String
    Protected m_Observaciones20 As String

    Protected m_Observaciones21 As String
    Protected m_Observaciones22 As String
    Protected m_Observaciones23 As String
    Protected m_Observaciones24 As String
    Protected m_Observaciones25 As String

    ''' <summary>
    ''' ExtraNumerico1 to ExtraNumerico10 start at 0. Header columns and EnumFieldsHead captions
    ''' share the plain names "ExtraNumerico1" to "ExtraNumerico10", while line columns use
    ''' "ExtraNumericoDET1" to "ExtraNumericoDET10".
    ''' </summary>
    Protected m_ExtraNumerico1 As Decimal
    Protected m_ExtraNumerico2 As Decimal
    Protected m_ExtraNumerico3 As Decimal
    Protected m_ExtraNumerico4 As Decimal
    Protected m_ExtraNumerico5 As Decimal
    Protected m_ExtraNumerico6 As Decimal
    Protected m_ExtraNumerico7 As Decimal
    Protected m_ExtraNumerico8 As Decimal
    Protected m_ExtraNumerico9 As Decimal
    Protected m_ExtraNumerico10 As Decimal

    ''' <summary>
    ''' IsGenerated starts False and is stored as given. This class does not derive it from UUID,
    ''' FechaTimbrado or any other member.
    ''' </summary>
    Protected m_IsGenerated As Boolean
    ''' <summary>
    ''' FolioSerie and FolioNumber are both strings, so whatever text the caller stores, including
    ''' leading zeros, is kept as is.
    ''' </summary>
    Protected m_FolioSerie As String
    Protected m_FolioNumber As String
    Protected m_InvoiceDate As Date
    ''' <summary>
    ''' BookId starts at 0 and BookName starts empty. The two are not tied, so changing BookId
    ''' leaves BookName as it was.
    ''' </summary>
    Protected m_BookId As Integer
    Protected m_BookName As String
    Protected m_SerieId As Integer

    Protected m_CfdBookId As Integer
    Protected m_CfdId As Integer
    Protected m_UUID As String

    Protected m_TipoRelacionCFDIRelacionado As String
    Protected m_UUIDCFDIRelacionado As String
    Protected m_ResidenciaFiscal As String
    Protected m_NumRegIdTrib As String
    Protected m_UsoCFDI As String

    Protected m_FechaTimbrado As Date
    ''' <summary>
    ''' IsProgramado is a lone flag here. The header also lists "Periodicidad", "SiguienteFecha" and
    ''' "UltimaEjecucion" columns, but no property of this class holds those values.
    ''' </summary>
    Protected m_IsProgramado As Boolean
    Protected m_IsPaid As Boolean
    Protected m_PaidOn As Date
    Protected m_IsCancelled As Boolean
    Protected m_CancelledOn As String
    Protected m_IsCancelledonSAT As Boolean
    Protected m_CancelledonSAT As String

    ''' <summary>
    ''' Ruta, AgenteNombre and AgenteClave start empty. The header lists no column for any of them,
    ''' while EnumFieldsHead has a caption for each.
    ''' </summary>
    Protected m_Ruta As String
    Protected m_AgenteNombre As String
    Protected m_AgenteClave As String
    ''' <summary>
    ''' m_Impresiones is an Integer, but the Impresiones property is typed String, so every read and
    ''' every write through the property converts between text and number.
    ''' </summary>
    Protected m_Impresiones As Integer

    ''' <summary>
    ''' NumCtaPago starts empty. Its header column and its EnumFieldsHead caption both use the text
    ''' "NumCtaPago".
    ''' </summary>
    Protected m_NumCtaPago As String
    ''' <summary>
    ''' The four original-folio members mix types. The amount is Decimal, the serie and folio are
    ''' String, and the date is Date; they start at 0, empty, empty and Date.MinValue. Their header
    ''' columns shorten "Original" to "Orig".
    ''' </summary>
    Protected m_MontoFolioFiscalOriginal As Decimal
    Protected m_SerieFolioFiscalOriginal As String
    Protected m_FolioFiscalOriginal As String
    Protected m_FechaFolioFiscalOriginal As Date

    Protected m_IsEspecial As Boolean

    Protected m_Complemento As CLS_ComplementoInfo

    'CFDI 3.3
    Protected m_Version As String
    Protected m_Confirmacion As String
    ''' <summary>
    ''' The invoice-level ClaveProdServ and ClaveUnidad start empty. FieldName.Detail uses the same
    ''' column text "ClaveProdServ" and "ClaveUnidad" for line rows, while Header lists neither.
    ''' </summary>
    Protected m_ClaveProdServ As String
    Protected m_ClaveUnidad As String
    ''' <summary>
    ''' GranTotal gets no assignment in the constructor and starts at 0, the same starting value
    ''' that TotalImporte gets through m_Total.
    ''' </summary>
    Protected m_GranTotal As Decimal
    ''' <summary>
    ''' EstadoPagado is an Integer that starts at 0. Any value is accepted, and it has its own
    ''' header column, "EstadoPagado".
    ''' </summary>
    Protected m_EstadoPagado As Integer
    ''' <summary>
    ''' IDCliente is an Integer kept apart from Receptor. Replacing the Receptor object does not
    ''' change IDCliente, and setting IDCliente does not change Receptor.
    ''' </summary>
    Protected m_IDCliente As Integer
    ''' <summary>
    ''' Gives most strings a defined start (usually empty), amounts 0 and flags False. Members not
    ''' assigned here keep the type default: Version, Confirmacion and ImpuestosLocales start as
    ''' Nothing; Saldo, Liquidado, CfdBookId, CfdId, IvaRetenido, IsrRetenido, SumaOfertas, SumaHoja
    ''' and the ImpSanAmbiental pair start at 0; IsEspecial and GenNotaAnticipo start False.
    ''' </summary>
    Public Sub New()
        m_Moneda = String.Empty
        ' Paridad starts at 1, the neutral rate. An amount of 250 multiplied by 1 stays 250, where
        ' 0 would zero any amount multiplied by it.
        m_Paridad = 1
        ' CveCtaContablePago is an auto-property, so this assignment goes through its setter.
        ' cxcFolioPoliza and cxcFolioPolizaCanc get no such assignment and start as Nothing.
        CveCtaContablePago = String.Empty
        m_ID = 0
        ' Nothing for a Date gives Date.MinValue. An unset FechaFactura, InvoiceDate,
        ' FechaTimbrado, PaidOn or FechaFolioFiscalOriginal therefore reads as that value, not as
        ' a missing date, and must be compared against it.
        m_FechaFactura = Nothing
        m_FormaPago = String.Empty
        m_CondicionesPago = String.Empty
        m_MotivoDescuento = String.Empty
        m_MetodoPago = String.Empty
        m_Paridad = 1
        m_NumeroOrden = String.Empty
        m_NumeroControl = String.Empty
        m_NumeroRemision = String.Empty
        m_Pedimento = String.Empty
        m_FechaPedimento = String.Empty
        m_Aduana = String.Empty
        ' New instances carry this department name. Callers that want no department must clear it
        ' explicitly.
        m_Departamento = "Depto General"
        ' The per-rate buckets start at 0 together with Subtotal. On a new instance, adding
        ' TotalGravado0, TotalGravado10 and TotalGravado15 gives 0, which matches Subtotal only
        ' because nothing has been set yet.
        m_SubTotal = 0
        m_TotalGravable_0 = 0
        m_TotalGravable_10 = 0
        m_TotalGravable_15 = 0
        m_TotalIva_10 = 0
        m_TotalIva_15 = 0

        m_IepsPorciento = 0
        m_IepsImporte = 0
        m_IvaPorciento = 0

        m_IvaImporte = 0
        m_Total = 0
        m_DescuentoImporte = 0
        m_DescuentoPorciento = 0

        m_DescuentoEspecialImporte = 0
        m_DescuentoEspecialPorciento = 0
        m_CastigoImporte = 0
        m_CastigoPorciento = 0
        m_FalsoManejoImporte = 0
        m_FalsoManejoPorciento = 0


        m_ISHPorciento = 0
        m_ISHImporte = 0
        _ImpLocRetenidoDesc = String.Empty
        _ImpLocRetenidoTasa = 0
        _ImpLocRetenidoImporte = 0
        m_Propina = 0
        _ImpLocTrasladoDescripcion = String.Empty
        _ImpLocTrasladoTasa = 0
        _ImpLocTrasladoImporte = 0

        ' Sucursal, Receptor and EntregarA each get their own empty object, so a new instance can
        ' be read through them without a Nothing check. EntregarA is a separate object from
        ' Receptor, not the same reference.
        m_SUCURSAL = New CLS_SurcursalInfo
        m_RECEPTOR = New CLS_ClienteInfo
        m_ENTREGARa = New CLS_ClienteInfo

        ' Detalle and Impuestos start as empty lists, so an invoice with no lines loops zero times
        ' instead of failing on Nothing.
        m_DETALLE = New List(Of CLS_OperacionDetalleInfo)
        m_TYPEdoc = New CLS_TipoComprobanteInfo
        m_IMPUESTOS = New List(Of CLS_ImpuestoInfo)
        ' Serie starts as Nothing, while the other reference members get fresh objects. Check for
        ' Nothing before reading anything through Serie.
        m_SERIE = Nothing

        m_Observaciones1 = String.Empty
        m_Observaciones2 = String.Empty
        m_Observaciones3 = String.Empty
        m_Observaciones4 = String.Empty
        m_Observaciones5 = String.Empty
        m_Observaciones6 = String.Empty
        m_Observaciones7 = String.Empty
        m_Observaciones8 = String.Empty
        m_Observaciones9 = String.Empty
        m_Observaciones10 = String.Empty

        m_Observaciones11 = String.Empty
        m_Observaciones12 = String.Empty
        m_Observaciones13 = String.Empty
        m_Observaciones14 = String.Empty
        m_Observaciones15 = String.Empty
        m_Observaciones16 = String.Empty
        m_Observaciones17 = String.Empty
        m_Observaciones18 = String.Empty
        m_Observaciones19 = String.Empty
        m_Observaciones20 = String.Empty

        m_Observaciones21 = String.Empty
        m_Observaciones22 = String.Empty
        m_Observaciones23 = String.Empty
        m_Observaciones24 = String.Empty
        m_Observaciones25 = String.Empty

        m_ExtraNumerico1 = 0
        m_ExtraNumerico2 = 0
        m_ExtraNumerico3 = 0
        m_ExtraNumerico4 = 0
        m_ExtraNumerico5 = 0
        m_ExtraNumerico6 = 0
        m_ExtraNumerico7 = 0
        m_ExtraNumerico8 = 0
        m_ExtraNumerico9 = 0
        m_ExtraNumerico10 = 0
        m_IsGenerated = False
        m_FolioSerie = String.Empty
        ' Assigning the number 0 to this String field converts it to the text "0". A new instance
        ' therefore reads FolioNumber as "0" while FolioSerie reads empty, so a test for an empty
        ' folio number does not see a new instance as unnumbered.
        m_FolioNumber = 0
        m_InvoiceDate = Nothing
        m_BookId = 0
        m_BookName = String.Empty
        m_SerieId = 0

        m_UUID = String.Empty

        ' Complementos
        m_TipoRelacionCFDIRelacionado = Nothing
        ' These related-document and foreign-residence fields start as Nothing, while most strings
        ' here start empty. Callers must test for Nothing as well as for an empty string.
        m_UUIDCFDIRelacionado = Nothing
        m_ResidenciaFiscal = Nothing
        m_NumRegIdTrib = Nothing
        ' UsoCFDI is assigned again as String.Empty further down in this constructor, so a new
        ' instance reports an empty string here, not Nothing.
        m_UsoCFDI = Nothing

        m_FechaTimbrado = Nothing
        m_IsProgramado = False
        m_IsPaid = False
        m_PaidOn = Nothing
        m_IsCancelled = False
        m_CancelledOn = String.Empty
        m_IsCancelledonSAT = False
        m_CancelledonSAT = String.Empty
        m_Ruta = String.Empty
        m_AgenteNombre = String.Empty
        m_AgenteClave = String.Empty
        ' The field starts at 0, which the String-typed Impresiones property returns as the text
        ' "0".
        m_Impresiones = 0

        m_NumCtaPago = String.Empty
        m_MontoFolioFiscalOriginal = 0
        m_SerieFolioFiscalOriginal = String.Empty
        m_FolioFiscalOriginal = String.Empty
        m_FechaFolioFiscalOriginal = Nothing

        m_PDFFile = String.Empty
        m_Pago = String.Empty
        m_cvectacontable = String.Empty
        ' Complemento and CCE start as Nothing, not as an empty object or an empty list, so code
        ' that reads them must test for Nothing first.
        m_Complemento = Nothing
        m_CCE = Nothing

        'CFDI 3.3
        m_ClaveProdServ = String.Empty
        m_ClaveUnidad = String.Empty
        m_UsoCFDI = String.Empty

        m_GenPago = False
        m_EstadoPagado = 0
        m_IDCliente = 0
    End Sub
    ''' <summary>
    ''' Id stores any Integer, including 0 or a negative number, and nothing here checks it against
    ''' other invoices.
    ''' </summary>
    Property Id() As Integer
        Get
            Return m_ID
        End Get
        Set(value As Integer)
            m_ID = value
        End Set
    End Property
    Property FechaFactura() As Date
        Get
            Return m_FechaFactura
        End Get
        Set(value As Date)
            m_FechaFactura = value
        End Set
    End Property
    Property FormaPago() As String
        Get
            Return m_FormaPago
        End Get
        Set(value As String)
            m_FormaPago = value
        End Set
    End Property
    Property CondicionesPago() As String
        Get
            Return m_CondicionesPago
        End Get
        Set(value As String)
            m_CondicionesPago = value
        End Set
    End Property
    Property MotivoDescuento() As String
        Get
            Return m_MotivoDescuento
        End Get
        Set(value As String)
            m_MotivoDescuento = value
        End Set
    End Property
    Property MetodoPago() As String
        Get
            Return m_MetodoPago
        End Get
        Set(value As String)
            m_MetodoPago = value
        End Set
    End Property

    Property NumeroOrden() As String
        Get
            Return m_NumeroOrden
        End Get
        Set(value As String)
            m_NumeroOrden = value
        End Set
    End Property
    Property NumeroControl() As String
        Get
            Return m_NumeroControl
        End Get
        Set(value As String)
            m_NumeroControl = value
        End Set
    End Property
    ''' <summary>
    ''' NumeroRemision is typed Object while m_NumeroRemision is a String, so the setter converts
    ''' what it receives to text. A number 12 is stored and read back as "12". The getter returns
    ''' that String as an Object, so callers convert it back before using it as text. A value that
    ''' cannot be converted to String throws InvalidCastException in the setter.
    ''' </summary>
    Property NumeroRemision() As Object
        Get
            Return m_NumeroRemision
        End Get
        Set(value As Object)
            m_NumeroRemision = value
        End Set
    End Property
    Property Pedimento() As String
        Get
            Return m_Pedimento
        End Get
        Set(value As String)
            m_Pedimento = value
        End Set
    End Property
    ''' <summary>
    ''' Held as text, not as a Date, so its format is whatever the caller stores.
    ''' </summary>
    Property FechaPedimento() As String
        Get
            Return m_FechaPedimento
        End Get
        Set(value As String)
            m_FechaPedimento = value
        End Set
    End Property
    Property Aduana() As String
        Get
            Return m_Aduana
        End Get
        Set(value As String)
            m_Aduana = value
        End Set
    End Property

    ''' <summary>
    ''' Starts empty; no default currency code is supplied.
    ''' </summary>
    Property Moneda() As String
        Get
            Return m_Moneda
        End Get
        Set(value As String)
            m_Moneda = value
        End Set
    End Property
    ''' <summary>
    ''' Accepts any value, including 0 or a negative rate; nothing here checks it.
    ''' </summary>
    Property Paridad() As Decimal
        Get
            Return m_Paridad
        End Get
        Set(value As Decimal)
            m_Paridad = value
        End Set
    End Property

    Property Departamento() As String
        Get
            Return m_Departamento
        End Get
        Set(value As String)
            m_Departamento = value
        End Set
    End Property

    ''' <summary>
    ''' Saldo and Liquidado do not adjust each other. Storing 300 in Liquidado on an invoice whose
    ''' Saldo is 1000 leaves Saldo at 1000. Their header columns "Saldo" and "Liquidado" match the
    ''' property names.
    ''' </summary>
    Property Saldo() As Decimal
        Get
            Return m_Saldo
        End Get
        Set(value As Decimal)
            m_Saldo = value
        End Set
    End Property
    Property Liquidado() As Decimal
        Get
            Return m_Liquidado
        End Get
        Set(value As Decimal)
            m_Liquidado = value
        End Set
    End Property
    Property TipoRelacionCFDIRelacionado() As String
        Get
            Return Me.m_TipoRelacionCFDIRelacionado
        End Get
        Set(value As String)
            Me.m_TipoRelacionCFDIRelacionado = value
        End Set
    End Property
    Property UUIDCFDIRelacionado() As String
        Get
            Return Me.m_UUIDCFDIRelacionado
        End Get
        Set(value As String)
            Me.m_UUIDCFDIRelacionado = value
        End Set
    End Property
    Property ResidenciaFiscal() As String
        Get
            Return Me.m_ResidenciaFiscal
        End Get
        Set(value As String)
            Me.m_ResidenciaFiscal = value
        End Set
    End Property
    Property NumRegIdTrib() As String
        Get
            Return Me.m_NumRegIdTrib
        End Get
        Set(value As String)
            Me.m_NumRegIdTrib = value
        End Set
    End Property
    Property UsoCFDI() As String
        Get
            Return Me.m_UsoCFDI
        End Get
        Set(value As String)
            Me.m_UsoCFDI = value
        End Set
    End Property


    ''' <summary>
    ''' Shares m_SUCURSAL with ExpedidoEn; a value set through either property is seen through both.
    ''' </summary>
    Property Sucursal() As CLS_SurcursalInfo
        Get
            Return m_SUCURSAL
        End Get
        Set(value As CLS_SurcursalInfo)
            m_SUCURSAL = value
        End Set
    End Property
    ''' <summary>
    ''' ExpedidoEn is a second name for Sucursal. Both read and write m_SUCURSAL, so setting one
    ''' replaces what the other returns.
    ''' </summary>
    Property ExpedidoEn() As CLS_SurcursalInfo
        Get
            Return m_SUCURSAL
        End Get
        Set(value As CLS_SurcursalInfo)
            m_SUCURSAL = value
        End Set
    End Property
    ''' <summary>
    ''' Receptor and EntregarA are separate objects, so setting one does not change the other.
    ''' </summary>
    Property Receptor() As CLS_ClienteInfo
        Get
            Return m_RECEPTOR
        End Get
        Set(value As CLS_ClienteInfo)
            m_RECEPTOR = value
        End Set
    End Property
    Property EntregarA() As CLS_ClienteInfo
        Get
            Return m_ENTREGARa
        End Get
        Set(value As CLS_ClienteInfo)
            m_ENTREGARa = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the list itself, not a copy, so adding or removing lines through it changes this
    ''' invoice. The setter stores the given reference as is, including Nothing.
    ''' </summary>
    Property Detalle() As List(Of CLS_OperacionDetalleInfo)
        Get
            Return m_DETALLE
        End Get
        Set(value As List(Of CLS_OperacionDetalleInfo))
            m_DETALLE = value
        End Set
    End Property

    Property TipoComprobante() As CLS_TipoComprobanteInfo
        Get
            Return m_TYPEdoc
        End Get
        Set(ByVal value As CLS_TipoComprobanteInfo)
            m_TYPEdoc = value
        End Set
    End Property

    ''' <summary>
    ''' Same reference behaviour as Detalle: the caller's list is stored and returned directly, and
    ''' Nothing is accepted.
    ''' </summary>
    Property Impuestos() As List(Of CLS_ImpuestoInfo)
        Get
            Return m_IMPUESTOS
        End Get
        Set(ByVal value As List(Of CLS_ImpuestoInfo))
            m_IMPUESTOS = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as Nothing; a new instance has no Serie object.
    ''' </summary>
    Property Serie() As CLS_SerieInfo
        Get
            Return m_SERIE
        End Get
        Set(ByVal value As CLS_SerieInfo)
            m_SERIE = value
        End Set
    End Property

    ''' <summary>
    ''' Header has no "Subtotal" column, while EnumFieldsHead has a "Subtotal" caption. Code that
    ''' fills this property from a header row must use another column name.
    ''' </summary>
    Property Subtotal() As Decimal
        Get
            Return m_SubTotal
        End Get
        Set(ByVal value As Decimal)
            m_SubTotal = value
        End Set
    End Property

    ''' <summary>
    ''' The TotalGravado buckets and the TotalIva buckets are stored independently of Subtotal and
    ''' TotalIva. No setter here updates one from another.
    ''' </summary>
    Property TotalGravado0() As Decimal
        Get
            Return m_TotalGravable_0
        End Get
        Set(ByVal value As Decimal)
            m_TotalGravable_0 = value
        End Set
    End Property

    ''' <summary>
    ''' The per-rate bases are read from the header columns "Gravable0", "Gravable10" and
    ''' "Gravable15", while their EnumFieldsHead captions keep the property names TotalGravado0 to
    ''' TotalGravado15.
    ''' </summary>
    Property TotalGravado10() As Decimal
        Get
            Return m_TotalGravable_10
        End Get
        Set(ByVal value As Decimal)
            m_TotalGravable_10 = value
        End Set
    End Property

    Property TotalGravado15() As Decimal
        Get
            Return m_TotalGravable_15
        End Get
        Set(ByVal value As Decimal)
            m_TotalGravable_15 = value
        End Set
    End Property

    ''' <summary>
    ''' TasaIva reads and writes m_IvaPorciento; the property name differs from the field name.
    ''' </summary>
    Property TasaIva() As Decimal
        Get
            Return m_IvaPorciento
        End Get
        Set(ByVal value As Decimal)
            m_IvaPorciento = value
        End Set
    End Property

    ''' <summary>
    ''' The per-rate IVA amounts use the header columns "Iva10" and "Iva15", and the captions
    ''' "TotalIva10" and "TotalIva15".
    ''' </summary>
    Property TotalIva10() As Decimal
        Get
            Return m_TotalIva_10
        End Get
        Set(ByVal value As Decimal)
            m_TotalIva_10 = value
        End Set
    End Property

    Property TotalIva15() As Decimal
        Get
            Return m_TotalIva_15
        End Get
        Set(ByVal value As Decimal)
            m_TotalIva_15 = value
        End Set
    End Property

    ''' <summary>
    ''' TotalIva is backed by m_IvaImporte. Nothing here recomputes it from TotalIva10, TotalIva15
    ''' or the lines, so the code that fills the object keeps them consistent.
    ''' </summary>
    Property TotalIva() As Decimal
        Get
            Return m_IvaImporte
        End Get
        Set(ByVal value As Decimal)
            m_IvaImporte = value
        End Set
    End Property

    ''' <summary>
    ''' m_Total is already a Decimal, so CDec returns it unchanged. A stored 1160.50 reads back as
    ''' 1160.50.
    ''' </summary>
    Property TotalImporte() As Decimal
        Get
            Return CDec(m_Total)
        End Get
        Set(ByVal value As Decimal)
            m_Total = value
        End Set
    End Property

    ''' <summary>
    ''' The header names this column "IepsPorcentaje" under two constants. The EnumFieldsHead
    ''' caption "IepsPorciento" matches the property name, not that column text.
    ''' </summary>
    Property IepsPorciento() As Decimal
        Get
            Return m_IepsPorciento
        End Get
        Set(ByVal value As Decimal)
            m_IepsPorciento = value
        End Set
    End Property

    Property IepsImporte() As Decimal
        Get
            Return m_IepsImporte
        End Get
        Set(ByVal value As Decimal)
            m_IepsImporte = value
        End Set
    End Property

    ''' <summary>
    ''' The retention amounts use the header columns "RetencionISR" and "RetencionIVA", whose word
    ''' order is the reverse of the property names IsrRetenido and IvaRetenido.
    ''' </summary>
    Property IsrRetenido() As Decimal
        Get
            Return m_IsrRetenido
        End Get
        Set(ByVal value As Decimal)
            m_IsrRetenido = value
        End Set
    End Property

    Property IvaRetenido() As Decimal
        Get
            Return m_IvaRetenido
        End Get
        Set(ByVal value As Decimal)
            m_IvaRetenido = value
        End Set
    End Property

    ''' <summary>
    ''' The header has two discount columns, "Descuento" and "deDescuento", while this property's
    ''' caption is "DescuentoImporte". Column and caption texts must be kept apart when reading.
    ''' </summary>
    Property DescuentoImporte() As Decimal
        Get
            Return m_DescuentoImporte
        End Get
        Set(ByVal value As Decimal)
            m_DescuentoImporte = value
        End Set
    End Property

    Property DescuentoPorciento() As Decimal
        Get
            Return m_DescuentoPorciento
        End Get
        Set(ByVal value As Decimal)
            m_DescuentoPorciento = value
        End Set
    End Property

    Property DescuentoEspecialImporte() As Decimal
        Get
            Return m_DescuentoEspecialImporte
        End Get
        Set(ByVal value As Decimal)
            m_DescuentoEspecialImporte = value
        End Set
    End Property

    Property DescuentoEspecialPorciento() As Decimal
        Get
            Return m_DescuentoEspecialPorciento
        End Get
        Set(ByVal value As Decimal)
            m_DescuentoEspecialPorciento = value
        End Set
    End Property

    Property CastigoImporte() As Decimal
        Get
            Return Me.m_CastigoImporte
        End Get
        Set(value As Decimal)
            Me.m_CastigoImporte = value
        End Set
    End Property
    Property CastigoPorciento() As Decimal
        Get
            Return Me.m_CastigoPorciento
        End Get
        Set(value As Decimal)
            Me.m_CastigoPorciento = value
        End Set
    End Property

    Property FalsoManejoImporte() As Decimal
        Get
            Return Me.m_FalsoManejoImporte
        End Get
        Set(value As Decimal)
            Me.m_FalsoManejoImporte = value
        End Set
    End Property

    Property FalsoManejoPorciento() As Decimal
        Get
            Return Me.m_FalsoManejoPorciento
        End Get
        Set(value As Decimal)
            Me.m_FalsoManejoPorciento = value
        End Set
    End Property

    Property SumaOfertas() As Decimal
        Get
            Return Me.m_SumaOferta
        End Get
        Set(value As Decimal)
            Me.m_SumaOferta = value
        End Set
    End Property

    Property SumaHoja() As Decimal
        Get
            Return Me.m_SumaHoja
        End Get
        Set(value As Decimal)
            Me.m_SumaHoja = value
        End Set
    End Property

    Property Observaciones1() As String
        Get
            Return m_Observaciones1
        End Get
        Set(ByVal value As String)
            m_Observaciones1 = value
        End Set
    End Property

    Property Observaciones2() As String
        Get
            Return m_Observaciones2
        End Get
        Set(ByVal value As String)
            m_Observaciones2 = value
        End Set
    End Property

    Property Observaciones3() As String
        Get
            Return m_Observaciones3
        End Get
        Set(ByVal value As String)
            m_Observaciones3 = value
        End Set
    End Property

    Property Observaciones4() As String
        Get
            Return m_Observaciones4
        End Get
        Set(ByVal value As String)
            m_Observaciones4 = value
        End Set
    End Property

    Property Observaciones5() As String
        Get
            Return m_Observaciones5
        End Get
        Set(ByVal value As String)
            m_Observaciones5 = value
        End Set
    End Property

    Property ExtraNumerico1() As Decimal
        Get
            Return m_ExtraNumerico1
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico1 = value
        End Set
    End Property
    Property ExtraNumerico2() As Decimal
        Get
            Return m_ExtraNumerico2
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico2 = value
        End Set
    End Property
    Property ExtraNumerico3() As Decimal
        Get
            Return m_ExtraNumerico3
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico3 = value
        End Set
    End Property
    Property ExtraNumerico4() As Decimal
        Get
            Return m_ExtraNumerico4
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico4 = value
        End Set
    End Property
    Property ExtraNumerico5() As Decimal
        Get
            Return m_ExtraNumerico5
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico5 = value
        End Set
    End Property

    Property IsGenerated As Boolean
        Get
            Return m_IsGenerated
        End Get
        Set(value As Boolean)
            m_IsGenerated = value
        End Set
    End Property
    ''' <summary>
    ''' FolioSerie is stored apart from the Serie object. Setting Serie does not change FolioSerie,
    ''' and the reverse holds too.
    ''' </summary>
    Property FolioSerie As String
        Get
            Return m_FolioSerie
        End Get
        Set(value As String)
            m_FolioSerie = value
        End Set
    End Property
    ''' <summary>
    ''' FolioNumber is text, so numeric order needs parsing. Compared as strings, "10" sorts before
    ''' "9".
    ''' </summary>
    Property FolioNumber As String
        Get
            Return m_FolioNumber
        End Get
        Set(value As String)
            m_FolioNumber = value
        End Set
    End Property
    Property InvoiceDate As Date
        Get
            Return m_InvoiceDate
        End Get
        Set(value As Date)
            m_InvoiceDate = value
        End Set
    End Property
    Property BookId As Integer
        Get
            Return m_BookId
        End Get
        Set(value As Integer)
            m_BookId = value
        End Set
    End Property
    Property BookName As String
        Get
            Return m_BookName
        End Get
        Set(value As String)
            m_BookName = value
        End Set
    End Property
    ''' <summary>
    ''' CfdBookId and CfdId are kept apart from BookId and SerieId. The constructor does not assign
    ''' them, so they start at 0.
    ''' </summary>
    Property CfdBookId() As Integer
        Get
            Return m_CfdBookId
        End Get
        Set(value As Integer)
            m_CfdBookId = value
        End Set
    End Property
    Property CfdId() As Integer
        Get
            Return m_CfdId
        End Get
        Set(value As Integer)
            m_CfdId = value
        End Set
    End Property

    Property Ruta() As String
        Get
            Return m_Ruta
        End Get
        Set(value As String)
            m_Ruta = value
        End Set
    End Property
    Property AgenteClave() As String
        Get
            Return m_AgenteClave
        End Get
        Set(value As String)
            m_AgenteClave = value
        End Set
    End Property
    Property AgenteNombre() As String
        Get
            Return m_AgenteNombre
        End Get
        Set(value As String)
            m_AgenteNombre = value
        End Set
    End Property
    ''' <summary>
    ''' The getter turns the stored Integer 3 into "3", and the setter turns "3" back into 3.
    ''' Setting text that is not a number, such as "abc", throws InvalidCastException.
    ''' </summary>
    Property Impresiones() As String
        Get
            Return m_Impresiones
        End Get
        Set(value As String)
            m_Impresiones = value
        End Set
    End Property
    Property IsEspecial() As Boolean
        Get
            Return m_IsEspecial
        End Get
        Set(value As Boolean)
            m_IsEspecial = value
        End Set
    End Property
    Property ISHPorciento() As Decimal
        Get
            Return m_ISHPorciento
        End Get
        Set(ByVal value As Decimal)
            m_ISHPorciento = value
        End Set
    End Property
    Property ISHImporte() As Decimal
        Get
            Return m_ISHImporte
        End Get
        Set(ByVal value As Decimal)
            m_ISHImporte = value
        End Set
    End Property

#Region "Impuestos Locales Retenidos"

    Property ImpLocRetenidoDescripcion() As String
        Get
            Return Me._ImpLocRetenidoDesc
        End Get
        Set(value As String)
            Me._ImpLocRetenidoDesc = value
        End Set
    End Property

    Property ImpLocRetenidoTasa() As Decimal
        Get
            Return Me._ImpLocRetenidoTasa
        End Get
        Set(value As Decimal)
            Me._ImpLocRetenidoTasa = value
        End Set
    End Property

    Property ImpLocRetenidoImporte() As Decimal
        Get
            Return Me._ImpLocRetenidoImporte
        End Get
        Set(value As Decimal)
            Me._ImpLocRetenidoImporte = value
        End Set
    End Property

#End Region 'Impuestos Locales Retenidos

#Region "Impuestos Locales Trasladados"

    Property ImpLocTrasladoDescripcion() As String
        Get
            Return Me._ImpLocTrasladoDescripcion
        End Get
        Set(value As String)
            Me._ImpLocTrasladoDescripcion = value
        End Set
    End Property

    Property ImpLocTrasladoTasa() As Decimal
        Get
            Return Me._ImpLocTrasladoTasa
        End Get
        Set(value As Decimal)
            Me._ImpLocTrasladoTasa = value
        End Set
    End Property

    Property ImpLocTrasladoImporte() As Decimal
        Get
            Return Me._ImpLocTrasladoImporte
        End Get
        Set(value As Decimal)
            Me._ImpLocTrasladoImporte = value
        End Set
    End Property

#End Region 'Impuestos Locales Trasladados

    ''' <summary>
    ''' Starts as an empty string, not Nothing, unlike UUIDCFDIRelacionado.
    ''' </summary>
    Property UUID() As String
        Get
            Return m_UUID
        End Get
        Set(value As String)
            m_UUID = value
        End Set
    End Property
    Property FechaTimbrado() As Date
        Get
            Return m_FechaTimbrado
        End Get
        Set(value As Date)
            m_FechaTimbrado = value
        End Set
    End Property
    Property IsProgramado As Boolean
        Get
            Return m_IsProgramado
        End Get
        Set(value As Boolean)
            m_IsProgramado = value
        End Set
    End Property

    ''' <summary>
    ''' IsPaid, PaidOn, Saldo, Liquidado and EstadoPagado are separate values, and this class
    ''' derives none of them from another.
    ''' </summary>
    Property IsPaid As Boolean
        Get
            Return m_IsPaid
        End Get
        Set(value As Boolean)
            m_IsPaid = value
        End Set
    End Property
    ''' <summary>
    ''' PaidOn is a Date while the cancellation dates are Strings. An unset PaidOn is Date.MinValue,
    ''' not empty text.
    ''' </summary>
    Property PaidOn As Date
        Get
            Return m_PaidOn
        End Get
        Set(value As Date)
            m_PaidOn = value
        End Set
    End Property
    ''' <summary>
    ''' Version and Confirmacion are not assigned in the constructor and start as Nothing.
    ''' </summary>
    Property Version() As String
        Get
            Return Me.m_Version
        End Get
        Set(value As String)
            Me.m_Version = value
        End Set
    End Property
    Property Confirmacion() As String
        Get
            Return Me.m_Confirmacion
        End Get
        Set(value As String)
            Me.m_Confirmacion = value
        End Set
    End Property
    Property ClaveProdServ() As String
        Get
            Return Me.m_ClaveProdServ
        End Get
        Set(value As String)
            Me.m_ClaveProdServ = value
        End Set
    End Property
    Property ClaveUnidad() As String
        Get
            Return Me.m_ClaveUnidad
        End Get
        Set(value As String)
            Me.m_ClaveUnidad = value
        End Set
    End Property
    Property IsCancelled As Boolean
        Get
            Return m_IsCancelled
        End Get
        Set(value As Boolean)
            m_IsCancelled = value
        End Set
    End Property
    ''' <summary>
    ''' CancelledOn is a String, not a Date, and starts empty. Any parsing or formatting of it is
    ''' left to the caller.
    ''' </summary>
    Property CancelledOn As String
        Get
            Return m_CancelledOn
        End Get
        Set(value As String)
            m_CancelledOn = value
        End Set
    End Property

    ''' <summary>
    ''' IsCancelledonSAT is independent of IsCancelled. Setting one never changes the other or
    ''' either cancellation string.
    ''' </summary>
    Property IsCancelledonSAT As Boolean
        Get
            Return m_IsCancelledonSAT
        End Get
        Set(value As Boolean)
            m_IsCancelledonSAT = value
        End Set
    End Property
    ''' <summary>
    ''' Like CancelledOn, a String that starts empty rather than a Date.
    ''' </summary>
    Property CancelledOnSAT As String
        Get
            Return m_CancelledonSAT
        End Get
        Set(value As String)
            m_CancelledonSAT = value
        End Set
    End Property
    Property NumCtaPago() As String
        Get
            Return Me.m_NumCtaPago
        End Get
        Set(value As String)
            Me.m_NumCtaPago = value
        End Set
    End Property
    Property FolioFiscalOriginal As String
        Get
            Return m_FolioFiscalOriginal
        End Get
        Set(value As String)
            m_FolioFiscalOriginal = value
        End Set
    End Property
    Property SerieFolioFiscalOriginal() As String
        Get
            Return m_SerieFolioFiscalOriginal
        End Get
        Set(value As String)
            m_SerieFolioFiscalOriginal = value
        End Set
    End Property
    Property FechaFolioFiscalOriginal() As Date
        Get
            Return m_FechaFolioFiscalOriginal
        End Get
        Set(value As Date)
            m_FechaFolioFiscalOriginal = value
        End Set
    End Property
    Property MontoFolioFiscalOriginal() As Decimal
        Get
            Return Me.m_MontoFolioFiscalOriginal
        End Get
        Set(value As Decimal)
            Me.m_MontoFolioFiscalOriginal = value
        End Set
    End Property


    ''' <summary>
    ''' Observaciones6 to Observaciones10 and ExtraNumerico6 to ExtraNumerico10 are declared after
    ''' the original-folio block rather than beside the first five. Their order in the class has no
    ''' effect on how they behave.
    ''' </summary>
    Property Observaciones6() As String
        Get
            Return m_Observaciones6
        End Get
        Set(ByVal value As String)
            m_Observaciones6 = value
        End Set
    End Property

    Property Observaciones7() As String
        Get
            Return m_Observaciones7
        End Get
        Set(ByVal value As String)
            m_Observaciones7 = value
        End Set
    End Property

    Property Observaciones8() As String
        Get
            Return m_Observaciones8
        End Get
        Set(ByVal value As String)
            m_Observaciones8 = value
        End Set
    End Property

    Property Observaciones9() As String
        Get
            Return m_Observaciones9
        End Get
        Set(ByVal value As String)
            m_Observaciones9 = value
        End Set
    End Property

    Property Observaciones10() As String
        Get
            Return m_Observaciones10
        End Get
        Set(ByVal value As String)
            m_Observaciones10 = value
        End Set
    End Property

    Property ExtraNumerico6() As Decimal
        Get
            Return m_ExtraNumerico6
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico6 = value
        End Set
    End Property

    Property ExtraNumerico7() As Decimal
        Get
            Return m_ExtraNumerico7
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico7 = value
        End Set
    End Property

    Property ExtraNumerico8() As Decimal
        Get
            Return m_ExtraNumerico8
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico8 = value
        End Set
    End Property

    Property ExtraNumerico9() As Decimal
        Get
            Return m_ExtraNumerico9
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico9 = value
        End Set
    End Property

    Property ExtraNumerico10() As Decimal
        Get
            Return m_ExtraNumerico10
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico10 = value
        End Set
    End Property

    Property PDFFile As String
        Get
            Return m_PDFFile
        End Get
        Set(value As String)
            m_PDFFile = value
        End Set
    End Property
    Property Pago As String
        Get
            Return m_Pago
        End Get
        Set(value As String)
            m_Pago = value
        End Set
    End Property
    ''' <summary>
    ''' Starts as Nothing; the setter also accepts Nothing.
    ''' </summary>
    Property Complemento() As CLS_ComplementoInfo
        Get
            Return m_Complemento
        End Get
        Set(value As CLS_ComplementoInfo)
            m_Complemento = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by m_cvectacontable, which the constructor sets to an empty string.
    ''' </summary>
    Property CveCtaContable() As String
        Get
            Return m_cvectacontable
        End Get
        Set(value As String)
            m_cvectacontable = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as Nothing rather than an empty list. The getter returns the stored list itself.
    ''' </summary>
    Property CCE() As List(Of Entity.CLS_ComercioExteriorInfo)
        Get
            Return Me.m_CCE
        End Get
        Set(value As List(Of Entity.CLS_ComercioExteriorInfo))
            Me.m_CCE = value
        End Set
    End Property
    ''' <summary>
    ''' Starts False.
    ''' </summary>
    Property GenPago As Boolean
        Get
            Return m_GenPago
        End Get
        Set(value As Boolean)
            m_GenPago = value
        End Set
    End Property

    Property Propina() As Decimal
        Get
            Return m_Propina
        End Get
        Set(ByVal value As Decimal)
            m_Propina = value
        End Set
    End Property
    Property GranTotal() As Decimal
        Get
            Return Me.m_GranTotal
        End Get
        Set(value As Decimal)
            Me.m_GranTotal = value
        End Set
    End Property
    Property EstadoPagado() As Integer
        Get
            Return Me.m_EstadoPagado
        End Get
        Set(value As Integer)
            Me.m_EstadoPagado = value
        End Set
    End Property
    ''' <summary>
    ''' Both environmental tax properties have header columns whose text matches the property names,
    ''' "ImpSanAmbientalPorciento" and "ImpSanAmbientalImporte". EnumFieldsHead has no caption for
    ''' either.
    ''' </summary>
    Property ImpSanAmbientalPorciento() As Decimal
        Get
            Return m_ImpSanAmbientalPorciento
        End Get
        Set(ByVal value As Decimal)
            m_ImpSanAmbientalPorciento = value
        End Set
    End Property
    Property ImpSanAmbientalImporte() As Decimal
        Get
            Return m_ImpSanAmbientalImporte
        End Get
        Set(ByVal value As Decimal)
            m_ImpSanAmbientalImporte = value
        End Set
    End Property
    ''' <summary>
    ''' Not assigned in the constructor, so it starts as Nothing, not as an empty string.
    ''' </summary>
    Property ImpuestosLocales() As String
        Get
            Return m_ImpuestosLocales
        End Get
        Set(ByVal value As String)
            m_ImpuestosLocales = value
        End Set
    End Property
    ''' <summary>
    ''' These auto-properties have no explicit field. Of the three, the constructor assigns only
    ''' CveCtaContablePago.
    ''' </summary>
    Public Property cxcFolioPoliza As String
    Public Property CveCtaContablePago() As String
    ''' <summary>
    ''' cxcFolioPoliza and cxcFolioPolizaCanc have header columns with exactly their own names. Both
    ''' values start as Nothing, so a row that lacks these columns leaves them Nothing rather than
    ''' empty.
    ''' </summary>
    Public Property cxcFolioPolizaCanc As String

    ''' <summary>
    ''' EnumFieldsHead has captions only for Observaciones1 to Observaciones10. No caption exists
    ''' for Observaciones11 to Observaciones25, although the header has columns for all of them.
    ''' </summary>
    Property Observaciones11() As String
        Get
            Return m_Observaciones11
        End Get
        Set(ByVal value As String)
            m_Observaciones11 = value
        End Set
    End Property
    Property Observaciones12() As String
        Get
            Return m_Observaciones12
        End Get
        Set(ByVal value As String)
            m_Observaciones12 = value
        End Set
    End Property
    Property Observaciones13() As String
        Get
            Return m_Observaciones13
        End Get
        Set(ByVal value As String)
            m_Observaciones13 = value
        End Set
    End Property
    Property Observaciones14() As String
        Get
            Return m_Observaciones14
        End Get
        Set(ByVal value As String)
            m_Observaciones14 = value
        End Set
    End Property
    Property Observaciones15() As String
        Get
            Return m_Observaciones15
        End Get
        Set(ByVal value As String)
            m_Observaciones15 = value
        End Set
    End Property
    Property Observaciones16() As String
        Get
            Return m_Observaciones16
        End Get
        Set(ByVal value As String)
            m_Observaciones16 = value
        End Set
    End Property
    Property Observaciones17() As String
        Get
            Return m_Observaciones17
        End Get
        Set(ByVal value As String)
            m_Observaciones17 = value
        End Set
    End Property
    Property Observaciones18() As String
        Get
            Return m_Observaciones18
        End Get
        Set(ByVal value As String)
            m_Observaciones18 = value
        End Set
    End Property
    Property Observaciones19() As String
        Get
            Return m_Observaciones19
        End Get
        Set(ByVal value As String)
            m_Observaciones19 = value
        End Set
    End Property
    Property Observaciones20() As String
        Get
            Return m_Observaciones20
        End Get
        Set(ByVal value As String)
            m_Observaciones20 = value
        End Set
    End Property
    Property Observaciones21() As String
        Get
            Return m_Observaciones21
        End Get
        Set(ByVal value As String)
            m_Observaciones21 = value
        End Set
    End Property
    Property Observaciones22() As String
        Get
            Return m_Observaciones22
        End Get
        Set(ByVal value As String)
            m_Observaciones22 = value
        End Set
    End Property
    Property Observaciones23() As String
        Get
            Return m_Observaciones23
        End Get
        Set(ByVal value As String)
            m_Observaciones23 = value
        End Set
    End Property
    Property Observaciones24() As String
        Get
            Return m_Observaciones24
        End Get
        Set(ByVal value As String)
            m_Observaciones24 = value
        End Set
    End Property
    Property Observaciones25() As String
        Get
            Return m_Observaciones25
        End Get
        Set(ByVal value As String)
            m_Observaciones25 = value
        End Set
    End Property
    ''' <summary>
    ''' Not assigned in the constructor, so it starts False.
    ''' </summary>
    Property GenNotaAnticipo() As Boolean
        Get
            ' GenNotaAnticipo has a header column, "GenNotaAnticipo", while GenPago has none in
            ' FieldName.Header.
            Return m_GenNotaAnticipo
        End Get
        Set(value As Boolean)
            m_GenNotaAnticipo = value
        End Set
    End Property
    ''' <summary>
    ''' The header keeps "IDCliente" and "ClaveCliente" as two separate columns. This property holds
    ''' only the first, as an Integer.
    ''' </summary>
    Property IDCliente() As Integer
        Get
            Return m_IDCliente
        End Get
        Set(value As Integer)
            m_IDCliente = value
        End Set
    End Property

    ''' <summary>
    ''' Column names for reading invoice rows. A constant's name does not always match its column
    ''' text, for example Observaciones, ImpLocRetenidoDesc and TOT_IvaImporteDET. Look columns up
    ''' by the constant's value.
    ''' </summary>
    Public Class FieldName

        ''' <summary>
        ''' Column names for invoice line rows.
        ''' </summary>
        Public Class Detail
            ''' <summary>
            ''' Detail.Id is "Num_Doc" and Header.Id is "NUM_DOC"; they differ only in case. Any
            ''' lookup that compares names case-sensitively needs the exact spelling.
            ''' </summary>
            Public Const Id As String = "Num_Doc"
            ''' <summary>
            ''' Line rows carry both "ClaveProducto" and "ClaveProdServ" as separate columns, so
            ''' each constant reads a different value.
            ''' </summary>
            Public Const ClaveProducto As String = "ClaveProducto"
            Public Const Medida As String = "Medida"
            Public Const Codigo As String = "Codigo"
            Public Const Descripcion As String = "Descripcion"
            Public Const Cantidad As String = "Cantidad"
            ''' <summary>
            ''' Line rows have three IVA-related columns with different texts: "IVA",
            ''' "IvaPorcientoDET" and "IvaImporteDET". Each constant reads only its own column.
            ''' </summary>
            Public Const IVA As String = "IVA"
            Public Const CantIVADet As String = "CantIVADet"
            Public Const ValorUnitario As String = "ValorUnitario"
            ''' <summary>
            ''' The line discount percentage column is "PorcDstoDet", separate from the line
            ''' discount amount column "DescuentoDET".
            ''' </summary>
            Public Const PorcentajeDescuento As String = "PorcDstoDet"
            ''' <summary>
            ''' Same column text as CantIVADet, so both constants read one value.
            ''' </summary>
            Public Const CantidadIVACalculado As String = "CantIVADet"
            Public Const Importe As String = "Importe"
            Public Const Observaciones As String = "ObservacionesDET"
            ''' <summary>
            ''' Two separate flag columns on each line row, one per constant, each with its own
            ''' name.
            ''' </summary>
            Public Const ExcluirDelCFD As String = "ExcluirDelCFD"
            Public Const ExcluirDeImpresion As String = "ExcluirDeImpresion"
            Public Const Pedimento As String = "Pedimento"
            Public Const FhaPedimento As String = "FhaPedimento"
            ''' <summary>
            ''' AduanaPedimento reads the plain "Aduana" column.
            ''' </summary>
            Public Const AduanaPedimento As String = "Aduana"
            Public Const CuentaPredial As String = "CuentaPredial"
            Public Const DescripcionLarga As String = "DescripcionLarga"
            Public Const Observaciones2 As String = "ObservacionesDET2"
            Public Const Observaciones3 As String = "ObservacionesDET3"
            Public Const Observaciones4 As String = "ObservacionesDET4"
            Public Const Observaciones5 As String = "ObservacionesDET5"
            Public Const Observaciones6 As String = "ObservacionesDET6"
            Public Const Observaciones7 As String = "ObservacionesDET7"
            Public Const Observaciones8 As String = "ObservacionesDET8"
            Public Const Observaciones9 As String = "ObservacionesDET9"
            Public Const Observaciones10 As String = "ObservacionesDET10"
            ''' <summary>
            ''' Line-level extra and note columns carry a DET suffix, which keeps them distinct from
            ''' the header's ExtraNumerico and Observaciones columns of the same number.
            ''' </summary>
            Public Const ExtraNumerico1 As String = "ExtraNumericoDET1"
            Public Const ExtraNumerico2 As String = "ExtraNumericoDET2"
            Public Const ExtraNumerico3 As String = "ExtraNumericoDET3"
            Public Const ExtraNumerico4 As String = "ExtraNumericoDET4"
            Public Const ExtraNumerico5 As String = "ExtraNumericoDET5"
            Public Const ExtraNumerico6 As String = "ExtraNumericoDET6"
            Public Const ExtraNumerico7 As String = "ExtraNumericoDET7"
            Public Const ExtraNumerico8 As String = "ExtraNumericoDET8"
            Public Const ExtraNumerico9 As String = "ExtraNumericoDET9"
            Public Const ExtraNumerico10 As String = "ExtraNumericoDET10"
            ''' <summary>
            ''' These three columns end in a mixed-case "Det" suffix, unlike the upper-case "DET"
            ''' used by most line columns. A case-sensitive lookup has to use each constant's exact
            ''' text.
            ''' </summary>
            Public Const NumeroCajaTarimas As String = "NoCajaTarimaDet"
            Public Const CodigoBarrasCaja As String = "CodBarraCajaDet"
            Public Const SucursalDistribuir As String = "SucDistribDet"
            Public Const NumeroDeSerie As String = "NumeroDeSerie"
            Public Const PrecioOferta As String = "PrecioOferta"
            Public Const PrecioDescuento As String = "PrecioDescuento"
            ''' <summary>
            ''' Line tax columns carry the "DET" suffix. The header's IEPS columns are
            ''' "IepsPorcentaje" and "IepsImporte" without it, and the header has no column for line
            ''' IEPS retention.
            ''' </summary>
            Public Const IepsPorcentaje As String = "IepsPorcentajeDET"
            Public Const IepsImporte As String = "IepsImporteDET"
            Public Const IVARetPorcentaje As String = "IVARetPorcentajeDET"
            Public Const IVARetImporte As String = "IVARetImporteDET"
            Public Const IsrRetPorcentaje As String = "IsrRetPorcentajeDET"
            Public Const IsrRetImporte As String = "IsrRetImporteDET"
            Public Const IepsRetPorcentaje As String = "IepsRetPorcentajeDET"
            Public Const IepsRetImporte As String = "IepsRetImporteDET"
            'CFDI 3.3
            Public Const ClaveProdServ As String = "ClaveProdServ"
            Public Const ClaveUnidad As String = "ClaveUnidad"
            ''' <summary>
            ''' The line discount column is "DescuentoDET", while Header.Descuento is "Descuento".
            ''' The header also has "TOT_DescuentoDET" under TOT_DescDET.
            ''' </summary>
            Public Const Descuento As String = "DescuentoDET"
            Public Const IvaPorciento As String = "IvaPorcientoDET"
            Public Const IvaImporte As String = "IvaImporteDET"
            ''' <summary>
            ''' Two line columns that exist only at line level; the header lists no column with
            ''' these names.
            ''' </summary>
            Public Const TipoIVATrasladado As String = "TipoIVATrasladado"
            Public Const TipoIEPSTrasladado As String = "TipoIEPSTrasladado"
            ''' <summary>
            ''' Header also has a "GranTotal" column with the same text, so header and line rows use
            ''' one name for it.
            ''' </summary>
            Public Const GranTotal As String = "GranTotal"
            ''' <summary>
            ''' "BaseGravada" is a line column; the header's taxable bases are the per-rate
            ''' "Gravable" columns instead.
            ''' </summary>
            Public Const BaseGravada As String = "BaseGravada"
            'facturacion 4.0
            Public Const GeneraISH As String = "GeneraISH"
        End Class

        ''' <summary>
        ''' Column names for invoice header rows.
        ''' </summary>
        Public Class Header
            Public Const Id As String = "NUM_DOC"
            ''' <summary>
            ''' Issuing-branch columns use an "Exp" prefix, while the EnumFieldsHead captions use
            ''' "ExpedidoEn_". The postal code differs more than the rest: the column is
            ''' "ExpCodigoPostal" and the caption is "ExpedidoEn_CP".
            ''' </summary>
            Public Const ExpedidoEn As String = "ExpedidoEn"
            Public Const ExpCalle As String = "ExpCalle"
            Public Const ExpNoExterior As String = "ExpNoExterior"
            Public Const ExpNoInterior As String = "ExpNoInterior"
            Public Const ExpReferencia As String = "ExpReferencia"
            Public Const ExpColonia As String = "ExpColonia"
            Public Const ExpLocalidad As String = "ExpLocalidad"
            Public Const ExpMunicipio As String = "ExpMunicipio"
            Public Const ExpEstado As String = "ExpEstado"
            Public Const ExpPais As String = "ExpPais"
            Public Const ExpCodigoPostal As String = "ExpCodigoPostal"
            ''' <summary>
            ''' Receiver columns have no prefix, such as "RFC" and "RazonSocial", while the matching
            ''' EnumFieldsHead captions add "Cliente_", as in "Cliente_Rfc" and
            ''' "Cliente_RazonSocial".
            ''' </summary>
            Public Const RFC As String = "RFC"
            Public Const ClaveCliente As String = "ClaveCliente"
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
            Public Const CodigoPostal As String = "CodigoPostal"
            ''' <summary>
            ''' The email column is "Email", while the EnumFieldsHead caption is "Cliente_Email".
            ''' </summary>
            Public Const Email As String = "Email"
            Public Const FormaDePago As String = "FormaDePago"
            Public Const CondicionesPago As String = "CondicionesPago"
            Public Const MetodoDePago As String = "MetodoDePago"
            ''' <summary>
            ''' Folio, invoice date, currency and rate columns use the same text as their property
            ''' names, so no translation is needed between them.
            ''' </summary>
            Public Const FolioSerie As String = "FolioSerie"
            Public Const FolioNumber As String = "FolioNumber"
            Public Const InvoiceDate As String = "InvoiceDate"
            Public Const Moneda As String = "Moneda"
            Public Const Paridad As String = "Paridad"
            Public Const NoControl As String = "NoControl"
            Public Const NoDeOrden As String = "NoDeOrden"
            Public Const NoRemision As String = "NoRemision"
            Public Const MotivoDescuento As String = "MotivoDescuento"
            Public Const Departamento As String = "Departamento"
            ''' <summary>
            ''' The first header note column has no number; the following ones run from
            ''' Observaciones2 to Observaciones25.
            ''' </summary>
            Public Const Observaciones As String = "Observaciones"
            Public Const Observaciones2 As String = "Observaciones2"
            Public Const Observaciones3 As String = "Observaciones3"
            Public Const Observaciones4 As String = "Observaciones4"
            Public Const Observaciones5 As String = "Observaciones5"
            Public Const Observaciones6 As String = "Observaciones6"
            Public Const Observaciones7 As String = "Observaciones7"
            Public Const Observaciones8 As String = "Observaciones8"
            Public Const Observaciones9 As String = "Observaciones9"
            Public Const Observaciones10 As String = "Observaciones10"
            ''' <summary>
            ''' "deDescuento" and "Descuento" are two distinct columns. They differ only by the
            ''' leading "de", so mixing them up reads the wrong value without any error.
            ''' </summary>
            Public Const deDescuento As String = "deDescuento"
            Public Const Descuento As String = "Descuento"
            Public Const TotalAPagar As String = "TotalAPagar"
            ''' <summary>
            ''' "numIVA" starts in lower case, unlike most header columns. A case-sensitive match
            ''' must keep that spelling.
            ''' </summary>
            Public Const numIVA As String = "numIVA"
            ''' <summary>
            ''' Header total columns are named "TOT_Importe", "TotalAPagar" and "IvaCalculado"; none
            ''' of these texts matches a property name of this class.
            ''' </summary>
            Public Const TOT_Importe As String = "TOT_Importe"
            Public Const IvaCalculado As String = "IvaCalculado"
            Public Const Gravable0 As String = "Gravable0"
            Public Const Gravable10 As String = "Gravable10"
            Public Const Gravable15 As String = "Gravable15"
            Public Const Iva10 As String = "Iva10"
            Public Const Iva15 As String = "Iva15"
            Public Const IepsPorcentaje As String = "IepsPorcentaje"
            Public Const IepsImporte As String = "IepsImporte"
            Public Const RetencionIVA As String = "RetencionIVA"
            Public Const RetencionISR As String = "RetencionISR"
            Public Const ISHPorciento As String = "ISHPorciento"
            Public Const ISHImporte As String = "ISHImporte"

#Region "Impuestos Locales Retenidos"

            ''' <summary>
            ''' The column text ends in "Desc", shorter than the constant name.
            ''' ImpLocTrasladoDescripcion below follows the same pattern.
            ''' </summary>
            Public Const ImpLocRetenidoDescripcion As String = "ImpLocRetenidoDesc"
            Public Const ImpLocRetenidoTasa As String = "ImpLocRetenidoTasa"
            Public Const ImpLocRetenidoImporte As String = "ImpLocRetenidoImporte"

#End Region 'Impuestos Locales Retenidos

#Region "Impuestos Locales Trasladados"

            Public Const ImpLocTrasladoDescripcion As String = "ImpLocTrasladoDesc"
            Public Const ImpLocTrasladoTasa As String = "ImpLocTrasladoTasa"
            Public Const ImpLocTrasladoImporte As String = "ImpLocTrasladoImporte"

#End Region 'Impuestos Locales Trasladados

            ''' <summary>
            ''' The header has five delivery-party columns, while EnumFieldsHead has four delivery
            ''' captions: it has no key caption, and it uses "EntregarA_NombreComercial" where the
            ''' column is "EntregarANombre".
            ''' </summary>
            Public Const EntregarAClave As String = "EntregarAClave"
            Public Const EntregarANombre As String = "EntregarANombre"
            Public Const EntregarARazonSocial As String = "EntregarARazonSocial"
            Public Const EntregarAColonia As String = "EntregarAColonia"
            Public Const EntregarAEstado As String = "EntregarAEstado"
            ''' <summary>
            ''' These totals end in a mixed-case "Det", while TOT_IvaImpDET and TOT_DescDET below
            ''' end in upper-case "DET".
            ''' </summary>
            Public Const TOT_CantIVADet As String = "TOT_CantIVADet"
            Public Const TOT_CantDstoDet As String = "TOT_CantDstoDet"
            Public Const ExtraNumerico1 As String = "ExtraNumerico1"
            Public Const ExtraNumerico2 As String = "ExtraNumerico2"
            Public Const ExtraNumerico3 As String = "ExtraNumerico3"
            Public Const ExtraNumerico4 As String = "ExtraNumerico4"
            Public Const ExtraNumerico5 As String = "ExtraNumerico5"
            Public Const ExtraNumerico6 As String = "ExtraNumerico6"
            Public Const ExtraNumerico7 As String = "ExtraNumerico7"
            Public Const ExtraNumerico8 As String = "ExtraNumerico8"
            Public Const ExtraNumerico9 As String = "ExtraNumerico9"
            Public Const ExtraNumerico10 As String = "ExtraNumerico10"
            ''' <summary>
            ''' No property of this class carries the names ComprobanteBookId or ComprobanteId. The
            ''' column texts differ from the property names CfdBookId and CfdId.
            ''' </summary>
            Public Const ComprobanteBookId As String = "ComprobanteBookId"
            Public Const ComprobanteId As String = "ComprobanteId"
            Public Const IsGenerated As String = "IsGenerated"
            Public Const UUID As String = "UUID"
            Public Const TipoRelacionCFDIRelacionado As String = "TipoRelacionCFDIRelacionado"
            Public Const UUIDCFDIRelacionado As String = "UUIDCFDIRelacionado"
            Public Const ResidenciaFiscal As String = "ResidenciaFiscal"
            Public Const NumRegIdTrib As String = "NumRegIdTrib"
            Public Const UsoCFDI As String = "UsoCFDI"
            Public Const Saldo As String = "Saldo"
            Public Const Liquidado As String = "Liquidado"
            Public Const FechaTimbrado As String = "FechaTimbrado"
            Public Const IsProgramado As String = "IsProgramado"
            Public Const IsPaid As String = "IsPaid"
            Public Const PaidOn As String = "PaidOn"
            ''' <summary>
            ''' The cancellation columns keep the property spelling exactly: "IsCancelledonSAT" has
            ''' a lower-case "on", while "CancelledOnSAT" has an upper-case "On".
            ''' </summary>
            Public Const IsCancelled As String = "IsCancelled"
            Public Const CancelledOn As String = "CancelledOn"
            Public Const IsCancelledonSAT As String = "IsCancelledonSAT"
            Public Const CancelledOnSAT As String = "CancelledOnSAT"
            Public Const NumCtaPago As String = "NumCtaPago"
            Public Const FolioFiscalOrig As String = "FolioFiscalOrig"
            Public Const SerieFolioFiscalOrig As String = "SerieFolioFiscalOrig"
            Public Const FechaFolioFiscalOrig As String = "FechaFolioFiscalOrig"
            Public Const MontoFolioFiscalOrig As String = "MontoFolioFiscalOrig"
            Public Const cxcFolioPoliza As String = "cxcFolioPoliza"
            Public Const cxcFolioPolizaCanc As String = "cxcFolioPolizaCanc"
            Public Const Periodicidad As String = "Periodicidad"
            Public Const SiguienteFecha As String = "SiguienteFecha"
            Public Const UltimaEjecucion As String = "UltimaEjecucion"

            ''' <summary>
            ''' Same text as IepsPorcentaje above, so the two constants name one column.
            ''' </summary>
            Public Const IepsPorciento As String = "IepsPorcentaje"
            Public Const SumaHoja As String = "SumaHoja"

            Public Const PDFFile As String = "PDFFile"
            Public Const Propina As String = "Propina"
            Public Const Pago As String = "Pago"
            ''' <summary>
            ''' Both account columns, "CveCtaContable" and "CveCtaContablePago", match their
            ''' property names.
            ''' </summary>
            Public Const CveCtaContable As String = "CveCtaContable"
            ''' <summary>
            ''' The header has a "Version" column, but there is no column for Confirmacion.
            ''' </summary>
            Public Const Version As String = "Version"
            Public Const CveCtaContablePago As String = "CveCtaContablePago"

            ''' <summary>
            ''' The column text spells out "Importe" though the constant name shortens it.
            ''' </summary>
            Public Const TOT_IvaImpDET As String = "TOT_IvaImporteDET"
            ''' <summary>
            ''' Like TOT_IvaImpDET, the column text spells the word out as "TOT_DescuentoDET"
            ''' although the constant name shortens it.
            ''' </summary>
            Public Const TOT_DescDET As String = "TOT_DescuentoDET"
            'CFDI 3.3
            Public Const GranTotal As String = "GranTotal"
            ''' <summary>
            ''' Header notes 11 to 25 use the same text as their property names, unlike the first
            ''' note column, which has no number.
            ''' </summary>
            Public Const Observaciones11 As String = "Observaciones11"
            Public Const Observaciones12 As String = "Observaciones12"
            Public Const Observaciones13 As String = "Observaciones13"
            Public Const Observaciones14 As String = "Observaciones14"
            Public Const Observaciones15 As String = "Observaciones15"
            Public Const Observaciones16 As String = "Observaciones16"
            Public Const Observaciones17 As String = "Observaciones17"
            Public Const Observaciones18 As String = "Observaciones18"
            Public Const Observaciones19 As String = "Observaciones19"
            Public Const Observaciones20 As String = "Observaciones20"
            Public Const Observaciones21 As String = "Observaciones21"
            Public Const Observaciones22 As String = "Observaciones22"
            Public Const Observaciones23 As String = "Observaciones23"
            Public Const Observaciones24 As String = "Observaciones24"
            Public Const Observaciones25 As String = "Observaciones25"
            Public Const GenNotaAnticipo As String = "GenNotaAnticipo"
            Public Const EstadoPagado As String = "EstadoPagado"
            Public Const IDCliente As String = "IDCliente"
            Public Const ImpSanAmbientalPorciento As String = "ImpSanAmbientalPorciento"
            Public Const ImpSanAmbientalImporte As String = "ImpSanAmbientalImporte"
            ''' <summary>
            ''' ImpuestosLocales is read from a single column of the same name, separate from the
            ''' six ImpLoc columns.
            ''' </summary>
            Public Const ImpuestosLocales As String = "ImpuestosLocales"

            ''' <summary>
            ''' No property of this class holds this column's value.
            ''' </summary>
            Public Const FHAFacturaOriginalRefact As String = "FHAFacturaOriginalRefact"

        End Class
    End Class
    ''' <summary>
    ''' Each nested class holds only a Caption constant whose text equals the class name, so a
    ''' caption is read without an instance, as EnumFieldsHead.Moneda.Caption. Captions follow
    ''' property names, not column texts. For example, Moneda matches its column, but TotalGravado0
    ''' does not match "Gravable0".
    ''' </summary>
    Public NotInheritable Class EnumFieldsHead
        ''' <summary>
        ''' The entries are listed in ordinal name order, with upper case before lower case. That is
        ''' why NumCtaPago comes before NumeroControl, and ExtraNumerico10 sits between
        ''' ExtraNumerico1 and ExtraNumerico2.
        ''' </summary>
        Public NotInheritable Class AgenteClave : Public Const Caption As String = "AgenteClave" : End Class
        Public NotInheritable Class AgenteNombre : Public Const Caption As String = "AgenteNombre" : End Class
        Public NotInheritable Class CastigoImporte : Public Const Caption As String = "CastigoImporte" : End Class
        Public NotInheritable Class CastigoPorciento : Public Const Caption As String = "CastigoPorciento" : End Class
        ''' <summary>
        ''' The receiver captions add "Cliente_" to each field. Cliente_Clave and Cliente_NumCliente
        ''' are two separate captions.
        ''' </summary>
        Public NotInheritable Class Cliente_Calle : Public Const Caption As String = "Cliente_Calle" : End Class
        Public NotInheritable Class Cliente_Clave : Public Const Caption As String = "Cliente_Clave" : End Class
        Public NotInheritable Class Cliente_CodigoPostal : Public Const Caption As String = "Cliente_CodigoPostal" : End Class
        Public NotInheritable Class Cliente_Colonia : Public Const Caption As String = "Cliente_Colonia" : End Class
        Public NotInheritable Class Cliente_Email : Public Const Caption As String = "Cliente_Email" : End Class
        Public NotInheritable Class Cliente_Estado : Public Const Caption As String = "Cliente_Estado" : End Class
        Public NotInheritable Class Cliente_Localidad : Public Const Caption As String = "Cliente_Localidad" : End Class
        Public NotInheritable Class Cliente_Municipio : Public Const Caption As String = "Cliente_Municipio" : End Class
        Public NotInheritable Class Cliente_NoExterior : Public Const Caption As String = "Cliente_NoExterior" : End Class
        Public NotInheritable Class Cliente_NoInterior : Public Const Caption As String = "Cliente_NoInterior" : End Class
        Public NotInheritable Class Cliente_NombreComercial : Public Const Caption As String = "Cliente_NombreComercial" : End Class
        Public NotInheritable Class Cliente_NumCliente : Public Const Caption As String = "Cliente_NumCliente" : End Class
        Public NotInheritable Class Cliente_Pais : Public Const Caption As String = "Cliente_Pais" : End Class
        Public NotInheritable Class Cliente_RazonSocial : Public Const Caption As String = "Cliente_RazonSocial" : End Class
        Public NotInheritable Class Cliente_Rfc : Public Const Caption As String = "Cliente_Rfc" : End Class
        Public NotInheritable Class CondicionesPago : Public Const Caption As String = "CondicionesPago" : End Class
        Public NotInheritable Class DescuentoEspecialImporte : Public Const Caption As String = "DescuentoEspecialImporte" : End Class
        Public NotInheritable Class DescuentoEspecialPorciento : Public Const Caption As String = "DescuentoEspecialPorciento" : End Class
        Public NotInheritable Class DescuentoImporte : Public Const Caption As String = "DescuentoImporte" : End Class
        Public NotInheritable Class DescuentoPorciento : Public Const Caption As String = "DescuentoPorciento" : End Class
        Public NotInheritable Class EntregarA_Colonia : Public Const Caption As String = "EntregarA_Colonia" : End Class
        Public NotInheritable Class EntregarA_Estado : Public Const Caption As String = "EntregarA_Estado" : End Class
        Public NotInheritable Class EntregarA_NombreComercial : Public Const Caption As String = "EntregarA_NombreComercial" : End Class
        Public NotInheritable Class EntregarA_RazonSocial : Public Const Caption As String = "EntregarA_RazonSocial" : End Class
        ''' <summary>
        ''' The branch captions use "ExpedidoEn_", the second property name for Sucursal.
        ''' ExpedidoEn_Nombre has no header column with that text.
        ''' </summary>
        Public NotInheritable Class ExpedidoEn_Calle : Public Const Caption As String = "ExpedidoEn_Calle" : End Class
        Public NotInheritable Class ExpedidoEn_Colonia : Public Const Caption As String = "ExpedidoEn_Colonia" : End Class
        Public NotInheritable Class ExpedidoEn_CP : Public Const Caption As String = "ExpedidoEn_CP" : End Class
        Public NotInheritable Class ExpedidoEn_Estado : Public Const Caption As String = "ExpedidoEn_Estado" : End Class
        Public NotInheritable Class ExpedidoEn_Localidad : Public Const Caption As String = "ExpedidoEn_Localidad" : End Class
        Public NotInheritable Class ExpedidoEn_Municipio : Public Const Caption As String = "ExpedidoEn_Municipio" : End Class
        Public NotInheritable Class ExpedidoEn_NoExterior : Public Const Caption As String = "ExpedidoEn_NoExterior" : End Class
        Public NotInheritable Class ExpedidoEn_NoInterior : Public Const Caption As String = "ExpedidoEn_NoInterior" : End Class
        Public NotInheritable Class ExpedidoEn_Nombre : Public Const Caption As String = "ExpedidoEn_Nombre" : End Class
        Public NotInheritable Class ExpedidoEn_Pais : Public Const Caption As String = "ExpedidoEn_Pais" : End Class
        Public NotInheritable Class ExpedidoEn_Referencia : Public Const Caption As String = "ExpedidoEn_Referencia" : End Class
        ''' <summary>
        ''' The ten extra numeric captions repeat the header column texts exactly, so here caption
        ''' and column agree.
        ''' </summary>
        Public NotInheritable Class ExtraNumerico1 : Public Const Caption As String = "ExtraNumerico1" : End Class
        Public NotInheritable Class ExtraNumerico10 : Public Const Caption As String = "ExtraNumerico10" : End Class
        Public NotInheritable Class ExtraNumerico2 : Public Const Caption As String = "ExtraNumerico2" : End Class
        Public NotInheritable Class ExtraNumerico3 : Public Const Caption As String = "ExtraNumerico3" : End Class
        Public NotInheritable Class ExtraNumerico4 : Public Const Caption As String = "ExtraNumerico4" : End Class
        Public NotInheritable Class ExtraNumerico5 : Public Const Caption As String = "ExtraNumerico5" : End Class
        Public NotInheritable Class ExtraNumerico6 : Public Const Caption As String = "ExtraNumerico6" : End Class
        Public NotInheritable Class ExtraNumerico7 : Public Const Caption As String = "ExtraNumerico7" : End Class
        Public NotInheritable Class ExtraNumerico8 : Public Const Caption As String = "ExtraNumerico8" : End Class
        Public NotInheritable Class ExtraNumerico9 : Public Const Caption As String = "ExtraNumerico9" : End Class
        Public NotInheritable Class FalsoManejoImporte : Public Const Caption As String = "FalsoManejoImporte" : End Class
        Public NotInheritable Class FalsoManejoPorciento : Public Const Caption As String = "FalsoManejoPorciento" : End Class
        Public NotInheritable Class FormaPago : Public Const Caption As String = "FormaPago" : End Class
        Public NotInheritable Class IepsImporte : Public Const Caption As String = "IepsImporte" : End Class
        Public NotInheritable Class IepsPorciento : Public Const Caption As String = "IepsPorciento" : End Class
        Public NotInheritable Class MetodoPago : Public Const Caption As String = "MetodoPago" : End Class
        Public NotInheritable Class Moneda : Public Const Caption As String = "Moneda" : End Class
        Public NotInheritable Class MotivoDescuento : Public Const Caption As String = "MotivoDescuento" : End Class
        Public NotInheritable Class NumCtaPago : Public Const Caption As String = "NumCtaPago" : End Class
        Public NotInheritable Class NumeroControl : Public Const Caption As String = "NumeroControl" : End Class
        Public NotInheritable Class NumeroOrden : Public Const Caption As String = "NumeroOrden" : End Class
        Public NotInheritable Class NumeroRemision : Public Const Caption As String = "NumeroRemision" : End Class
        ''' <summary>
        ''' Only the first ten note captions exist, and Observaciones1 here is a different text from
        ''' the header column "Observaciones".
        ''' </summary>
        Public NotInheritable Class Observaciones1 : Public Const Caption As String = "Observaciones1" : End Class
        Public NotInheritable Class Observaciones10 : Public Const Caption As String = "Observaciones10" : End Class
        Public NotInheritable Class Observaciones2 : Public Const Caption As String = "Observaciones2" : End Class
        Public NotInheritable Class Observaciones3 : Public Const Caption As String = "Observaciones3" : End Class
        Public NotInheritable Class Observaciones4 : Public Const Caption As String = "Observaciones4" : End Class
        Public NotInheritable Class Observaciones5 : Public Const Caption As String = "Observaciones5" : End Class
        Public NotInheritable Class Observaciones6 : Public Const Caption As String = "Observaciones6" : End Class
        Public NotInheritable Class Observaciones7 : Public Const Caption As String = "Observaciones7" : End Class
        Public NotInheritable Class Observaciones8 : Public Const Caption As String = "Observaciones8" : End Class
        Public NotInheritable Class Observaciones9 : Public Const Caption As String = "Observaciones9" : End Class
        Public NotInheritable Class Ruta : Public Const Caption As String = "Ruta" : End Class
        Public NotInheritable Class Subtotal : Public Const Caption As String = "Subtotal" : End Class
        Public NotInheritable Class SumaHoja : Public Const Caption As String = "SumaHoja" : End Class
        Public NotInheritable Class SumaOfertas : Public Const Caption As String = "SumaOfertas" : End Class
        ''' <summary>
        ''' The caption follows the property name TasaIva, not the field name m_IvaPorciento behind
        ''' it.
        ''' </summary>
        Public NotInheritable Class TasaIva : Public Const Caption As String = "TasaIva" : End Class
        Public NotInheritable Class TotalGravado0 : Public Const Caption As String = "TotalGravado0" : End Class
        Public NotInheritable Class TotalGravado10 : Public Const Caption As String = "TotalGravado10" : End Class
        Public NotInheritable Class TotalGravado15 : Public Const Caption As String = "TotalGravado15" : End Class
        ''' <summary>
        ''' TotalImporte and TotalIva captions match the property names, while the header stores
        ''' totals under columns such as "TOT_Importe" and "IvaCalculado".
        ''' </summary>
        Public NotInheritable Class TotalImporte : Public Const Caption As String = "TotalImporte" : End Class
        Public NotInheritable Class TotalIva : Public Const Caption As String = "TotalIva" : End Class
        Public NotInheritable Class TotalIva10 : Public Const Caption As String = "TotalIva10" : End Class
        Public NotInheritable Class TotalIva15 : Public Const Caption As String = "TotalIva15" : End Class
    End Class
End Class
