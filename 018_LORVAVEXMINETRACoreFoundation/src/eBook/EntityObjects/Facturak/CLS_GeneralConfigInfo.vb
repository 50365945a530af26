' Holds one general e-invoicing configuration record: its enumerations, its field-name constants
' and one property with a default for each setting. Enumerations give the allowed values, and
' several let more than one name stand for a single number. FieldName supplies a string name for
' almost every property, mostly equal to the identifier. The properties get their values from
' initializers when an instance is built. Two computed properties reuse the storage of
' IdZalrevikProject and IsAutomaticSending2Zalrevik instead of holding their own.
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.AccountsReceivable

Namespace eBook.EntityObjects.Facturak
    Public Class CLS_GeneralConfigInfo

#Region " Constants "

        ''' <summary>
        ''' All values are explicit, so the order of declaration does not matter:
        ''' Version_4_0_CFDI_PAC_2022 is declared after aliases yet is still 5. The aliases are the
        ''' same value, so eCFDVersion.CFDI_V3_3 = eCFDVersion.V33 is True (both 4). [Enum].Parse
        ''' accepts any alias, and "CFDI40" parses to 5. ToString on a shared value may return any
        ''' of its names, so compare values, not name strings.
        ''' </summary>
        Public Enum eCFDVersion
            Version_2_CFD_2010 = 0
            Version_3_CFDI_PAC = 1
            Version_2_2_CFD_2012 = 2
            Version_3_2_CFDI_PAC_2012 = 3
            Version_3_3_CFDI_PAC_2017 = 4
            ' The names the callers use for the same versions, and version 4.0.
            Cfdv2 = Version_2_CFD_2010
            Cfdv20 = Version_2_CFD_2010
            CFD_2 = Version_2_CFD_2010
            v10 = Version_2_CFD_2010
            v11 = Version_2_CFD_2010
            Anexo_20 = Version_2_CFD_2010
            AnexoVigesimo = Version_2_CFD_2010
            CFD_3 = Version_3_CFDI_PAC
            Cfdv30 = Version_3_CFDI_PAC
            CFDI_V3 = Version_3_CFDI_PAC
            ver3 = Version_3_CFDI_PAC
            Version31 = Version_3_CFDI_PAC
            v22 = Version_2_2_CFD_2012
            FoliosLorvavex = Version_2_2_CFD_2012
            V32 = Version_3_2_CFDI_PAC_2012
            Version32 = Version_3_2_CFDI_PAC_2012
            SAT2013 = Version_3_2_CFDI_PAC_2012
            Unificado = Version_3_2_CFDI_PAC_2012
            V33 = Version_3_3_CFDI_PAC_2017
            Version33 = Version_3_3_CFDI_PAC_2017
            CFD_33 = Version_3_3_CFDI_PAC_2017
            CFDV33 = Version_3_3_CFDI_PAC_2017
            CFDI_V3_3 = Version_3_3_CFDI_PAC_2017
            v3_3 = Version_3_3_CFDI_PAC_2017
            ver3_3 = Version_3_3_CFDI_PAC_2017
            eVersion33 = Version_3_3_CFDI_PAC_2017
            F_3_3 = Version_3_3_CFDI_PAC_2017
            Version33RVOE = Version_3_3_CFDI_PAC_2017
            VPagosCFDI = Version_3_3_CFDI_PAC_2017
            CFD33 = Version_3_3_CFDI_PAC_2017
            CFDI_3_3 = Version_3_3_CFDI_PAC_2017
            Version_4_0_CFDI_PAC_2022 = 5
            CFDI40 = Version_4_0_CFDI_PAC_2022
            CFDI_4_0 = Version_4_0_CFDI_PAC_2022
            CFDI_V4 = Version_4_0_CFDI_PAC_2022
            Ver40 = Version_4_0_CFDI_PAC_2022
            VERSION_33 = Version_3_3_CFDI_PAC_2017
            CFDI_40 = Version_4_0_CFDI_PAC_2022
        End Enum

        ''' <summary>
        ''' Values run from 0 to 27, and NoDefinido starts the new numbers at 8 right after
        ''' InvoiceOne (7). An alias is equal to its target, so ePSECFDI.SF =
        ''' ePSECFDI.SolucionFactible (3). InvoiceOneV4_ComercioDigital is 7, equal to InvoiceOne
        ''' and not to ComercioDigital (4), despite its name.
        ''' </summary>
        Public Enum ePSECFDI
            Edicom = 0
            Konesh = 1
            Ecodex = 2
            SolucionFactible = 3
            ComercioDigital = 4
            FacturaInteligente = 5
            FactureHoy = 6
            InvoiceOne = 7
            ' The names the callers use for the same PACs, and the PACs the first commit's enumeration lacks.
            EdicomFac = Edicom
            EdicomInvoiceV4 = Edicom
            CFDI_Edicom = Edicom
            Solución_Factible = SolucionFactible
            FacturaHoy = FactureHoy
            FacturaHoyVS = FactureHoy
            Facture = FactureHoy
            FacturaOne = InvoiceOne
            InvoiceOneV4_ComercioDigital = InvoiceOne
            NoDefinido = 8
            Finkok = 9
            SmartWeb = 10
            ConectaCFDI = 11
            DOKUKI = 12
            MINETRA = 13
            PROFACT = 14
            STORMSOFT = 15
            TecnoCFD = 16
            ADD = 17
            CFDI_AgentePAC = 18
            CFDI_BuzonTributFiscal = 19
            CFDI_FolPrivados = 20
            CFDI_FormasDigitales = 21
            CFDI_Gecovisa = 22
            CFDI_Grupo_DECICO = 23
            CFDI_Profesional_MisCuentas = 24
            CFDI_ServiciosAdmonCFD = 25
            SF = SolucionFactible
            EcomercioDigital = ComercioDigital
            ePlanning = 26
            FacturacionModerna = 27
        End Enum

        ''' <summary>
        ''' Every member has its own value from 0 to 6, so ToString always gives a single name here;
        ''' TipoPagoClientes starts at DefaultC.
        ''' </summary>
        Public Enum eTipoClientePago
            DefaultC = 0
            OASIS = 1
            HoteleroGenerico = 2
            ' Kinds the callers name that the first commit's enumeration lacks.
            NoAplica = 3
            PagoNormal = 4
            SinPagos = 5
            Precodificados = 6
        End Enum

        ''' <summary>
        ''' ImportProcessPrefacturas is stored as Integer, not as this type, so its default 0
        ''' matches Ninguno only by number, and out-of-range integers are kept as given.
        ''' </summary>
        Public Enum eImportProcessPrefacturas
            Ninguno = 0
            Excel = 1
            Galbedex_OnQ = 2
            Micros_POS = 3
            Navision_XML = 4
        End Enum
        ''' <summary>
        ''' Nombre_del_Cliente and RazonSocial are both 1, and the added orders continue at 4
        ''' through 6. The ImportProcessSortBy property is an Integer whose default 0 equals RFC.
        ''' </summary>
        Public Enum eImportProcessSortBy
            RFC = 0
            RazonSocial = 1
            AñoMes = 2
            Año = 3
            ' The names the callers use for the same orders, and orders the first commit's enumeration lacks.
            Nombre_del_Cliente = RazonSocial
            Fecha = 4
            Fecha_x_Rfc_x_Serie = 5
            Serie_Folio = 6
        End Enum

        ''' <summary>
        ''' The idCxCProcesoDeContabilizacion property is an Integer, and its default 0 equals
        ''' CxC_FacturakStandard.
        ''' </summary>
        Public Enum eCxC_IdProcesoDeContabilizacion
            CxC_FacturakStandard = 0
            CxC_AsientoAldevia = 1
            CxC_AsientoDorlaTix = 2
        End Enum

        ''' <summary>
        ''' Only two values exist, and Si shares 1 with ValidaNet_To_MsDynamicsGP, so a value parsed
        ''' from either name compares equal.
        ''' </summary>
        Public Enum eFeedBackProcessValNet
            None = 0
            ValidaNet_To_MsDynamicsGP = 1
            ' The name the callers use for the same process.
            Si = ValidaNet_To_MsDynamicsGP
        End Enum

        ''' <summary>
        ''' NameOf yields the identifier it names as a string, so in most of these constants the
        ''' text equals the constant's own name, and renaming the constant changes the stored text
        ''' too. The few written as literals do not follow a rename, and four of them differ from
        ''' the identifier: Id, MostrarFhaGenerarCFD, ModoAgenciasAuto and feedBackprocess.
        ''' </summary>
        Public Class FieldName

            ''' <summary>
            ''' Id maps to "num_doc", not to "Id", so lookups by the property's name will not find
            ''' this field.
            ''' </summary>
            Public Const Id As String = "num_doc"
            Public Const CFDVersion As String = NameOf(CFDVersion)
            Public Const MostrarFhaGenerarCFD As String = "FhaGenerarCFD"
            Public Const FechaContabilizacion As String = NameOf(FechaContabilizacion)
            Public Const ModoAgenciasAuto As String = "AgenciasAuto"
            Public Const PSECFDI As String = NameOf(PSECFDI)
            Public Const CFDIEnProduccion As String = NameOf(CFDIEnProduccion)
            Public Const UserName As String = NameOf(UserName)
            Public Const Password As String = NameOf(Password)
            Public Const ImportedDirectory As String = NameOf(ImportedDirectory)
            Public Const OldDaysAllowedForImport As String = NameOf(OldDaysAllowedForImport)
            Public Const AllowImportUnauthorized As String = NameOf(AllowImportUnauthorized)
            Public Const ImportCFDIdentity As String = NameOf(ImportCFDIdentity)
            Public Const SendCFDIToMinetra As String = NameOf(SendCFDIToMinetra)
            Public Const ImportProcessPrefacturas As String = NameOf(ImportProcessPrefacturas)
            Public Const ImportInputDirectory As String = NameOf(ImportInputDirectory)
            Public Const ValidateforWebService As String = NameOf(ValidateforWebService)
            Public Const NoDecimalesCFD As String = NameOf(NoDecimalesCFD)
            Public Const IdIntegrador As String = NameOf(IdIntegrador)
            Public Const ValidateXMLforWebService As String = NameOf(ValidateXMLforWebService)
            Public Const CxCContabilizaAutomatica As String = NameOf(CxCContabilizaAutomatica)
            Public Const HideExchangeRateXML As String = NameOf(HideExchangeRateXML)
            Public Const RegimenFiscal As String = NameOf(RegimenFiscal)
            Public Const Konesh_cuenta As String = NameOf(Konesh_cuenta)
            Public Const Konesh_token As String = NameOf(Konesh_token)
            Public Const Konesh_usuario As String = NameOf(Konesh_usuario)
            Public Const Konesh_password As String = NameOf(Konesh_password)
            Public Const IdVistaFacturasFijas As String = NameOf(IdVistaFacturasFijas)
            Public Const IdZalrevikProject As String = NameOf(IdZalrevikProject)
            Public Const IsDigitalizadorFacturak As String = NameOf(IsDigitalizadorFacturak)
            Public Const IsDigitalizadorValidaNET As String = NameOf(IsDigitalizadorValidaNET)
            Public Const IsAutomaticSending2Zalrevik As String = NameOf(IsAutomaticSending2Zalrevik)
            Public Const ImportProcessSortBy As String = NameOf(ImportProcessSortBy)
            Public Const SavePDFInDB As String = NameOf(SavePDFInDB)
            Public Const FieldsOperation As String = NameOf(FieldsOperation)
            Public Const IsPDFRequired As String = NameOf(IsPDFRequired)
            Public Const FormatOutputName As String = NameOf(FormatOutputName)
            Public Const IsAutoSendAcuse As String = NameOf(IsAutoSendAcuse)
            Public Const SeEnviaAlGenerar As String = NameOf(SeEnviaAlGenerar)
            Public Const SeImprimeAlGenerar As String = NameOf(SeImprimeAlGenerar)
            Public Const IdProjectHistorial As String = NameOf(IdProjectHistorial)
            Public Const CierreDiarioActivo As String = NameOf(CierreDiarioActivo)
            Public Const ConservaNombreOriginal As String = NameOf(ConservaNombreOriginal)
            Public Const SeEnviaCC As String = NameOf(SeEnviaCC)
            Public Const ValInterna As String = NameOf(ValInterna)
            Public Const ValidarSoloEnSAT As String = NameOf(ValidarSoloEnSAT)
            Public Const IdSINFProject As String = NameOf(IdSINFProject)
            Public Const CuentaPagoDefault As String = NameOf(CuentaPagoDefault)
            Public Const ValListas As String = NameOf(ValListas)
            ''' <summary>
            ''' The constant's identifier is spelled feedBackprocess, but its text is
            ''' "FeedBackProcess", matching the property's spelling rather than the constant's.
            ''' </summary>
            Public Const feedBackprocess As String = "FeedBackProcess"
            Public Const SerieNCAnticipo As String = NameOf(SerieNCAnticipo)
            Public Const AppendTaxAlways As String = NameOf(AppendTaxAlways)
            Public Const GenericPDF As String = NameOf(GenericPDF)
            Public Const idCxCProcesoDeContabilizacion As String = NameOf(idCxCProcesoDeContabilizacion)
            Public Const SeriePAGDefault As String = NameOf(SeriePAGDefault)
            Public Const TipoPagoClientes As String = NameOf(TipoPagoClientes)
            Public Const CorreosPago As String = NameOf(CorreosPago)
            Public Const PSECFDIconsultas As String = NameOf(PSECFDIconsultas)
            Public Const CuentasPropinas As String = NameOf(CuentasPropinas)
        End Class

#End Region

        ''' <summary>
        ''' Property initializers run before this constructor body, so every property already holds
        ''' its declared default here; this assignment leaves ValidarSoloEnSAT True, the same as its
        ''' initializer.
        ''' </summary>
        Public Sub New()
            Me.ValidarSoloEnSAT = True
        End Sub

