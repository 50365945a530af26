' Holds one module's settings: directories, mail addresses, printer names and copy counts,
' automatic print and mail switches for Factura, Nota and Pagos documents, interface, import and
' feedback selectors, and database connection values. Each setting lives in a private field. The
' constructor gives it a default, and a plain property reads and writes it with no validation or
' side effects, so callers may set values in any order. The nested FieldName class lists string
' keys for most of the stored settings; nothing inside this class reads them. The enumerations fix
' the integer codes behind the selector properties and the encoding choice.
Option Explicit On
Public Class CLS_ConfiguracionInfo

    Private mId As Int32
    Private mNombreModulo As String
    Private mDirAplicacion As String
    Private mDirEntrada As String
    Private mDirSalida As String
    Private mDirTemporal As String
    Private mMailDefault As String
    Private mMailErrorAdmon As String
    Private mMessageToClient As String
    Private mSucursalPrefix As String
    ''' <summary>
    ''' The constructor sets both copy counts to 2 and the attempt count to 1. No setter enforces a
    ''' minimum, so 0 or negative values are stored unchanged and any limit must be applied by the
    ''' caller.
    ''' </summary>
    Private mNumCopias, mNumCopiasNC, mNumAttempts As Int32
    Private mImpresora As String
    ''' <summary>
    ''' The constructor never assigns this field, so PrinterNameFacturasAux returns Nothing rather
    ''' than String.Empty until it is set. A VB comparison with "" still matches Nothing, but
    ''' calling .Length or .Trim on it throws NullReferenceException.
    ''' </summary>
    Private mImpresoraAux As String
    Private mImpresoraNC As String
    Private mCorreoEnvioAuto As Boolean
    Private mImpresionAuto As Boolean
    Private mCorreoEnvioNotaAuto As Boolean
    Private mImpresionAutoNC As Boolean
    Private mAutoIniciar As Boolean
    Private mInterfaseType As eInterfaseType
    ''' <summary>
    ''' The constructor does not assign mImportProcess or mFeedBackProcess. They keep the Int32
    ''' default 0, which is None in both enumerations, so a new instance imports and feeds back
    ''' nothing until configured.
    ''' </summary>
    Private mImportProcess As eImportProcess
    Private mFeedBackProcess As eFeedBackProcess
    ''' <summary>
    ''' The constructor starts this at eEncodingType.ASCII, code 1, not at _Default, code 0.
    ''' </summary>
    Private mEncodingType As eEncodingType
    Private mRfcCompany As String
    Private mServerDatabase As String
    Private mUserDatabase As String
    Private mPassDatabase As String
    Private mFacturakDatabase As String
    Private mSucursalDatabase As String
    Private mAutoImprimirPagos As Boolean
    Private mAutoCorreoPagos As Boolean
    Private mAutoSaveClients As Boolean
    Private mAutoSaveProducts As Boolean
    ''' <summary>
    ''' The constructor does not assign this field either; as a Boolean it starts False, the same as
    ''' the explicitly cleared switches.
    ''' </summary>
    Private mAutoPrintPreInvoice As Boolean
    Private mSavePrepago As Boolean

    ''' <summary>
    ''' Holds key names, one per persisted setting, so readers and writers of the stored
    ''' configuration share the same spelling. Several keys differ from their property names, so
    ''' look each key up here rather than deriving it from the property.
    ''' </summary>
    Class FieldName

        ''' <summary>
        ''' The Id property pairs with "num_doc", not "Id". The Code key has no matching property in
        ''' this class.
        ''' </summary>
        Public Const Id As String = "num_doc"
        Public Const Code As String = "Clave"
        Public Const InputDirectory As String = "DirEntrada"
        Public Const OutputDirectory As String = "DirSalida"
        Public Const TempDirectory As String = "DirTemporal"
        Public Const DefaultMail As String = "EmailDefault"
        Public Const ErrorMailAdmon As String = "ErrorMailAdmon"
        Public Const MessageToClient As String = "MensajeCliente"

        Public Const AutomaticSendToMailFactura As String = "CorreoEnvioAuto"
        Public Const AutomaticSendToMailNota As String = "CorreoEnvioNotaAuto"

        Public Const AutomaticSendToPrinterFactura As String = "ImpresionAuto"
        Public Const PrinterNameFacturas As String = "Impresora"
        ''' <summary>
        ''' This key pairs with the PrinterNameFacturasAux property even though the constant is
        ''' named PrinterAux.
        ''' </summary>
        Public Const PrinterAux As String = "ImpresoraAux"
        Public Const NumberOfCopiesFactura As String = "NumCopias"

        Public Const AutomaticSendToPrinterNota As String = "ImpresionAutoNC"
        Public Const PrinterNameNotas As String = "ImpresoraNC"
        ''' <summary>
        ''' The stored name here is "NoCopiasNC", while the copy-count key for Factura is
        ''' "NumCopias"; the two are not built from one pattern.
        ''' </summary>
        Public Const NumberOfCopiesNotas As String = "NoCopiasNC"

        Public Const AutoStart As String = "AutoIniciar"

        Public Const InterfaseType As String = "InterfaseType"

        Public Const ImportProcess As String = "ImportProcess"
        Public Const FeedBackProcess As String = "FeedBackProcess"
        Public Const AutoSaveClients As String = "AutoSaveClients"
        Public Const AutoSaveProducts As String = "AutoSaveProducts"
        Public Const AutoPrintPreInvoice As String = "AutoPrintPreInvoice"

        Public Const Encoding As String = "Encoding"

        ''' <summary>
        ''' The key, the constant and the property all share the spelling Attemps, which holds the
        ''' attempt count whose default is 1.
        ''' </summary>
        Public Const Attemps As String = "Attemps"

        Public Const AutomaticSendToPrinterPagos As String = "ImpresionAutoPagos"
        Public Const AutomaticSendToMailPagos As String = "CorreoEnvioPagosAuto"

        Public Const SavePrePago As String = "SavePrePago"

    End Class

    ''' <summary>
    ''' Sets every field that a caller can rely on before loading. mImpresoraAux, mImportProcess,
    ''' mFeedBackProcess and mAutoPrintPreInvoice are left to their .NET defaults of Nothing, 0, 0
    ''' and False.
    ''' </summary>
    Sub New()

        Me.mId = 0
        Me.mNombreModulo = String.Empty
        Me.mDirAplicacion = String.Empty
        Me.mDirEntrada = String.Empty
        Me.mDirSalida = String.Empty
        Me.mDirTemporal = String.Empty
        Me.mMailDefault = String.Empty
        Me.mMailErrorAdmon = String.Empty
        Me.mNumCopias = 2
        Me.mNumCopiasNC = 2
        Me.mNumAttempts = 1
        Me.mImpresora = String.Empty
        Me.mImpresoraNC = String.Empty
        Me.mCorreoEnvioAuto = False
        Me.mCorreoEnvioNotaAuto = False
        Me.mImpresionAuto = False
        Me.mImpresionAutoNC = False
        Me.mAutoIniciar = False
        Me.mMessageToClient = String.Empty
        Me.mSucursalPrefix = String.Empty
        ' File has code 0, so this explicit assignment gives the same value an unassigned field
        ' would.
        Me.mInterfaseType = eInterfaseType.File
        Me.mEncodingType = eEncodingType.ASCII
        Me.mAutoSaveClients = False
        Me.mAutoSaveProducts = False
        Me.mRfcCompany = String.Empty
        Me.mServerDatabase = String.Empty
        Me.mUserDatabase = String.Empty
        Me.mPassDatabase = String.Empty
        Me.mFacturakDatabase = String.Empty
        Me.mSucursalDatabase = String.Empty
        Me.mAutoCorreoPagos = False
        Me.mAutoImprimirPagos = False
        Me.mSavePrepago = False
    End Sub

