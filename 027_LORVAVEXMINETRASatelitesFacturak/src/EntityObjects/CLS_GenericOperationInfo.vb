' Plain data carriers for an invoicing interface. CLS_InterfaseGenericOperationInfo extends the
' inherited invoice operation record with Facturak processing results, status flags and two
' DataTables for header and detail rows. Its nested FieldName.Header and FieldName.Detail classes
' hold string constants, so other code can use these names instead of repeating literals.
' CLS_InvoiceReceiptConfigInfo carries an Id and three directory paths, and CLS_ListanegraInfo
' carries one RFC list entry together with a list-type enum. No class here calls another: the only
' logic is the constructor's defaults and pass-through property accessors.
Imports System.Data
Imports System.Collections.Generic

Imports LORVAVEX.MINETRA.Satelites.eFacturas.Cancelacion_Contpaqi
Imports LORVAVEX.MINETRA.Satelites.eFacturas
Namespace EntityObjects
''' <summary>
''' Invoice record exchanged with the Facturak interface. The inherited m_ fields hold the invoice
''' itself, and the region below adds processing results. None of the setters validate, so any
''' value, including Nothing for reference types, is stored as given.
''' </summary>
Public Class CLS_InterfaseGenericOperationInfo
    Inherits CLS_OperacionInfo

    ''' <summary>
    ''' Resets every inherited field this constructor touches to a neutral default: empty text, zero
    ''' amounts, Date.MinValue for dates and fresh empty objects or lists. Code that fills the
    ''' record can then assign members without checking for Nothing first. The fields declared in
    ''' this class are not set here; they rely on their own initializers instead.
    ''' </summary>
    Public Sub New()
        m_ID = 0
        ' A Date cannot be null, so Date.MinValue is the "no date yet" default here and for the
        ' other dates set below; any check for a missing date has to compare against it.
        m_FechaFactura = Date.MinValue
        m_FormaPago = String.Empty
        m_CondicionesPago = String.Empty
        m_MotivoDescuento = String.Empty
        m_MetodoPago = String.Empty
        ' The exchange rate starts at 1 rather than 0, so an amount multiplied by it before a real
        ' rate is loaded keeps its value instead of becoming zero.
        m_Paridad = 1D
        m_NumeroOrden = String.Empty
        m_NumeroControl = String.Empty
        m_NumeroRemision = String.Empty
        m_Pedimento = String.Empty
        m_FechaPedimento = String.Empty
        m_Aduana = String.Empty
        ' Every amount and percentage starts at zero; nothing here derives SubTotal, the IVA
        ' totals or Total from the detail lines, so they stay zero until assigned.
        m_SubTotal = 0D
        m_TotalGravable_0 = 0D
        m_TotalGravable_10 = 0D
        m_TotalGravable_15 = 0D
        m_TotalIva_10 = 0D
        m_TotalIva_15 = 0D
        m_IvaPorciento = 0D
        m_IvaImporte = 0D
        m_Total = 0.0
        m_DescuentoImporte = 0D
        m_DescuentoPorciento = 0D
        m_DescuentoEspecialImporte = 0D
        m_DescuentoEspecialPorciento = 0D
        m_CastigoImporte = 0D
        m_CastigoPorciento = 0D
        m_FalsoManejoImporte = 0D
        m_FalsoManejoPorciento = 0D
        ' Related objects start as new empty instances, so callers can set their members directly.
        ' RECEPTOR and ENTREGARa get two separate CLS_ClienteInfo objects, so changing one never
        ' changes the other.
        m_SUCURSAL = New CLS_SurcursalInfo()
        m_RECEPTOR = New CLS_ClienteInfo()
        m_ENTREGARa = New CLS_ClienteInfo()
        ' DETALLE and IMPUESTOS begin as empty lists, so an invoice with no lines or taxes shows
        ' Count 0 instead of Nothing.
        m_DETALLE = New List(Of CLS_OperacionDetalleInfo)()
        m_TYPEdoc = New CLS_TipoComprobanteInfo()
        m_IMPUESTOS = New List(Of CLS_ImpuestoInfo)()
        m_SERIE = New CLS_SerieInfo()
        ' All ten observation fields start empty, matching the Observaciones1 to Observaciones10
        ' names in FieldName.Header.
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
        ' The ten numeric extras start at zero, matching ExtraNumerico1 to ExtraNumerico10 in both
        ' FieldName classes.
        m_ExtraNumerico1 = 0D
        m_ExtraNumerico2 = 0D
        m_ExtraNumerico3 = 0D
        m_ExtraNumerico4 = 0D
        m_ExtraNumerico5 = 0D
        m_ExtraNumerico6 = 0D
        m_ExtraNumerico7 = 0D
        m_ExtraNumerico8 = 0D
        m_ExtraNumerico9 = 0D
        m_ExtraNumerico10 = 0D
        m_IsGenerated = False
        m_FolioSerie = String.Empty
        ' The folio number is held as text and starts as "0", not as an empty string, so a test
        ' for empty text will not detect an unassigned folio.
        m_FolioNumber = CStr(0)
        m_InvoiceDate = Date.MinValue
        m_BookId = 0
        m_BookName = String.Empty
        m_SerieId = 0
        m_NumCtaPago = String.Empty
        ' The original fiscal folio data starts empty, with a zero amount and Date.MinValue; these
        ' pair with the FolioFiscalOriginal names in FieldName.Header.
        m_MontoFolioFiscalOriginal = 0D
        m_SerieFolioFiscalOriginal = String.Empty
        m_FolioFiscalOriginal = String.Empty
        m_FechaFolioFiscalOriginal = Date.MinValue
        m_Ruta = String.Empty
        m_AgenteNombre = String.Empty
        m_AgenteClave = String.Empty
        m_Impresiones = 0
    End Sub

#Region "Datos extra interface Lorvavex"
    ''' <summary>
    ''' Has no initializer, so it starts as False. It is independent of FacturakErrorMessage:
    ''' setting one never sets the other.
    ''' </summary>
    Private _IsError As Boolean
    Public Property IsError As Boolean
        Get
            Return _IsError
        End Get
        Set(ByVal value As Boolean)
            _IsError = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike most string fields in this region, _Estatus has no initializer and starts as Nothing,
    ''' so readers of Estatus must allow for Nothing as well as empty text.
    ''' </summary>
    Private _Estatus As String
    Public Property Estatus As String
        Get
            Return _Estatus
        End Get
        Set(ByVal value As String)
            _Estatus = value
        End Set
    End Property
    ''' <summary>
    ''' Starts as False. Nothing in this class links it to the other Facturak fields, so it has to
    ''' be set explicitly when processing completes.
    ''' </summary>
    Private _FacturakProcesado As Boolean
    Public Property FacturakProcesado As Boolean
        Get
            Return _FacturakProcesado
        End Get
        Set(ByVal value As Boolean)
            _FacturakProcesado = value
        End Set
    End Property
    ''' <summary>
    ''' The folio is numeric here (Int64), while the inherited m_FolioNumber is text; nothing in
    ''' this class copies one into the other.
    ''' </summary>
    Private _FacturakFolio As Int64 = 0L
    Public Property FacturakFolio As Int64
        Get
            Return _FacturakFolio
        End Get
        Set(ByVal value As Int64)
            _FacturakFolio = value
        End Set
    End Property
    Private _FacturakSerie As String = String.Empty
    Public Property FacturakSerie As String
        Get
            Return _FacturakSerie
        End Get
        Set(ByVal value As String)
            _FacturakSerie = value
        End Set
    End Property
    ''' <summary>
    ''' Stored on its own rather than built from FacturakSerie and FacturakFolio, so setting those
    ''' two leaves this value unchanged.
    ''' </summary>
    Private _FacturakSerieFolio As String = String.Empty
    Public Property FacturakSerieFolio As String
        Get
            Return _FacturakSerieFolio
        End Get
        Set(ByVal value As String)
            _FacturakSerieFolio = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the XML as one string and starts empty, not Nothing.
    ''' </summary>
    Private _FacturakXml As String = String.Empty
    Public Property FacturakXml As String
        Get
            Return _FacturakXml
        End Get
        Set(ByVal value As String)
            _FacturakXml = value
        End Set
    End Property
    ''' <summary>
    ''' Starts as Nothing, because it has no initializer, unlike the empty-string fields around it.
    ''' </summary>
    Private _FacturakUUID As String
    Public Property FacturakUUID As String
        Get
            Return _FacturakUUID
        End Get
        Set(ByVal value As String)
            _FacturakUUID = value
        End Set
    End Property
    ''' <summary>
    ''' Starts at Date.MinValue, the same "not set" default the constructor uses for the inherited
    ''' dates.
    ''' </summary>
    Private _FacturakFhaHoraCFD As Date = Date.MinValue
    Public Property FacturakFhaHoraCFD As Date
        Get
            Return _FacturakFhaHoraCFD
        End Get
        Set(ByVal value As Date)
            _FacturakFhaHoraCFD = value
        End Set
    End Property
    ''' <summary>
    ''' Has no initializer, so every new record starts as not editable (False).
    ''' </summary>
    Private _esEditable As Boolean
    Public Property esEditable As Boolean
        Get
            Return _esEditable
        End Get
        Set(ByVal value As Boolean)
            _esEditable = value
        End Set
    End Property
    Private _FacturakFileNameTXT As String = String.Empty
    Public Property FacturakFileNameTXT As String
        Get
            Return _FacturakFileNameTXT
        End Get
        Set(ByVal value As String)
            _FacturakFileNameTXT = value
        End Set
    End Property
    ''' <summary>
    ''' The backing field's name differs from the property name RfcEmisor. Its FieldName.Header
    ''' constant is also named RfcEmisor but has the value "RFC".
    ''' </summary>
    Private _drRFCEmisor As String = String.Empty
    Public Property RfcEmisor As String
        Get
            Return _drRFCEmisor
        End Get
        Set(ByVal value As String)
            _drRFCEmisor = value
        End Set
    End Property
    ''' <summary>
    ''' Starts as empty text; IsError is kept separately and is not derived from this message.
    ''' </summary>
    Private _FacturakErrorMessage As String = String.Empty
    Public Property FacturakErrorMessage As String
        Get
            Return _FacturakErrorMessage
        End Get
        Set(ByVal value As String)
            _FacturakErrorMessage = value
        End Set
    End Property
    ''' <summary>
    ''' The related-CFDI amount is stored as text with no initializer, so it starts as Nothing; any
    ''' arithmetic on it needs parsing first.
    ''' </summary>
    Private _MontoCFDisRelacionados As String
    Public Property MontoCFDisRelacionados As String
        Get
            Return _MontoCFDisRelacionados
        End Get
        Set(ByVal value As String)
            _MontoCFDisRelacionados = value
        End Set
    End Property
    ''' <summary>
    ''' Held as a single string that starts empty; this class does no parsing or totalling of it.
    ''' </summary>
    Private _ImpuestosLocales As String = String.Empty
    Public Property ImpuestosLocales As String
        Get
            Return _ImpuestosLocales
        End Get
        Set(ByVal value As String)
            _ImpuestosLocales = value
        End Set
    End Property
    ''' <summary>
    ''' Neither DataTable is created by the constructor, so both start as Nothing. The setter stores
    ''' the reference it receives, so later changes to that table show through this property.
    ''' </summary>
    Private _dtFacturaEncabezado As DataTable
    Public Property dtFacturaEncabezado As DataTable
        Get
            Return _dtFacturaEncabezado
        End Get
        Set(ByVal value As DataTable)
            _dtFacturaEncabezado = value
        End Set
    End Property
    ''' <summary>
    ''' Like dtFacturaEncabezado, this starts as Nothing and must be assigned before any rows are
    ''' read.
    ''' </summary>
    Private _dtFacturaDetalle As DataTable
    Public Property dtFacturaDetalle As DataTable
        Get
            Return _dtFacturaDetalle
        End Get
        Set(ByVal value As DataTable)
            _dtFacturaDetalle = value
        End Set
    End Property
    Private _Reservado1 As String = String.Empty
    Private _Reservado2 As String = String.Empty
    Private _Reservado3 As String = String.Empty
    Private _Reservado4 As String = String.Empty
    Private _Reservado5 As String = String.Empty
    Private _Reservado6 As String = String.Empty
    Private _Reservado7 As String = String.Empty
    Private _Reservado8 As String = String.Empty
    Private _Reservado9 As String = String.Empty
    Private _Reservado10 As String = String.Empty
    Private _Reservado11 As String = String.Empty
    Private _Reservado12 As String = String.Empty
    Private _Reservado13 As String = String.Empty
    Private _Reservado14 As String = String.Empty
    Private _Reservado15 As String = String.Empty

    ''' <summary>
    ''' Constants only, nested so that callers write FieldName.Header.X or FieldName.Detail.X. Many
    ''' values appear in both classes (for example "Id", "IvaImporte", "Observaciones2"), so the
    ''' nesting, not the string, tells which set a name belongs to.
    ''' </summary>
    Public Class FieldName
        Public Class Detail

            ''' <summary>
            ''' Each constant's value is what a lookup uses. Where a value differs from the
            ''' constant's name, renaming the constant does not change the string.
            ''' </summary>
            Public Const Id As String = "Id"
            ''' <summary>
            ''' The detail set names a link back to its header through IdEncabezado.
            ''' </summary>
            Public Const IdEncabezado As String = "IdEncabezado"
            Public Const NoPartida As String = "NoPartida"
            Public Const Cantidad As String = "Cantidad"
            Public Const Unidad As String = "Unidad"
            Public Const NoIdentificacion As String = "NoIdentificacion"
            Public Const Codigo As String = "Codigo"

            Public Const Descripcion As String = "Descripcion"
            Public Const ValorUnitario As String = "ValorUnitario"
            Public Const DescuentoPorcentaje As String = "DescuentoPorcentaje"
            Public Const DescuentoImporte As String = "DescuentoImporte"
            Public Const IvaPorcentaje As String = "IvaPorcentaje"
            Public Const IvaImporte As String = "IvaImporte"
            Public Const IepsPorcentaje As String = "IepsPorcentaje"
            Public Const IepsImporte As String = "IepsImporte"
            Public Const Importe As String = "Importe"
            ''' <summary>
            ''' The detail set has no Observaciones1. Its first observation name is the singular
            ''' "Observacion", followed by Observaciones2 to Observaciones10.
            ''' </summary>
            Public Const Observacion As String = "Observacion"
            Public Const Pedimento As String = "Pedimento"
            Public Const FhaPedimento As String = "FhaPedimento"
            ''' <summary>
            ''' The constant is AduanaPedimento, but the string is just "Aduana".
            ''' </summary>
            Public Const AduanaPedimento As String = "Aduana"
            Public Const CuentaPredial As String = "CuentaPredial"
            Public Const Observaciones2 As String = "Observaciones2"
            Public Const Observaciones3 As String = "Observaciones3"
            Public Const Observaciones4 As String = "Observaciones4"
            Public Const Observaciones5 As String = "Observaciones5"
            Public Const Observaciones6 As String = "Observaciones6"
            Public Const Observaciones7 As String = "Observaciones7"
            Public Const Observaciones8 As String = "Observaciones8"
            Public Const Observaciones9 As String = "Observaciones9"
            Public Const Observaciones10 As String = "Observaciones10"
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
            ''' The constant names ExcluirCFD and ExcluirImpresion map to the longer strings
            ''' "ExcluirDelCfd" and "ExcluirDeImpresion".
            ''' </summary>
            Public Const ExcluirCFD As String = "ExcluirDelCfd"
            Public Const ExcluirImpresion As String = "ExcluirDeImpresion"
            Public Const ClaveProdServ As String = "ClaveProdServ"
            Public Const ClaveUnidad As String = "ClaveUnidad"
            Public Const IVARetenidoPorcentaje As String = "IVARetenidoPorcentaje"
            Public Const IVARetenidoImporte As String = "IVARetenidoImporte"
            Public Const ISRPorcentaje As String = "ISRPorcentaje"
            Public Const ISRImporte As String = "ISRImporte"
            Public Const TipoIVATrasladado As String = "TipoIVATrasladado"
            Public Const TipoIEPSTrasladado As String = "TipoIEPSTrasladado"
            Public Const GeneraISH As String = "GeneraISH"
        End Class

        ''' <summary>
        ''' Header-level names. These include the Facturak result fields backed by properties of
        ''' this class, plus names such as FacturakError, ERPProcesado and PDFFile, which have no
        ''' property of that name in this class.
        ''' </summary>
        Public Class Header
            Public Const Id As String = "Id"
            ''' <summary>
            ''' The constant is named RfcEmisor, but its value is the bare "RFC".
            ''' </summary>
            Public Const RfcEmisor As String = "RFC"
            Public Const TipoDocumento As String = "TipoDocumento"
            Public Const NoFacturaFolio As String = "NoFacturaFolio"
            Public Const Serie As String = "Serie"
            Public Const ClaveSucursal As String = "ClaveSucursal"
            Public Const Fecha As String = "Fecha"
            Public Const FormaDePago As String = "FormaDePago"
            Public Const CondicionesDePago As String = "CondicionesDePago"
            Public Const MetodoDePago As String = "MetodoDePago"
            Public Const MotivoDeDescuento As String = "MotivoDeDescuento"
            Public Const Moneda As String = "Moneda"
            Public Const TipoDeCambio As String = "TipoDeCambio"
            Public Const NoDeControl As String = "NoDeControl"
            Public Const NoDeOrden As String = "NoDeOrden"
            Public Const NoDeRemision As String = "NoDeRemision"
            Public Const ReceptorClave As String = "ReceptorClave"
            Public Const ReceptorRFC As String = "ReceptorRFC"
            Public Const ReceptorNombreComercial As String = "ReceptorNombreComercial"
            Public Const ReceptorRazonSocial As String = "ReceptorRazonSocial"
            Public Const ReceptorCalle As String = "ReceptorCalle"
            Public Const ReceptorNoExterior As String = "ReceptorNoExterior"
            Public Const ReceptorNoInterior As String = "ReceptorNoInterior"
            Public Const ReceptorReferencia As String = "ReceptorReferencia"
            Public Const ReceptorColonia As String = "ReceptorColonia"
            Public Const ReceptorLocalidad As String = "ReceptorLocalidad"
            Public Const ReceptorMunicipio As String = "ReceptorMunicipio"
            Public Const ReceptorEstado As String = "ReceptorEstado"
            Public Const ReceptorPais As String = "ReceptorPais"
            Public Const ReceptorCodigoPostal As String = "ReceptorCodigoPostal"
            Public Const ReceptorEmail As String = "ReceptorEmail"
            ''' <summary>
            ''' The deliver-to data is split into four names, where the inherited m_ENTREGARa holds
            ''' a whole CLS_ClienteInfo object.
            ''' </summary>
            Public Const ReceptorEntregarANombre As String = "ReceptorEntregarANombre"
            Public Const ReceptorEntregarARazonSocial As String = "ReceptorEntregarARazonSocial"
            Public Const ReceptorEntregarADireccion As String = "ReceptorEntregarADireccion"
            Public Const ReceptorEntregarAEstado As String = "ReceptorEntregarAEstado"
            Public Const SubTotal As String = "SubTotal"
            Public Const DescuentoPorcentaje As String = "DescuentoPorcentaje"
            Public Const DescuentoImporte As String = "DescuentoImporte"
            Public Const IvaRetenido As String = "IvaRetenido"
            Public Const IsrRetenido As String = "IsrRetenido"
            Public Const IvaPorcentaje As String = "IvaPorcentaje"
            Public Const IvaImporte As String = "IvaImporte"
            Public Const IepsPorcentaje As String = "IepsPorcentaje"
            Public Const IepsImporte As String = "IepsImporte"
            ''' <summary>
            ''' The constant is spelled IshPorciento, but its value is "IshPorcentaje", matching
            ''' IvaPorcentaje and IepsPorcentaje.
            ''' </summary>
            Public Const IshPorciento As String = "IshPorcentaje"
            Public Const IshImporte As String = "IshImporte"
            Public Const TotalFactura As String = "TotalFactura"
            Public Const Estatus As String = "Estatus"
            Public Const Observaciones1 As String = "Observaciones1"
            Public Const Observaciones2 As String = "Observaciones2"
            Public Const Observaciones3 As String = "Observaciones3"
            Public Const Observaciones4 As String = "Observaciones4"
            Public Const Observaciones5 As String = "Observaciones5"
            Public Const Observaciones6 As String = "Observaciones6"
            Public Const Observaciones7 As String = "Observaciones7"
            Public Const Observaciones8 As String = "Observaciones8"
            Public Const Observaciones9 As String = "Observaciones9"
            Public Const Observaciones10 As String = "Observaciones10"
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
            Public Const NumCtaPago As String = "NumCtaPago"
            Public Const FolioFiscalOriginal As String = "FolioFiscalOriginal"
            Public Const SerieFolioFiscalOriginal As String = "SerieFolioFiscalOriginal"
            Public Const FechaFolioFiscalOriginal As String = "FechaFolioFiscalOriginal"
            Public Const MontoFolioFiscalOriginal As String = "MontoFolioFiscalOriginal"
            ''' <summary>
            ''' These Facturak names have the same text as the Facturak properties above, so a
            ''' lookup by property name and by constant gives the same string.
            ''' </summary>
            Public Const FacturakProcesado As String = "FacturakProcesado"
            Public Const FacturakFolio As String = "FacturakFolio"
            Public Const FacturakSerie As String = "FacturakSerie"
            Public Const FacturakSerieFolio As String = "FacturakSerieFolio"
            Public Const FacturakXml As String = "FacturakXml"
            Public Const FacturakUUID As String = "FacturakUUID"
            Public Const FacturakFhaHoraCFD As String = "FacturakFhaHoraCFD"
            Public Const ERPProcesado As String = "ERPProcesado"
            Public Const esEditable As String = "esEditable"
            Public Const FacturakFileNameTXT As String = "FacturakFileNameTXT"
            ''' <summary>
            ''' FacturakError has no matching property in this class; the flag property here is
            ''' IsError.
            ''' </summary>
            Public Const FacturakError As String = "FacturakError"
            Public Const FacturakErrorMessage As String = "FacturakErrorMessage"
            Public Const PDFFile As String = "PDFFile"
            Public Const Version As String = "Version"
            Public Const Confirmacion As String = "Confirmacion"
            ''' <summary>
            ''' Two constant names differ from their values: TipoRelacionCFDIRelacionado is
            ''' "TipoRelacion" and UUIDCFDIRelacionado is "CFDIsRelacionados".
            ''' </summary>
            Public Const TipoRelacionCFDIRelacionado As String = "TipoRelacion"
            Public Const UUIDCFDIRelacionado As String = "CFDIsRelacionados"
            Public Const MontoCFDisRelacionados As String = "MontoCFDisRelacionados"
            ''' <summary>
            ''' Both receptor tax-residence constants carry a "Receptor" prefix in their values that
            ''' their constant names lack.
            ''' </summary>
            Public Const ResidenciaFiscal As String = "ReceptorResidenciaFiscal"
            Public Const NumRegIdTrib As String = "ReceptorNumRegIdTrib"
            Public Const UsoCFDI As String = "UsoCFDI"
            Public Const ClaveProdServ As String = "ClaveProdServ"
            ''' <summary>
            ''' The header observations go past the ten inherited fields, up to Observaciones25, but
            ''' only Observaciones1 to Observaciones10 have fields set by the constructor.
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
            Public Const IDCliente As String = "IDCliente"
            Public Const ImpuestosLocales As String = "ImpuestosLocales"
            Public Const Propina As String = "Propina"
            Public Const GranTotal As String = "GranTotal"
        End Class
    End Class
#End Region
End Class
''' <summary>
''' Holds an Id and three directory paths. Each path starts as empty text and the Id starts at 0; no
''' setter checks that a path exists.
''' </summary>
Public Class CLS_InvoiceReceiptConfigInfo
    Private _Id As Integer
    Private _InputDirectory As String = String.Empty
    Private _ProcessedDirectory As String = String.Empty
    Private _ErrorDirectory As String = String.Empty

    Public Property Id As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    Public Property InputDirectory As String
        Get
            Return _InputDirectory
        End Get
        Set(ByVal value As String)
            _InputDirectory = value
        End Set
    End Property

    Public Property ProcessedDirectory As String
        Get
            Return _ProcessedDirectory
        End Get
        Set(ByVal value As String)
            _ProcessedDirectory = value
        End Set
    End Property

    Public Property ErrorDirectory As String
        Get
            Return _ErrorDirectory
        End Get
        Set(ByVal value As String)
            _ErrorDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' The Id constant's value is "NUM_DOC", not "Id". The constant ProcessedPath is named
    ''' differently from the property ProcessedDirectory, but its value is "ProcessedDirectory".
    ''' </summary>
    Public Class FieldName

        Public Const Id As String = "NUM_DOC"
        Public Const InputDirectory As String = "InputDirectory"
        Public Const ProcessedPath As String = "ProcessedDirectory"
        Public Const ErrorDirectory As String = "ErrorDirectory"
    End Class
End Class
''' <summary>
''' Holds one RFC list entry: an Id, the RFC, a name and a type. Tipo is kept as a String, while the
''' list kinds are declared as the TipoLista enum, so code converting between them must parse or
''' format the value.
''' </summary>
Public Class CLS_ListanegraInfo
    ''' <summary>
    ''' The values are set explicitly from 1 to 5, so reordering the members does not change their
    ''' numbers, and no member equals the default 0.
    ''' </summary>
    Public Enum TipoLista
        Incumplidos = 1
        NoLocalizados = 2
        Presuntos = 3
        Definitivos = 4
        Desvirtuaron = 5
    End Enum
    Private _id As Integer
    Public Property Id As Integer
        Get
            Return _id
        End Get
        Set(ByVal value As Integer)
            _id = value
        End Set
    End Property
    Private _Rfc As String = String.Empty
    Public Property RFC As String
        Get
            Return _Rfc
        End Get
        Set(ByVal value As String)
            _Rfc = value
        End Set
    End Property
    ''' <summary>
    ''' _Nombre and _Tipo are Public, so callers can write them directly and skip the property. Both
    ''' routes reach the same storage.
    ''' </summary>
    Public _Nombre As String = String.Empty
    Public Property Nombre As String
        Get
            Return _Nombre
        End Get
        Set(ByVal value As String)
            _Nombre = value
        End Set
    End Property
    Public _Tipo As String = String.Empty
    Public Property Tipo As String
        Get
            Return _Tipo
        End Get
        Set(value As String)
            _Tipo = value
        End Set
    End Property
    ''' <summary>
    ''' As in CLS_InvoiceReceiptConfigInfo, the Id constant has the value "NUM_DOC", so the same
    ''' string names the Id in both classes.
    ''' </summary>
    Public Class FieldName

        Public Const ID As String = "NUM_DOC"
        Public Const RFC As String = "RFC"
        Public Const Nombre As String = "Nombre"
        Public Const Tipo As String = "Tipo"
    End Class
End Class
End Namespace
