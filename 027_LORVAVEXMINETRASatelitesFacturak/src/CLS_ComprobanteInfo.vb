' Holds one receipt's data as plain get/set properties over private fields: folio and series,
' seals and original strings, the XML text, receiver and issuer data, tax amounts, and flags and
' dates for sending, payment and cancellation. The constructor gives most fields a known start,
' mostly empty strings, zeros and False, with a few non-empty defaults. Only ReceptorRfc changes a
' value on its way out, by passing the stored value through ParseRfcString on each read. Two sets
' of string constants name the fields with differing spellings: the nested FieldName class and the
' k_ constants. The const_ aliases then pick four of the k_ names.
Imports LORVAVEX.MINETRA.Data
Imports System.Xml.XPath
Imports System.Xml.Schema
Public Class CLS_ComprobanteInfo

#Region "Field Names"

  ''' <summary>
  ''' String names for the receipt's fields, grouped so callers write FieldName.X. Several values
  ''' differ from the property names. Id is "num_doc", CreatedOn is "fha_alta", NumeroControl is
  ''' "NoControl", NumeroOrden is "NoDeOrden" and NumeroRemision is "NoRemision". Always use the
  ''' constant rather than the property name as the key.
  ''' </summary>
  Public Class FieldName

    Public Const Id As String = "num_doc"
    Public Const Version As String = "version"
    Public Const FolioSeries As String = "FolioSeries"
    Public Const FolioNumber As String = "FolioNumber"
    Public Const FolioApprovalNumber As String = "FolioApprovalNumber"
    Public Const FolioApprovalYear As String = "FolioApprovalYear"
    Public Const CertificateSerialNumber As String = "CertificateSerialNumber"
    Public Const OriginalString As String = "OriginalString"
    Public Const OriginalStringSAT As String = "OriginalStringSAT"
    Public Const DigitalSeal As String = "DigitalSeal"
    Public Const CFDXML As String = "CFDXML"
    Public Const CreatedOn As String = "fha_alta"
    Public Const InvoiceDate As String = "InvoiceDate"
    Public Const OperationType As String = "OperationType"
    Public Const SerieId As String = "SerieId"
    Public Const OperationBookId As String = "OperationBookId"
    Public Const OperationId As String = "OperationId"
    Public Const IsSent As String = "IsSent"
    Public Const Email As String = "Email"

    Public Const Departamento As String = "Departamento" '//2023.12.04

    Public Const IsCancelled As String = "IsCancelled"
    Public Const CancelledOn As String = "CancelledOn"
    Public Const IsCancelledSAT As String = "IsCancelledSAT"
    Public Const CancelledOnSAT As String = "CancelledOnSAT"
    Public Const ClaveCliente As String = "ClaveCliente"
    Public Const IsProgramado As String = "IsProgramado"
    Public Const IsPaid As String = "IsPaid"
    Public Const PaidOn As String = "PaidOn"
    ''' <summary>
    ''' Spelled "ReceptorRFC" here, while k_ReceptorRfc below is "ReceptorRfc". Any lookup that
    ''' compares names case-sensitively treats these two as different keys.
    ''' </summary>
    Public Const ReceptorRfc As String = "ReceptorRFC"
    Public Const ReceptorName As String = "ReceptorName"
    Public Const SubTotal As String = "SubTotal"
    Public Const Descuento As String = "Descuento"
    Public Const TasaIVA As String = "TasaIVA"
    Public Const IVA As String = "IVA"
    Public Const IvaRetenido As String = "IvaRetenido"
    Public Const IsrRetenido As String = "IsrRetenido"
    Public Const Total As String = "Total"
    Public Const SATReport As String = "SATReport"
    Public Const NumeroControl As String = "NoControl"
    Public Const NumeroOrden As String = "NoDeOrden"
    Public Const NumeroRemision As String = "NoRemision"
    Public Const Pedimento As String = "Pedimento"
    Public Const FhaPedimento As String = "FhaPedimento"
    Public Const Aduana As String = "Aduana"
    Public Const ReceptorResponse As String = "ReceptorResponse"
    Public Const UUID As String = "UUID"
    Public Const FechaTimbrado As String = "FechaTimbrado"
    Public Const EmisorClave As String = "EmisorClave"
    Public Const EmisorRFC As String = "EmisorRFC"
    Public Const EmisorName As String = "EmisorName"
    Public Const SendToHub As String = "SendToHub"
    Public Const codeProject As String = "codeProject"
    Public Const Moneda As String = "Moneda"
    Public Const Paridad As String = "Paridad"
    Public Const IsInGuardata As String = "IsInGuardata"
    Public Const IsValid As String = "IsValid"
    Public Const IsCancelledInGuardata As String = "IsCancelledInGuardata"
    Public Const PDFFile As String = "PDFFile"
    Public Const AcuseCancelado As String = "AcuseCancelado"

    Public Const PSECFDI As String = "PSECFDI"
    Public Const TotalEnLetras As String = "TotalEnLetras"
    Public Const CertificadoSAT As String = "CertificadoSAT"
    Public Const TimbreDigital As String = "TimbreDigital"
    Public Const ValInterna As String = "ValInterna"
    Public Const FechaActualizacionSAT As String = "FechaActualizacionSAT"
    Public Const EstatusSAT As String = "EstatusSAT"

    Public Const Saldo As String = "Saldo"
    Public Const Liquidado As String = "Liquidado"

    Public Const Listanegra As String = "Listanegra" '//2024.08.02

    Public Const EstatusRelacion As String = "EstatusRelacion"
    Public Const Sucursal As String = "Sucursal" '//2023.01.06
    Public Const LugarExpedicion As String = "LugarExpedicion" '//2023.08.07


    Public Const EstadoPagado As String = "EstadoPagado"  '//2023.09.14
    Public Const EstatusCancelacion As String = "EstatusCancelacion" '//2023.11.06
    Public Const PSECFDICAN As String = "PSECFDICAN" '//2023.11.06
    Public Const FolioCancelacion As String = "FolioCancelacion" '//2023.11.21
    Public Const IDCliente As String = "IDCliente" '//2023.12.11
    Public Const AgrupacionId As String = "AgrupacionId" '//2024.07.02
  End Class