#Region "Properties..."

    ''' <summary>
    ''' Each property below only stores or returns its backing field. No property trims, validates,
    ''' raises events or touches another field, so setting one never changes another.
    ''' </summary>
    Public Property ModuleName() As String
        Get
            Return Me.mNombreModulo
        End Get
        Set(ByVal Value As String)
            Me.mNombreModulo = Value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 0 and pairs with the "num_doc" key in FieldName.
    ''' </summary>
    Public Property Id() As Int32
        Get
            Return Me.mId
        End Get
        Set(ByVal Value As Int32)
            Me.mId = Value
        End Set
    End Property

    Public Property ApplicationDirectory() As String
        Get
            Return Me.mDirAplicacion
        End Get
        Set(ByVal Value As String)
            Me.mDirAplicacion = Value
        End Set
    End Property

    Public Property InputDirectory() As String
        Get
            Return Me.mDirEntrada
        End Get
        Set(ByVal Value As String)
            Me.mDirEntrada = Value
        End Set
    End Property

    Public Property OutputDirectory() As String
        Get
            Return Me.mDirSalida
        End Get
        Set(ByVal Value As String)
            Me.mDirSalida = Value
        End Set
    End Property

    Public Property TempDirectory() As String
        Get
            Return Me.mDirTemporal
        End Get
        Set(ByVal Value As String)
            Me.mDirTemporal = Value
        End Set
    End Property

    Public Property DefaultMail() As String
        Get
            Return Me.mMailDefault
        End Get
        Set(ByVal Value As String)
            Me.mMailDefault = Value
        End Set
    End Property

    Public Property ErrorMailAdmon() As String
        Get
            Return Me.mMailErrorAdmon
        End Get
        Set(ByVal Value As String)
            Me.mMailErrorAdmon = Value
        End Set
    End Property

    ''' <summary>
    ''' Whatever is assigned is returned as is; a value of 0 or less is not corrected here.
    ''' </summary>
    Public Property NumberOfCopiesFactura() As Int32
        Get
            Return Me.mNumCopias
        End Get
        Set(ByVal Value As Int32)
            Me.mNumCopias = Value
        End Set
    End Property

    Public Property NumberOfCopiesNotas() As Int32
        Get
            Return Me.mNumCopiasNC
        End Get
        Set(ByVal Value As Int32)
            Me.mNumCopiasNC = Value
        End Set
    End Property

    Public Property Attemps() As Int32
        Get
            Return Me.mNumAttempts
        End Get
        Set(ByVal Value As Int32)
            Me.mNumAttempts = Value
        End Set
    End Property

    Public Property PrinterNameFacturas() As String
        Get
            Return Me.mImpresora
        End Get
        Set(ByVal Value As String)
            Me.mImpresora = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads mImpresoraAux, which is Nothing on a new instance because the constructor skips it.
    ''' </summary>
    Public Property PrinterNameFacturasAux() As String
        Get
            Return Me.mImpresoraAux
        End Get
        Set(ByVal Value As String)
            Me.mImpresoraAux = Value
        End Set
    End Property

    Public Property PrinterNameNotas() As String
        Get
            Return Me.mImpresoraNC
        End Get
        Set(ByVal Value As String)
            Me.mImpresoraNC = Value
        End Set
    End Property

    Public Property AutomaticSendToPrinterFactura() As Boolean
        Get
            Return Me.mImpresionAuto
        End Get
        Set(ByVal Value As Boolean)
            Me.mImpresionAuto = Value
        End Set
    End Property

    Public Property AutomaticSendToPrinterNota() As Boolean
        Get
            Return Me.mImpresionAutoNC
        End Get
        Set(ByVal Value As Boolean)
            Me.mImpresionAutoNC = Value
        End Set
    End Property

    Public Property AutomaticSendToMailFactura() As Boolean
        Get
            Return Me.mCorreoEnvioAuto
        End Get
        Set(ByVal Value As Boolean)
            Me.mCorreoEnvioAuto = Value
        End Set
    End Property

    Public Property AutomaticSendToMailNota() As Boolean
        Get
            Return Me.mCorreoEnvioNotaAuto
        End Get
        Set(ByVal Value As Boolean)
            Me.mCorreoEnvioNotaAuto = Value
        End Set
    End Property

    Public Property AutoStart() As Boolean
        Get
            Return Me.mAutoIniciar
        End Get
        Set(ByVal Value As Boolean)
            Me.mAutoIniciar = Value
        End Set
    End Property

    Public Property MessageToClient() As String
        Get
            Return Me.mMessageToClient
        End Get
        Set(ByVal Value As String)
            Me.mMessageToClient = Value
        End Set
    End Property

    Public Property SucursalPrefix() As String
        Get
            Return Me.mSucursalPrefix
        End Get
        Set(ByVal Value As String)
            Me.mSucursalPrefix = Value
        End Set
    End Property

    Public Property AutoSaveClients() As Boolean
        Get
            Return Me.mAutoSaveClients
        End Get
        Set(ByVal Value As Boolean)
            Me.mAutoSaveClients = Value
        End Set
    End Property

    Public Property AutoSaveProducts() As Boolean
        Get
            Return Me.mAutoSaveProducts
        End Get
        Set(ByVal Value As Boolean)
            Me.mAutoSaveProducts = Value
        End Set
    End Property

    Public Property AutoPrintPreInvoice() As Boolean
        Get
            Return Me.mAutoPrintPreInvoice
        End Get
        Set(ByVal Value As Boolean)
            Me.mAutoPrintPreInvoice = Value
        End Set
    End Property

    ''' <summary>
    ''' Takes any eInterfaseType value. An integer outside 0–4 converted to this enum is stored
    ''' without error, because .NET enum conversion does not check membership.
    ''' </summary>
    Public Property InterfaseType() As eInterfaseType
        Get
            Return Me.mInterfaseType
        End Get
        Set(ByVal Value As eInterfaseType)
            Me.mInterfaseType = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns None, code 0, until it is set, because the constructor never assigns the backing
    ''' field.
    ''' </summary>
    Public Property ImportProcess() As eImportProcess
        Get
            Return Me.mImportProcess
        End Get
        Set(ByVal Value As eImportProcess)
            Me.mImportProcess = Value
        End Set
    End Property

    Public Property FeedBackProcess() As eFeedBackProcess
        Get
            Return Me.mFeedBackProcess
        End Get
        Set(ByVal Value As eFeedBackProcess)
            Me.mFeedBackProcess = Value
        End Set
    End Property

    Public Property RfcCompany() As String
        Get
            Return Me.mRfcCompany
        End Get
        Set(ByVal Value As String)
            Me.mRfcCompany = Value
        End Set
    End Property

    Public Property ServerDatabase() As String
        Get
            Return Me.mServerDatabase
        End Get
        Set(ByVal Value As String)
            Me.mServerDatabase = Value
        End Set
    End Property

    Public Property UserDatabase() As String
        Get
            Return Me.mUserDatabase
        End Get
        Set(ByVal Value As String)
            Me.mUserDatabase = Value
        End Set
    End Property

    Public Property PassDatabase() As String
        Get
            Return Me.mPassDatabase
        End Get
        Set(ByVal Value As String)
            Me.mPassDatabase = Value
        End Set
    End Property

    Public Property FacturakDatabase() As String
        Get
            Return Me.mFacturakDatabase
        End Get
        Set(ByVal Value As String)
            Me.mFacturakDatabase = Value
        End Set
    End Property

    Public Property SucursalDatabase() As String
        Get
            Return Me.mSucursalDatabase
        End Get
        Set(ByVal Value As String)
            Me.mSucursalDatabase = Value
        End Set
    End Property

    ''' <summary>
    ''' Uses eEncodingType, with _Default = 0 and ASCII = 1, not the eEncoding enumeration declared
    ''' at the end of the class; the two number their members differently.
    ''' </summary>
    Public Property Encoding() As eEncodingType
        Get
            Return Me.mEncodingType
        End Get
        Set(ByVal Value As eEncodingType)
            Me.mEncodingType = Value
        End Set
    End Property

    Public Property AutomaticSendToPrinterPagos() As Boolean
        Get
            Return Me.mAutoImprimirPagos
        End Get
        Set(ByVal Value As Boolean)
            Me.mAutoImprimirPagos = Value
        End Set
    End Property

    Public Property AutomaticSendToMailPagos() As Boolean
        Get
            Return Me.mAutoCorreoPagos
        End Get
        Set(ByVal Value As Boolean)
            Me.mAutoCorreoPagos = Value
        End Set
    End Property

    Public Property SavePrepago() As Boolean
        Get
            Return Me.mSavePrepago
        End Get
        Set(ByVal Value As Boolean)
            Me.mSavePrepago = Value
        End Set
    End Property
#End Region

#Region "Enumerations..."
    ''' <summary>
    ''' Members carry explicit codes, so stored integers keep their meaning as long as existing
    ''' numbers are not reassigned when members are added.
    ''' </summary>
    Enum eInterfaseType
        File = 0
        GenericSQL = 1
        Soldenia = 2
        MultiEmpresa = 3
        SendAddenda = 4
    End Enum

    ''' <summary>
    ''' Codes run from 0 to 7 with no gaps. None, code 0, is also the value a new instance holds.
    ''' </summary>
    Enum eFeedBackProcess
        None = 0
        Facturak_To_SAPB1 = 1
        Facturak_To_Fenrero = 2
        Facturak_To_GrupoDalmelio = 3
        Facturak_To_SimpleDirectory = 4
        Facturak_To_MsDynamicsGP = 5
        Facturak_To_VelrazoSAP = 6
        Facturak_To_Terra = 7
    End Enum

    ''' <summary>
    ''' Codes run from 0 to 30 with no gaps, each fixed explicitly. A new member should take the
    ''' next free number so that previously stored codes still select the same process.
    ''' </summary>
    Enum eImportProcess
        None = 0
        SAPB1_To_Facturak = 1
        XMLBrisavanMerida_To_Facturak = 2
        AgenciasSelnelia_To_Facturak = 3
        GenericFiles_To_Facturak = 4
        DBFContpaqAdminPaq_To_Facturak = 5
        Tactica_To_Facturak = 6
        AccessBrarara_To_Facturak = 7
        XMLOperaQR_To_Facturak = 8
        JaltaNor_To_Facturak = 9
        XMLDalmeLinDelCarmen_To_Facturak = 10
        ZalviTor_To_Facturak = 11
        PDFFensaBex_To_Facturak = 12
        DradaLins_To_Facturak = 13
        MelvaTra2012_To_Facturak = 14
        PelriVia_To_Facturak = 15
        SeldaRixSales_To_Facturak = 16
        XmlCFD_To_Facturak = 17
        XmlCFDI_To_Facturak = 18
        GenericStoreProcedure_To_Facturak = 19
        XMLOrthodontics_To_Facturak = 20
        PDFBrisavanMerida_To_Facturak = 21
        ZenroZo_To_Facturak = 22
        GrupoVelbeRo_To_Facturak = 23
        BriroRel_To_Facturak = 24
        SeldaRix_To_Facturak = 25
        Fenmeren_To_Facturak = 26
        VelrazoSAP_To_Facturak = 27
        Veldavik_To_Facturak = 28
        TordeLix_To_Facturak = 29
        DraroTro_To_Facturak = 30
    End Enum

    ''' <summary>
    ''' _Default takes 0, so ASCII is 1, UTF7 is 2 and UTF8 is 3. The constructor picks ASCII, not
    ''' _Default.
    ''' </summary>
    Enum eEncodingType
        _Default = 0
        ASCII = 1
        UTF7 = 2
        UTF8 = 3
    End Enum

#End Region

    ''' <summary>
    ''' Initialised to "{0}". Used as a .NET composite format string, this default passes the
    ''' argument through unchanged: 42 becomes "42". A mask such as "A-{0}" would give "A-42".
    ''' </summary>
    Public Property CodeMask As String = "{0}"
    ''' <summary>
    ''' These members take implicit codes: ASCII is 0, Predefinido is 1, UTF7 is 2 and UTF8 is 3. A
    ''' plain integer cast from eEncodingType shifts the low values. ASCII, code 1, lands on
    ''' Predefinido and _Default, code 0, lands on ASCII, while UTF7 and UTF8 line up.
    ''' </summary>
    Public Enum eEncoding
        ASCII
        Predefinido
        UTF7
        UTF8
    End Enum
End Class