#Region " Properties "

        Public Property Id As Integer
        ''' <summary>
        ''' The default is the lowest version, 0; code that sets nothing gets Version_2_CFD_2010.
        ''' </summary>
        Public Property CFDVersion As eCFDVersion = eCFDVersion.Version_2_CFD_2010
        Public Property FechaContabilizacion As Boolean
        Public Property MostrarFhaGenerarCFD As Boolean = False
        Public Property ModoAgenciasAuto As Boolean = False
        Public Property PSECFDI As ePSECFDI = ePSECFDI.Edicom
        Public Property UserName As String = "usuario_demo"
        Public Property Password As String = "<PASSWORD>"
        Public Property CFDIEnProduccion As Boolean = False
        ''' <summary>
        ''' The path is built from Environment.CurrentDirectory at the moment each instance is
        ''' created, so it follows the working directory of that time. For example, from C:\App it
        ''' yields C:\App\Importaciones\Facturas.
        ''' </summary>
        Public Property ImportedDirectory As String = IO.Path.Combine(Environment.CurrentDirectory, "Importaciones\Facturas")
        Public Property OldDaysAllowedForImport As Integer = 30
        Public Property AllowImportUnauthorized As Boolean = False
        Public Property ImportCFDIdentity As Boolean = False
        Public Property SendCFDIToMinetra As Boolean = True
        Public Property ImportProcessPrefacturas As Integer = 0
        ''' <summary>
        ''' Starts with the same path as ImportedDirectory, but the two are separate properties, so
        ''' changing one does not move the other.
        ''' </summary>
        Public Property ImportInputDirectory As String = IO.Path.Combine(Environment.CurrentDirectory, "Importaciones\Facturas")
        Public Property ValidateforWebService As Boolean = True
        Public Property ValidateXMLforWebService As Boolean = True
        Public Property NoDecimalesCFD As Integer = 2
        ''' <summary>
        ''' The initializer calls LORVAVEX.EVRERA.Funciones.Codifica_ once per instance, so the
        ''' default stored is that call's result, not the literal. A value assigned later through
        ''' the setter is stored exactly as given, with no call.
        ''' </summary>
        Public Property IdIntegrador As String = LORVAVEX.EVRERA.Funciones.Codifica_("<INTEGRATOR_ID>")
        Public Property CxCContabilizaAutomatica As Boolean = False
        Public Property HideExchangeRateXML As Boolean = False
        Public Property RegimenFiscal As String = String.Empty
        ''' <summary>
        ''' The four Konesh properties each take their defaults through the same Codifica_ call per
        ''' instance; any exception it throws would surface from New.
        ''' </summary>
        Public Property Konesh_cuenta As String = LORVAVEX.EVRERA.Funciones.Codifica_("<KONESH_ACCOUNT>")
        Public Property Konesh_token As String = LORVAVEX.EVRERA.Funciones.Codifica_("<KONESH_TOKEN>")
        Public Property Konesh_usuario As String = LORVAVEX.EVRERA.Funciones.Codifica_("cuenta@empresa.example")
        Public Property Konesh_password As String = LORVAVEX.EVRERA.Funciones.Codifica_("<KONESH_PASSWORD>")
        Public Property IdVistaFacturasFijas As Integer = 0
        Public Property IdZalrevikProject As Integer = 0
        Public Property IsDigitalizadorFacturak As Boolean = False
        Public Property IsDigitalizadorValidaNET As Boolean = False
        Public Property IsAutomaticSending2Zalrevik As Boolean = False
        Public Property ImportProcessSortBy As Integer = 0
        Public Property SavePDFInDB As Boolean = False
        Public Property FieldsOperation As String = String.Empty
        Public Property IsPDFRequired As Boolean = False
        Public Property FormatOutputName As String = String.Empty
        Public Property IsAutoSendAcuse As Boolean = False
        Public Property SeEnviaAlGenerar As Boolean = False
        Public Property SeImprimeAlGenerar As Boolean = False
        Public Property CierreDiarioActivo As Boolean = False
        Public Property IdProjectHistorial As Integer = 0
        Public Property ConservaNombreOriginal As Boolean = False
        Public Property SeEnviaCC As Boolean = False
        Public Property ValInterna As String = String.Empty
        ''' <summary>
        ''' True both from this initializer and from the constructor, making it one of the few
        ''' Boolean settings that begin True, along with SendCFDIToMinetra, the two Validate
        ''' settings and AppendTaxAlways.
        ''' </summary>
        Public Property ValidarSoloEnSAT As Boolean = True
        Public Property IdSINFProject As Integer = 0
        Public Property CuentaPagoDefault As String = String.Empty
        Public Property ValListas As String = String.Empty
        ''' <summary>
        ''' Starts at None (0), so no feedback process is selected until one is set.
        ''' </summary>
        Public Property FeedBackProcess As eFeedBackProcessValNet = eFeedBackProcessValNet.None
        Public Property SerieNCAnticipo As String = String.Empty
        Public Property AppendTaxAlways As Boolean = True
        Public Property GenericPDF As Boolean = False
        Public Property idCxCProcesoDeContabilizacion As Integer = 0
        Public Property SeriePAGDefault As String = String.Empty
        Public Property TipoPagoClientes As eTipoClientePago = eTipoClientePago.DefaultC
        Public Property CorreosPago As String = String.Empty
        ''' <summary>
        ''' Has no initializer, so it starts at 0, which is Edicom, the same PAC as the PSECFDI
        ''' default, until set.
        ''' </summary>
        Public Property PSECFDIconsultas As ePSECFDI
        Public Property CuentasPropinas As String = String.Empty
#End Region


        ' Guardata's project and automatic sending under the names Facturak's code gives them.
        Public Property IdGuardataProject As Integer
            Get
                ' No field of its own: the getter reads IdZalrevikProject, so both names always
                ' show the same number, and FieldName has only the IdZalrevikProject entry.
                Return IdZalrevikProject
            End Get
            Set(value As Integer)
                ' Writing through this name changes IdZalrevikProject, so setting it to 5 makes
                ' IdZalrevikProject 5 as well.
                IdZalrevikProject = value
            End Set
        End Property

        ''' <summary>
        ''' Works the same as IdGuardataProject but for the Boolean flag: reads and writes go to
        ''' IsAutomaticSending2Zalrevik, so the two names can never disagree.
        ''' </summary>
        Public Property IsAutomaticSending2Guardata As Boolean
            Get
                Return IsAutomaticSending2Zalrevik
            End Get
            Set(value As Boolean)
                IsAutomaticSending2Zalrevik = value
            End Set
        End Property

        ''' <summary>
        ''' An auto-property with no initializer and no FieldName constant, so it starts False. Code
        ''' that builds field names from FieldName will not include it.
        ''' </summary>
        Public Property EstadoDeCuentaCombustible As Boolean
    End Class
End Namespace