#End Region
#Region "Class Members"
  ''' <summary>
  ''' Backing fields for the properties below. Every property except ReceptorRfc only stores and
  ''' returns its field, so no setter validates, trims or checks ranges.
  ''' </summary>
  Private mId As Integer
  Private mVersion As String
  Private mFolioSeries As String
  Private mFolioNumber As String
  Private mFolioApprovalNumber As Integer
  Private mFolioApprovalYear As Integer
  Private mCertificateSerialNumber As String
  Private mOriginalString As String
  Private mOriginalStringSAT As String
  Private mDigitalSeal As String
  Private mDigitalSealSAT As String
  Private mCFDXML As String
  Private mCreatedOn As DateTime
  Private mInvoiceDate As DateTime
  Private mOperationType As Integer
  Private mSerieId As Integer
  Private mOperationBookId As Integer
  Private mOperationId As Integer
  Private mIsSent As Boolean

  Private mEmail As String

  Private mIsCancelled As Boolean = False
  Private mCancelledOn As DateTime
  Private mIsCancelledSAT As Boolean = False
  Private mCancelledOnSAT As DateTime
  Private mClaveCliente As String = String.Empty
  Private mIsProgramado As Boolean = False
  Private mIsPaid As Boolean = False

  ''' <summary>
  ''' Auto-implemented and not touched by the constructor, so it is Nothing on a new instance rather
  ''' than an empty string. PSECFDICAN below is an Integer, and nothing in this class converts
  ''' between the two.
  ''' </summary>
  Public Property PSECFDI As String
  Private mPaidOn As DateTime '//2023.09.14
  Private mReceptorRfc As String
  Private mReceptorName As String
  Private mReceptorResponse As String
  Private mPedimento As String
  Private mFechaPedimento As String
  Private mAduana As String
  Private mSubTotal As Decimal
  Private mDescuento As Decimal
  Private mTasaIVA As Decimal
  Private mIva As Decimal
  Private mIvaRetenido As Decimal
  Private mIsrRetenido As Decimal
  Private mTotal As Decimal
  Private mSatReport As String
  Private mNumeroControl As String
  Private mNumeroOrden As String
  Private mNumeroRemision As String
  Private mComprobanteBookId As Integer
  Private mImpresiones As Integer
  Private mIsEspecial As Boolean
  Private mUUID As String
  Private mFechaTimbrado As DateTime
  Private mEmisorClave As String = String.Empty
  Private mEmisorRFC As String = String.Empty
  Private mEmisorName As String = String.Empty
  ''' <summary>
  ''' Created as an empty list in the constructor, so it is never Nothing after construction.
  ''' </summary>
  Private mConceptos As List(Of CLS_ImpuestoInfo)
  Private mDepartment As String
  Private mIsInGuardata As Boolean
  Private mIsValid As Boolean
  Private mIsCancelledInGuardata As Boolean

  ''' <summary>
  ''' Not assigned in the constructor, so PrintRule returns Nothing until a caller sets it.
  ''' </summary>
  Private mPrintRule As CLS_RuleInfo
  Private mSendToHub As Boolean
  Private mPDFFile As String
  Private mTotalEnLetras As String
  Private mCertificadoSAT As String
  Private mTimbreDigital As String
  Private mValInterna As String
  Private mFechaActualizacionSAT As DateTime
  Private mSucursal As String

  Private mEstatusSAT As String
  Private mSaldo As Decimal
  Private mLiquidado As Decimal
  Private mListanegra As String '//2024.08.02
  Private mEstatusRelacion As Boolean '//2022.12.19
  Private mLugarExpedicion As String '//2023.08.07
  Private mEstadoPagado As Integer
  ''' <summary>
  ''' A new instance holds Ninguno, because that member has the enum value 0 and the constructor
  ''' leaves this field at its default.
  ''' </summary>
  Private mEstatusCancelacion As eEstatusCancelacion
  Private mPSECFDICAN As Integer
  Private mFolioCancelacion As String
  Private mIDCliente As Integer '//2023.11.20
  Private _AgrupacionId As Integer '//2024.07.02
  ''' <summary>
  ''' The constructor sets this to String.Empty, so it reads as empty rather than Nothing on a new
  ''' object.
  ''' </summary>
  Public Property Listanegra() As String
    Get
      Return Me.mListanegra
    End Get
    Set(ByVal value As String)
      Me.mListanegra = value
    End Set
  End Property

  ''' <summary>
  ''' The constructor assigns CStr(0) through this property, so a new instance reports "0", not an
  ''' empty string.
  ''' </summary>
  Public Property FolioCancelacion() As String '//2023.11.21
    Get
      Return Me.mFolioCancelacion
    End Get
    Set(ByVal value As String)
      Me.mFolioCancelacion = value
    End Set
  End Property

  Public Property IDCliente() As Integer '//2023.12.11
    Get
      Return Me.mIDCliente
    End Get
    Set(ByVal value As Integer)
      Me.mIDCliente = value
    End Set
  End Property



  ''' <summary>
  ''' Saldo, Liquidado and Total are independent fields that start at 0. Nothing here keeps them
  ''' consistent with one another, so each caller must set every one it relies on.
  ''' </summary>
  Public Property Saldo() As Decimal
    Get
      Return Me.mSaldo
    End Get
    Set(ByVal value As Decimal)
      Me.mSaldo = value
    End Set
  End Property


  Public Property Liquidado() As Decimal
    Get
      Return Me.mLiquidado
    End Get
    Set(ByVal value As Decimal)
      Me.mLiquidado = value
    End Set
  End Property

#End Region
#Region "Class Properties"

  ''' <summary>
  ''' Members get implicit values 0, 1 and 2 in declaration order, so reordering them changes the
  ''' number behind each name.
  ''' </summary>
  Public Enum eCFDDirection
    FacturasEmitidas
    FacturasRecibidas
    RecibosEmitidos
  End Enum

  ''' <summary>
  ''' NINGUNO is 0, which is the value any uninitialized variable of this type holds.
  ''' </summary>
  Public Enum eEsCancelable
    NINGUNO
    CANCELABLE_SIN_ACEPTACION
    CANCELABLE_CON_ACEPTACION
    NO_CANCELABLE
  End Enum

  ''' <summary>
  ''' Implicit values run from 0 (Ninguno) to 8 (RechazoCancelacion) in declaration order. Inserting
  ''' or moving a member renumbers every member after it, which changes the meaning of any value
  ''' already kept as a number.
  ''' </summary>
  Public Enum eEstatusCancelacion
    Ninguno
    Cancelado
    CanceladoSinAceptacion
    CanceladoConAceptacion
    AceptacionCancelacion
    PlazoVencido
    EnProceso
    SolicitudRechazada
    RechazoCancelacion
  End Enum

  ''' <summary>
  ''' The FieldName constant for this is "num_doc", while k_Id is "Id", so the two constant sets are
  ''' not interchangeable for this field.
  ''' </summary>
  Public Property Id() As Integer
    Get
      Return Me.mId
    End Get

    Set(ByVal Value As Integer)
      Me.mId = Value
    End Set
  End Property

  Public Property Version() As String
    Get
      Return Me.mVersion
    End Get

    Set(ByVal Value As String)
      Me.mVersion = Value
    End Set
  End Property

  Public Property FolioSeries() As String
    Get
      Return Me.mFolioSeries
    End Get

    Set(ByVal Value As String)
      Me.mFolioSeries = Value
    End Set
  End Property

  ''' <summary>
  ''' Kept as a string even though the constructor's default is the text form of zero, "0".
  ''' </summary>
  Public Property FolioNumber() As String
    Get
      Return Me.mFolioNumber
    End Get

    Set(ByVal Value As String)
      Me.mFolioNumber = Value
    End Set
  End Property

  Public Property FolioApprovalNumber() As Integer
    Get
      Return Me.mFolioApprovalNumber
    End Get

    Set(ByVal Value As Integer)
      Me.mFolioApprovalNumber = Value
    End Set
  End Property

  Public Property FolioApprovalYear() As Integer
    Get
      Return Me.mFolioApprovalYear
    End Get

    Set(ByVal Value As Integer)
      Me.mFolioApprovalYear = Value
    End Set
  End Property

  Public Property CertificateSerialNumber() As String
    Get
      Return Me.mCertificateSerialNumber
    End Get

    Set(ByVal Value As String)
      Me.mCertificateSerialNumber = Value
    End Set
  End Property

  Public Property OriginalString() As String
    Get
      Return Me.mOriginalString
    End Get

    Set(ByVal Value As String)
      Me.mOriginalString = Value
    End Set
  End Property

  Public Property OriginalStringSAT() As String
    Get
      Return Me.mOriginalStringSAT
    End Get

    Set(ByVal Value As String)
      Me.mOriginalStringSAT = Value
    End Set
  End Property

  Public Property DigitalSeal() As String
    Get
      Return Me.mDigitalSeal
    End Get

    Set(ByVal Value As String)
      Me.mDigitalSeal = Value
    End Set
  End Property

  Public Property DigitalSealSAT() As String
    Get
      Return Me.mDigitalSealSAT
    End Get

    Set(ByVal Value As String)
      Me.mDigitalSealSAT = Value
    End Set
  End Property

  ''' <summary>
  ''' Stored exactly as given. Nothing in this class parses or validates the XML text, so a
  ''' malformed document is accepted here.
  ''' </summary>
  Public Property CFDXML() As String
    Get
      Return Me.mCFDXML
    End Get

    Set(ByVal Value As String)
      Me.mCFDXML = Value
    End Set
  End Property

  ''' <summary>
  ''' A new instance holds Nothing for this DateTime, which is DateTime.MinValue (year 1), unlike
  ''' FechaTimbrado, which starts at January 1, 1900.
  ''' </summary>
  Public Property InvoiceDate() As DateTime
    Get
      Return Me.mInvoiceDate
    End Get

    Set(ByVal Value As DateTime)
      Me.mInvoiceDate = Value
    End Set
  End Property

  Public Property CreatedOn() As DateTime
    Get
      Return Me.mCreatedOn
    End Get

    Set(ByVal Value As DateTime)
      Me.mCreatedOn = Value
    End Set
  End Property

  Public Property OperationType() As Integer
    Get
      Return Me.mOperationType
    End Get

    Set(ByVal Value As Integer)
      Me.mOperationType = Value
    End Set
  End Property

  Public Property SerieId() As Integer
    Get
      Return Me.mSerieId
    End Get

    Set(ByVal Value As Integer)
      Me.mSerieId = Value
    End Set
  End Property

  Public Property OperationBookId() As Integer
    Get
      Return Me.mOperationBookId
    End Get

    Set(ByVal Value As Integer)
      Me.mOperationBookId = Value
    End Set
  End Property

  Public Property OperationId() As Integer
    Get
      Return Me.mOperationId
    End Get

    Set(ByVal Value As Integer)
      Me.mOperationId = Value
    End Set
  End Property

  Public Property IsSent() As Boolean
    Get
      Return Me.mIsSent
    End Get

    Set(ByVal Value As Boolean)
      Me.mIsSent = Value
    End Set
  End Property

  Public Property Email() As String
    Get
      Return Me.mEmail
    End Get

    Set(ByVal Value As String)
      Me.mEmail = Value
    End Set
  End Property

  ''' <summary>
  ''' Backed by mDepartment, whose constructor default is "Contabilidad", not empty.
  ''' </summary>
  Public Property Departamento() As String '//2023.12.04
    Get
      Return Me.mDepartment
    End Get
    Set(ByVal value As String)
      Me.mDepartment = value
    End Set
  End Property

  Public Property IsCancelled() As Boolean
    Get
      Return Me.mIsCancelled
    End Get

    Set(ByVal Value As Boolean)
      Me.mIsCancelled = Value
    End Set
  End Property

  Public Property CancelledOn() As DateTime
    Get
      Return Me.mCancelledOn
    End Get

    Set(ByVal Value As DateTime)
      Me.mCancelledOn = Value
    End Set
  End Property

  ''' <summary>
  ''' VB identifiers are case-insensitive, so code that writes IsCancelledSAT resolves to this
  ''' property. The k_ constant keeps the lowercase spelling "isCancelledSAT".
  ''' </summary>
  Public Property isCancelledSAT() As Boolean
    Get
      Return Me.mIsCancelledSAT
    End Get

    Set(ByVal Value As Boolean)
      Me.mIsCancelledSAT = Value
    End Set
  End Property

  Public Property CancelledOnSAT() As DateTime
    Get
      Return Me.mCancelledOnSAT
    End Get

    Set(ByVal Value As DateTime)
      Me.mCancelledOnSAT = Value
    End Set
  End Property

  ''' <summary>
  ''' The backing field is declared after the property, and the constructor does not set it, so this
  ''' returns Nothing on a new instance.
  ''' </summary>
  Public Property AcuseCancelado() As String
    Get
      Return Me.mAcuseCancelado
    End Get

    Set(ByVal Value As String)
      Me.mAcuseCancelado = Value
    End Set
  End Property

  Private mAcuseCancelado As String

  Public Property ClaveCliente() As String
    Get
      Return Me.mClaveCliente
    End Get

    Set(ByVal Value As String)
      Me.mClaveCliente = Value
    End Set
  End Property

  Public Property IsProgramado() As Boolean
    Get
      Return Me.mIsProgramado
    End Get

    Set(ByVal Value As Boolean)
      Me.mIsProgramado = Value
    End Set
  End Property

  Public Property IsPaid() As Boolean
    Get
      Return Me.mIsPaid
    End Get

    Set(ByVal Value As Boolean)
      Me.mIsPaid = Value
    End Set
  End Property

  Public Property PaidOn() As DateTime
    Get
      Return Me.mPaidOn
    End Get

    Set(ByVal Value As DateTime)
      Me.mPaidOn = Value
    End Set
  End Property

  ''' <summary>
  ''' The setter stores the raw value, but every read returns ParseRfcString of it, so the value
  ''' read back may differ from the value assigned. Code that compares or persists the receiver RFC
  ''' gets the parsed form through this getter.
  ''' </summary>
  Public Property ReceptorRfc() As String
    Get
      Return ParseRfcString(Me.mReceptorRfc)
    End Get

    Set(ByVal Value As String)
      Me.mReceptorRfc = Value
    End Set
  End Property

  Public Property ReceptorName() As String
    Get
      Return Me.mReceptorName
    End Get

    Set(ByVal Value As String)
      Me.mReceptorName = Value
    End Set
  End Property

  Public Property ReceptorResponse() As String
    Get
      Return Me.mReceptorResponse
    End Get

    Set(ByVal Value As String)
      Me.mReceptorResponse = Value
    End Set
  End Property

  Public Property Pedimento() As String
    Get
      Return Me.mPedimento
    End Get

    Set(ByVal Value As String)
      Me.mPedimento = Value
    End Set
  End Property

  Public Property FechaPedimento() As String
    Get
      Return Me.mFechaPedimento
    End Get

    Set(ByVal Value As String)
      Me.mFechaPedimento = Value
    End Set
  End Property

  Public Property Aduana() As String
    Get
      Return Me.mAduana
    End Get

    Set(ByVal Value As String)
      Me.mAduana = Value
    End Set
  End Property

  Public Property SubTotal() As Decimal
    Get
      Return Me.mSubTotal
    End Get

    Set(ByVal Value As Decimal)
      Me.mSubTotal = Value
    End Set
  End Property

  Public Property Descuento() As Decimal
    Get
      Return Me.mDescuento
    End Get

    Set(ByVal Value As Decimal)
      Me.mDescuento = Value
    End Set
  End Property

  Public Property TasaIVA() As Decimal
    Get
      Return Me.mTasaIVA
    End Get

    Set(ByVal Value As Decimal)
      Me.mTasaIVA = Value
    End Set
  End Property

  Public Property Iva() As Decimal
    Get
      Return Me.mIva
    End Get

    Set(ByVal Value As Decimal)
      Me.mIva = Value
    End Set
  End Property

  Public Property IvaRetenido() As Decimal
    Get
      Return Me.mIvaRetenido
    End Get

    Set(ByVal Value As Decimal)
      Me.mIvaRetenido = Value
    End Set
  End Property

  Public Property IsrRetenido() As Decimal
    Get
      Return Me.mIsrRetenido
    End Get

    Set(ByVal Value As Decimal)
      Me.mIsrRetenido = Value
    End Set
  End Property

  Public Property Total() As Decimal
    Get
      Return Me.mTotal
    End Get

    Set(ByVal Value As Decimal)
      Me.mTotal = Value
    End Set
  End Property

  Public Property SatReport() As String
    Get
      Return Me.mSatReport
    End Get

    Set(ByVal Value As String)
      Me.mSatReport = Value
    End Set
  End Property

  Public Property NumeroControl() As String
    Get
      Return Me.mNumeroControl
    End Get

    Set(ByVal Value As String)
      Me.mNumeroControl = Value
    End Set
  End Property

  Public Property NumeroOrden() As String
    Get
      Return Me.mNumeroOrden
    End Get

    Set(ByVal Value As String)
      Me.mNumeroOrden = Value
    End Set
  End Property

  Public Property NumeroRemision() As String
    Get
      Return Me.mNumeroRemision
    End Get

    Set(ByVal Value As String)
      Me.mNumeroRemision = Value
    End Set
  End Property

  Public Property ComprobanteBookId() As Integer
    Get
      Return Me.mComprobanteBookId
    End Get

    Set(ByVal Value As Integer)
      Me.mComprobanteBookId = Value
    End Set
  End Property

  Public Property Impresiones() As Integer
    Get
      Return Me.mImpresiones
    End Get

    Set(ByVal Value As Integer)
      Me.mImpresiones = Value
    End Set
  End Property

  Public Property IsEspecial() As Boolean
    Get
      Return Me.mIsEspecial
    End Get

    Set(ByVal Value As Boolean)
      Me.mIsEspecial = Value
    End Set
  End Property

  Public Property UUID() As String
    Get
      Return Me.mUUID
    End Get

    Set(ByVal Value As String)
      Me.mUUID = Value
    End Set
  End Property

  Public Property FechaTimbrado() As DateTime
    Get
      Return Me.mFechaTimbrado
    End Get

    Set(ByVal Value As DateTime)
      Me.mFechaTimbrado = Value
    End Set
  End Property

  Public Property EmisorClave() As String
    Get
      Return Me.mEmisorClave
    End Get

    Set(ByVal Value As String)
      Me.mEmisorClave = Value
    End Set
  End Property

  ''' <summary>
  ''' Declared without As, so the property type is Object (late-bound conversion, Option Strict
  ''' Off). Assigning a non-string converts it into the String field; for example, an Integer 5 is
  ''' stored as "5". Reads return Object and need a cast for String-typed use.
  ''' </summary>
  Public Property EmisorRFC()
    Get
      Return Me.mEmisorRFC
    End Get

    Set(ByVal Value)
      Me.mEmisorRFC = Value
    End Set
  End Property

  ''' <summary>
  ''' Same as EmisorRFC: typed Object and converted into the String field on assignment. The
  ''' constructor starts it at String.Empty.
  ''' </summary>
  Public Property EmisorName()
    Get
      Return Me.mEmisorName
    End Get

    Set(ByVal Value)
      Me.mEmisorName = Value
    End Set
  End Property

  Public Property PrintRule() As CLS_RuleInfo
    Get
      Return Me.mPrintRule
    End Get

    Set(ByVal Value As CLS_RuleInfo)
      Me.mPrintRule = Value
    End Set
  End Property

  Public Property SendToHub() As Boolean
    Get
      Return Me.mSendToHub
    End Get
    Set(ByVal Value As Boolean)
      Me.mSendToHub = Value
    End Set
  End Property
  Private mcodeProject As String = String.Empty
  Public Property codeProject() As String
    Get
      Return Me.mcodeProject
    End Get
    Set(ByVal Value As String)
      Me.mcodeProject = Value
    End Set
  End Property

  Private mMoneda As String = String.Empty
  Public Property Moneda() As String
    Get
      Return Me.mMoneda
    End Get
    Set(ByVal Value As String)
      Me.mMoneda = Value
    End Set
  End Property


  ''' <summary>
  ''' Starts at 0 through both the field initializer and the constructor's Nothing, since Nothing
  ''' for Decimal is 0D.
  ''' </summary>
  Public Property Paridad() As Decimal
    Get
      Return Me.mParidad
    End Get

    Set(ByVal Value As Decimal)
      Me.mParidad = Value
    End Set
  End Property
  Private mParidad As Decimal = 0


  Public Property IsInGuardata() As Boolean
    Get
      Return Me.mIsInGuardata
    End Get
    Set(ByVal Value As Boolean)
      Me.mIsInGuardata = Value
    End Set
  End Property


  Public Property IsValid() As Boolean
    Get
      Return Me.mIsValid
    End Get
    Set(ByVal Value As Boolean)
      Me.mIsValid = Value
    End Set
  End Property


  Public Property IsCancelledInGuardata() As Boolean
    Get
      Return Me.mIsCancelledInGuardata
    End Get
    Set(ByVal Value As Boolean)
      Me.mIsCancelledInGuardata = Value
    End Set
  End Property



  Public Property PDFFile() As String
    Get
      Return Me.mPDFFile
    End Get
    Set(ByVal Value As String)
      Me.mPDFFile = Value
    End Set
  End Property

  Public Property TotalEnLetras() As String
    Get
      Return Me.mTotalEnLetras
    End Get
    Set(ByVal Value As String)
      Me.mTotalEnLetras = Value
    End Set
  End Property

  Public Property CertificadoSAT() As String
    Get
      Return Me.mCertificadoSAT
    End Get
    Set(ByVal Value As String)
      Me.mCertificadoSAT = Value
    End Set
  End Property

  Public Property TimbreDigital() As String
    Get
      Return Me.mTimbreDigital
    End Get
    Set(ByVal Value As String)
      Me.mTimbreDigital = Value
    End Set
  End Property


  Public Property ValInterna() As String
    Get
      Return Me.mValInterna
    End Get
    Set(ByVal Value As String)
      Me.mValInterna = Value
    End Set
  End Property

  ''' <summary>
  ''' The constructor default is "N/A" rather than empty, so a test for String.Empty does not detect
  ''' an unset branch.
  ''' </summary>
  Public Property Sucursal() As String '//2023.01.06
    Get
      Return Me.mSucursal
    End Get
    Set(ByVal Value As String)
      Me.mSucursal = Value
    End Set
  End Property


  Public Property FechaActualizacionSAT() As DateTime
    Get
      Return Me.mFechaActualizacionSAT
    End Get
    Set(ByVal Value As DateTime)
      Me.mFechaActualizacionSAT = Value
    End Set
  End Property

  Public Property EstatusSAT() As String
    Get
      Return Me.mEstatusSAT
    End Get
    Set(ByVal Value As String)
      Me.mEstatusSAT = Value
    End Set
  End Property

  Public Property EstatusRelacion() As Boolean
    Get
      Return Me.mEstatusRelacion
    End Get
    Set(ByVal Value As Boolean)
      Me.mEstatusRelacion = Value
    End Set
  End Property


  Public Property LugarExpedicion() As String '//2023.08.07
    Get
      Return Me.mLugarExpedicion
    End Get
    Set(ByVal Value As String)
      Me.mLugarExpedicion = Value
    End Set
  End Property

  Public Property EstadoPagado() As Integer
    Get
      Return Me.mEstadoPagado
    End Get
    Set(ByVal Value As Integer)
      Me.mEstadoPagado = Value
    End Set
  End Property

  ''' <summary>
  ''' Typed with the eEstatusCancelacion enum, so it can only be assigned an eEstatusCancelacion
  ''' value, not a raw number.
  ''' </summary>
  Public Property EstatusCancelacion() As eEstatusCancelacion
    Get
      Return Me.mEstatusCancelacion
    End Get
    Set(ByVal Value As eEstatusCancelacion)
      Me.mEstatusCancelacion = Value
    End Set
  End Property

  Public Property PSECFDICAN() As Integer '//2023.11.06
    Get
      Return Me.mPSECFDICAN
    End Get
    Set(ByVal Value As Integer)
      Me.mPSECFDICAN = Value
    End Set
  End Property


  Public Property AgrupacionId() As Integer '//2024.07.02
    Get
      Return Me._AgrupacionId
    End Get
    Set(ByVal Value As Integer)
      Me._AgrupacionId = Value
    End Set
  End Property
#End Region
#Region "Class Constructor"

  ''' <summary>
  ''' Resets the fields to known values. Field initializers have already run, so some lines repeat
  ''' values they set. Fields not listed here keep their type defaults; for example, PSECFDI,
  ''' AcuseCancelado, EstatusSAT and LugarExpedicion stay Nothing, and IsValid and IsEspecial stay
  ''' False.
  ''' </summary>
  Public Sub New()
    mId = 0
    mVersion = String.Empty
    mFolioSeries = String.Empty
    ' CStr(0) yields "0", so FolioNumber starts as the text "0", not as an empty string.
    mFolioNumber = CStr(0)
    mFolioApprovalNumber = 0
    mFolioApprovalYear = 0
    mCertificateSerialNumber = String.Empty
    mOriginalString = String.Empty
    mOriginalStringSAT = String.Empty
    mDigitalSeal = String.Empty
    mDigitalSealSAT = String.Empty
    mCFDXML = String.Empty
    ' Nothing assigned to a DateTime gives DateTime.MinValue (01/01/0001 00:00:00), not a null
    ' value, so these dates are never null.
    mCreatedOn = Nothing
    mInvoiceDate = Nothing
    mOperationType = 0
    mSerieId = 0
    mOperationBookId = 0
    mOperationId = 0
    mIsSent = False
    mEmail = String.Empty
    mIsCancelled = False
    mCancelledOn = Nothing
    mIsCancelledSAT = False
    mCancelledOnSAT = Nothing
    mClaveCliente = String.Empty
    mIsProgramado = False
    mIsPaid = False
    mPaidOn = Nothing
    mEmisorClave = String.Empty
    mEmisorRFC = String.Empty
    mEmisorName = String.Empty
    mReceptorRfc = String.Empty
    mReceptorName = String.Empty
    mReceptorResponse = String.Empty
    mPedimento = String.Empty
    mFechaPedimento = String.Empty
    mAduana = String.Empty
    ' Nothing for a Decimal is 0D, so every amount starts at zero. TasaIVA is not listed and is
    ' already 0 by default.
    mSubTotal = Nothing
    mDescuento = Nothing
    mIva = Nothing
    mIvaRetenido = Nothing
    mIsrRetenido = Nothing
    mTotal = Nothing
    mSatReport = String.Empty
    mNumeroControl = String.Empty
    mNumeroOrden = String.Empty
    mNumeroRemision = String.Empty
    mComprobanteBookId = 0
    mImpresiones = Nothing
    mUUID = String.Empty
    ' A string literal implicitly converted to DateTime. Since day and month are both 01, it
    ' yields January 1, 1900 whether the culture reads it day-first or month-first.
    mFechaTimbrado = "01/01/1900"
    mConceptos = New List(Of CLS_ImpuestoInfo)
    mSendToHub = False
    mcodeProject = String.Empty
    mMoneda = String.Empty
    mParidad = Nothing
    ' Non-empty default, so a new receipt reports this department until a caller overrides it.
    mDepartment = "Contabilidad"
    ' Set through the property instead of the field; both paths leave the same value.
    IsCancelledInGuardata = False
    mPDFFile = String.Empty
    mTotalEnLetras = String.Empty
    mCertificadoSAT = String.Empty
    mTimbreDigital = String.Empty
    mValInterna = String.Empty
    mListanegra = String.Empty
    mSucursal = "N/A"
    ' Set through the property, which stores "0" in mFolioCancelacion.
    FolioCancelacion = CStr(0)
  End Sub

#End Region

    ' Column names of the receipts' table, read through the data layer's _CLS_ComprobanteInfo.
    Public Const k_AcuseCancelado As String = "AcuseCancelado"
    Public Const k_AgrupacionId As String = "AgrupacionId"
    Public Const k_CancelledOn As String = "CancelledOn"
    Public Const k_CancelledOnSAT As String = "CancelledOnSAT"
    Public Const k_CertificadoSAT As String = "CertificadoSAT"
    Public Const k_CertificateSerialNumber As String = "CertificateSerialNumber"
    Public Const k_CFDXML As String = "CFDXML"
    Public Const k_ClaveCliente As String = "ClaveCliente"
    Public Const k_ComprobanteBookId As String = "ComprobanteBookId"
    Public Const k_CreatedOn As String = "CreatedOn"
    Public Const k_Departamento As String = "Departamento"
    Public Const k_DigitalSeal As String = "DigitalSeal"
    Public Const k_Email As String = "Email"
    Public Const k_EmisorClave As String = "EmisorClave"
    Public Const k_EmisorName As String = "EmisorName"
    Public Const k_EmisorRFC As String = "EmisorRFC"
    Public Const k_EstadoPagado As String = "EstadoPagado"
    Public Const k_EstatusCancelacion As String = "EstatusCancelacion"
    Public Const k_EstatusRelacion As String = "EstatusRelacion"
    Public Const k_EstatusSAT As String = "EstatusSAT"
    Public Const k_FechaActualizacionSAT As String = "FechaActualizacionSAT"
    Public Const k_FechaTimbrado As String = "FechaTimbrado"
    ''' <summary>
    ''' This and BookName below are plain names in the same list as the k_ column constants; no
    ''' property in this class is named FieldName or BookName.
    ''' </summary>
    Public Const k_FieldName As String = "FieldName"
    Public Const k_FolioApprovalNumber As String = "FolioApprovalNumber"
    Public Const k_FolioApprovalYear As String = "FolioApprovalYear"
    Public Const k_FolioCancelacion As String = "FolioCancelacion"
    Public Const k_FolioNumber As String = "FolioNumber"
    Public Const k_FolioSeries As String = "FolioSeries"
    ''' <summary>
    ''' Same field as FieldName.Id, but spelled "Id" here instead of "num_doc". Choose the constant
    ''' set that matches the code reading the data.
    ''' </summary>
    Public Const k_Id As String = "Id"
    Public Const k_IDCliente As String = "IDCliente"
    Public Const k_InvoiceDate As String = "InvoiceDate"
    Public Const k_IsCancelled As String = "IsCancelled"
    Public Const k_IsCancelledInGuardata As String = "IsCancelledInGuardata"
    Public Const k_isCancelledSAT As String = "isCancelledSAT"
    Public Const k_IsInGuardata As String = "IsInGuardata"
    Public Const k_IsPaid As String = "IsPaid"
    Public Const k_IsProgramado As String = "IsProgramado"
    Public Const k_IsrRetenido As String = "IsrRetenido"
    Public Const k_IsSent As String = "IsSent"
    Public Const k_IsValid As String = "IsValid"
    Public Const k_Iva As String = "Iva"
    Public Const k_IvaRetenido As String = "IvaRetenido"
    Public Const k_LugarExpedicion As String = "LugarExpedicion"
    Public Const k_Moneda As String = "Moneda"
    ''' <summary>
    ''' No property in this class is named MonedaPesos. This name sits next to k_Moneda but refers
    ''' to a different column.
    ''' </summary>
    Public Const k_MonedaPesos As String = "MonedaPesos"
    Public Const k_NumeroControl As String = "NumeroControl"
    Public Const k_OperationBookId As String = "OperationBookId"
    Public Const k_OperationId As String = "OperationId"
    Public Const k_OperationType As String = "OperationType"
    Public Const k_OriginalString As String = "OriginalString"
    Public Const k_PaidOn As String = "PaidOn"
    Public Const k_Paridad As String = "Paridad"
    Public Const k_PDFFile As String = "PDFFile"
    Public Const k_PSECFDI As String = "PSECFDI"
    Public Const k_PSECFDICAN As String = "PSECFDICAN"
    Public Const k_ReceptorName As String = "ReceptorName"
    ''' <summary>
    ''' Spelled "ReceptorRfc", while FieldName.ReceptorRfc is "ReceptorRFC". The two differ in case
    ''' only.
    ''' </summary>
    Public Const k_ReceptorRfc As String = "ReceptorRfc"
    Public Const k_SerieId As String = "SerieId"
    Public Const k_SubTotal As String = "SubTotal"
    Public Const k_Sucursal As String = "Sucursal"
    Public Const k_TimbreDigital As String = "TimbreDigital"
    Public Const k_Total As String = "Total"
    Public Const k_TotalEnLetras As String = "TotalEnLetras"
    Public Const k_UUID As String = "UUID"
    Public Const k_Version As String = "Version"
    Public Const BookName As String = "BookName"
    ' The columns the received CFDs' data class filters by: those that hold the issuer, series, folio and UUID it reads (k_*).
    Public Const const_EmisorRFC As String = k_EmisorRFC
    ''' <summary>
    ''' Folio maps to the "FolioNumber" column and Serie to "FolioSeries". Changing a k_ value
    ''' silently changes these aliases too, because they are defined in terms of the k_ constants.
    ''' </summary>
    Public Const const_Folio As String = k_FolioNumber
    Public Const const_Serie As String = k_FolioSeries
    Public Const const_UUID As String = k_UUID
    ''' <summary>
    ''' Factura is the only member, with value 0, so any default-initialized variable of this type
    ''' is Factura.
    ''' </summary>
    Public Enum eComprobanteType
        Factura
    End Enum
    ''' <summary>
    ''' Members take implicit values 0 to 7 in declaration order. The PSECFDI property is a String
    ''' and PSECFDICAN an Integer; nothing in this class maps either one to this enum.
    ''' </summary>
    Public Enum ePSECFDI
        Ecodex
        EcomercioDigital
        Edicom
        ePlanning
        FacturacionModerna
        InvoiceOne
        Konesh
        SF
    End Enum
End Class
