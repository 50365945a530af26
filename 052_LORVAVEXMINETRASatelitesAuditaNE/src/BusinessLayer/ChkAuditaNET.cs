/*
 * Registers the AuditaNET module with its host by overriding the CLS_AssemblyStructure members for
 * name, description, icon and book structures, and runs the setup that brings a database up to the
 * module's current layout. ExecuteAssemblyBookStructure is the entry point. It opens a shared set
 * of connections and transactions, calls the base structure update, and then runs a fixed chain of
 * private steps that seed data and create reports, subsets, integrators, procedures, dashboards,
 * indexes, menu, ribbon and registry entries. It commits at the end or rolls back on the first
 * exception. Later steps read Ids that earlier steps produce, so the order of the chain matters.
 */
using DevExpress.XtraSplashScreen;
using Microsoft.Win32;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ContabilidadElectronica;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Restricciones;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Funciones;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BussinesLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CatalogoSAT;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using System;
using System.Collections.Generic;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using static LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo;
using static LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo;
using static LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo;
using System.Reflection;
using LORVAVEX.EVRERA.Clases;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Complementos.ImpLocal;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.Digitalizador;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CatalogosCFDI;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    // these names stand in two of the referenced namespaces: the one this file means
    using CLS_Book = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book;

    /// <summary>
    /// Module descriptor. The overrides answer the host's questions about the module, and
    /// ExecuteAssemblyBookStructure with its private helpers performs install or upgrade. The class
    /// keeps no instance state: every helper builds its own business objects and works only through
    /// the database, the registry or the working directory.
    /// </summary>
    public class ChkAuditaNET : CLS_AssemblyStructure
    {
        /// <summary>
        /// Program code of the module. It is passed to every GetBookStructure call, stored as
        /// ProgramCode on each menu item and ribbon entry, and handed to the duplicate-menu and
        /// folder-permission fixes. Changing it changes the key under which all of those rows are
        /// created and looked up here.
        /// </summary>
        public const string m_AssemblyName = "AuditaNET";
        private const string m_AssemblyDescription = "";
        /// <summary>
        /// Executable launched by most EXE menu options and by the default item of the initial task
        /// list. CreateOrUpdateInitialTaskList matches stored items against this exact text, so
        /// changing it makes the next run add a second item rather than update the existing one.
        /// </summary>
        private const string m_DefaultGuardataExe = "AuditaNET.exe";
        private const string m_DefaultIntegradorCode = "eIntegradorTrabajadores";


        public ChkAuditaNET()
        {

        }

        
        /// <summary>
        /// Returns the program name from the resources, not the m_AssemblyName constant.
        /// FixIEBrowserEmulator builds its registry value name from this result, so that value
        /// follows the resource text even where it differs from the constant.
        /// </summary>
        public override string GetAssemblyName()
        {
            return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources.ProgramName;
        }

        public override string GetAssemblyDescription()
        {
            return LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources.ProgramDescription;
        }

        /// <summary>
        /// The resource is cast to Image because the host expects the base class's Image return
        /// type.
        /// </summary>
        public override System.Drawing.Image GetAssemblyIcon()
        {
            return (System.Drawing.Image)LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources.auditanetICON;
        }

        public override string GetAssemblyUrl()
        {
            return "www.vendor.example";
        }

        /// <summary>
        /// Builds the list of book structures the module declares, in the order of the Add calls.
        /// Each entry comes from a business class's GetBookStructure, or from a specifically named
        /// variant, called with m_AssemblyName so that the structure carries this module's program
        /// code. Several tables appear twice: once from an AuditaNET SAT class and once from a
        /// Guardata or Facturak counterpart. Apart from the ActualizacionNuevosEstatus call, every
        /// line only constructs a business object and appends the structure that object returns.
        /// </summary>
        public override List<CLS_BookStructure> GetDefaultBookStruct()
        {
            List<CLS_BookStructure> lstBookstruct = new List<CLS_BookStructure>();
            
            CLS_gComproanteSAT_BAL gComprobanteBAL = new CLS_gComproanteSAT_BAL();
            lstBookstruct.Add(gComprobanteBAL.GetBookStructure(m_AssemblyName));

            // Guardata counterpart of the comprobante book above. Both the SAT and the general
            // variants are listed, and ExecuteAssemblyBookStructure later alters both variants of
            // gMaestra and the bitácora as a pair in the same way.
            Guardata.Core.BusinessLayer.CLS_gComprobanteBAL gComprobanteBAL2 = new Guardata.Core.BusinessLayer.CLS_gComprobanteBAL();
            lstBookstruct.Add(gComprobanteBAL2.GetBookStructure(m_AssemblyName));
            
            CLS_Bitacora_BAL gBitacoraBAL = new CLS_Bitacora_BAL();
            lstBookstruct.Add(gBitacoraBAL.GetBookStructure(m_AssemblyName));
            
            LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_BitacoraBAL gBitacoraBAL2 = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_BitacoraBAL();
            lstBookstruct.Add(gBitacoraBAL2.GetBookStructure(m_AssemblyName));
            
            CLS_gMaestraSAT_BAL gMaestraBAL = new CLS_gMaestraSAT_BAL();
            lstBookstruct.Add(gMaestraBAL.GetBookStructure(m_AssemblyName));

            Guardata.Core.BusinessLayer.CLS_gMaestraBAL gMaestraBAL2 = new Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
            lstBookstruct.Add(gMaestraBAL2.GetBookStructure(m_AssemblyName));

            CLS_CompaniaBAL compBAL = new CLS_CompaniaBAL();
            lstBookstruct.Add(compBAL.GetCompanyInfoBookStructure(m_AssemblyName));
       
            CLS_ReciboSAT_BAL reciboSAT = new CLS_ReciboSAT_BAL();
            lstBookstruct.Add(reciboSAT.GetBookStructure(m_AssemblyName));
            
            LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_ReciboBAL recibo = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_ReciboBAL();
            lstBookstruct.Add(recibo.GetBookStructure(ChkAuditaNET.m_AssemblyName));
            
            LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_gTipoComprobante gTC = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_gTipoComprobante();
            lstBookstruct.Add(gTC.GetBookStructure(m_AssemblyName));

            LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_gOrigen orig = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_gOrigen();
            lstBookstruct.Add(orig.GetBookStructure(m_AssemblyName));

            CLS_GeneralConfig_BAL generalConfigBll = new CLS_GeneralConfig_BAL();
            lstBookstruct.Add(generalConfigBll.GetBookStructure(m_AssemblyName));

            CLS_AgrupacionesSAT_BAL agrupacionSATBAL = new CLS_AgrupacionesSAT_BAL();
            lstBookstruct.Add(agrupacionSATBAL.GetBookStructure(m_AssemblyName));
       
            LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_AgrupacionesBAL agrupacionesBAL = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_AgrupacionesBAL();
            lstBookstruct.Add(agrupacionesBAL.GetBookStructure(m_AssemblyName));
        
            CLS_GruposComprobantesSAT_BAL gruposCompBAL = new CLS_GruposComprobantesSAT_BAL();
            lstBookstruct.Add(gruposCompBAL.GetBookStructure(m_AssemblyName));

            LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_GruposComprobantesBAL gruposCompBAL2 = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_GruposComprobantesBAL();
            lstBookstruct.Add(gruposCompBAL2.GetBookStructure(m_AssemblyName));

            CLS_GruposNombresSAT_BAL gruposNomBAL = new CLS_GruposNombresSAT_BAL();
            lstBookstruct.Add(gruposNomBAL.GetBookStructure(m_AssemblyName));
            
            LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_GruposNombresBAL gruposNomBAL2 = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_GruposNombresBAL();
            lstBookstruct.Add(gruposNomBAL2.GetBookStructure(m_AssemblyName));

            // Client, employee, branch and series classes expose their structure through
            // differently named methods such as GetClientsBookStructure. A newly added class has
            // to be called by whatever method name it offers.
            Client cliente = new Client();
            lstBookstruct.Add(cliente.GetClientsBookStructure(m_AssemblyName));

            CLS_ProductBAL product = new CLS_ProductBAL();
            lstBookstruct.Add(product.GetBookStructure(m_AssemblyName));

            CLS_SupplierBAL supplier = new CLS_SupplierBAL();
            lstBookstruct.Add(supplier.GetBookStructure(m_AssemblyName));

            CLS_ProductSupplier productSupplier = new CLS_ProductSupplier();
            lstBookstruct.Add(productSupplier.GetBookStructure(m_AssemblyName));

            CLS_EmployeeBAL empleado = new CLS_EmployeeBAL();
            lstBookstruct.Add(empleado.GetEmployeeBookStructure(m_AssemblyName));

            CLS_ProductTrabajadorBAL productTrabajador = new CLS_ProductTrabajadorBAL();
            lstBookstruct.Add(productTrabajador.GetBookStructure(m_AssemblyName));

            CLS_RegistroComprobantesDescargados_BAL RegistroComprobantesDescargadosBAL = new CLS_RegistroComprobantesDescargados_BAL();
            lstBookstruct.Add(RegistroComprobantesDescargadosBAL.GetBookStructure(m_AssemblyName));

            CLS_ImpuestosTrasladosBAL ImpuestosTrasladosBAL = new CLS_ImpuestosTrasladosBAL();
            lstBookstruct.Add(ImpuestosTrasladosBAL.GetBookStructure(m_AssemblyName));

            CLS_ImpuestosRetencionesBAL ImpuestosRetencionesBAL = new CLS_ImpuestosRetencionesBAL();
            lstBookstruct.Add(ImpuestosRetencionesBAL.GetBookStructure(m_AssemblyName));

            CLS_SucursalBAL sucursalbal = new CLS_SucursalBAL();
            lstBookstruct.Add(sucursalbal.GetSucursalesBookStructure(m_AssemblyName));

            CLS_SerieBAL seriesBAL = new CLS_SerieBAL();
            lstBookstruct.Add(seriesBAL.GetSeriesBookStructure(m_AssemblyName));

            CLS_UserSerieBAL serieUserBAL = new CLS_UserSerieBAL();
            lstBookstruct.Add(serieUserBAL.GetBookStructure(m_AssemblyName));

            CLS_UserSucursalBAL sucursalUserBAL = new CLS_UserSucursalBAL();
            lstBookstruct.Add(sucursalUserBAL.GetBookStructure(m_AssemblyName));

            CLS_FielTemporal_BAL fielTemporalBAL = new CLS_FielTemporal_BAL();
            lstBookstruct.Add(fielTemporalBAL.GetBookStructure(m_AssemblyName));

            // The payments complement contributes seven structures, through GetBookStructure and
            // GetBookStructure2 to GetBookStructure7, all from one instance. A further table for
            // this complement would need another numbered call here.
            CLS_ComplementosPagosSATBAL cPagosBAL = new CLS_ComplementosPagosSATBAL();
            lstBookstruct.Add(cPagosBAL.GetBookStructure(m_AssemblyName));
            lstBookstruct.Add(cPagosBAL.GetBookStructure2(m_AssemblyName));
            lstBookstruct.Add(cPagosBAL.GetBookStructure3(m_AssemblyName));
            lstBookstruct.Add(cPagosBAL.GetBookStructure4(m_AssemblyName));
            lstBookstruct.Add(cPagosBAL.GetBookStructure5(m_AssemblyName));
            lstBookstruct.Add(cPagosBAL.GetBookStructure6(m_AssemblyName));
            lstBookstruct.Add(cPagosBAL.GetBookStructure7(m_AssemblyName));

            CLS_ResultSATProcess_BAL ResultSATProcessBAL = new CLS_ResultSATProcess_BAL();
            lstBookstruct.Add(ResultSATProcessBAL.GetBookStructure(m_AssemblyName));

            Facturak.BusinessLayer.CLS_QRCodeBAL QRBAL = new Facturak.BusinessLayer.CLS_QRCodeBAL();
            lstBookstruct.Add(QRBAL.GetBookStructure(m_AssemblyName));

            // Comercio exterior contributes three structures from one instance, in the same way as
            // the payments complement above.
            CLS_ComercioExteriorSAT_BAL comercioExteriorBll = new CLS_ComercioExteriorSAT_BAL();
            lstBookstruct.Add(comercioExteriorBll.GetBookStructure(m_AssemblyName));
            lstBookstruct.Add(comercioExteriorBll.GetBookStructure2(m_AssemblyName));
            lstBookstruct.Add(comercioExteriorBll.GetBookStructure3(m_AssemblyName));
         
            CLS_Articulo69BAL articulo69 = new CLS_Articulo69BAL();
            lstBookstruct.Add(articulo69.GetBookStructure(m_AssemblyName));

            CLS_Articulo69B_BAL articulo69B = new CLS_Articulo69B_BAL();
            // This status correction runs whenever the list is built, not only during setup. Any
            // caller of GetDefaultBookStruct therefore triggers it before the 69-B structure is
            // appended.
            articulo69B.ActualizacionNuevosEstatus();                                                       //Verifica que el estatus sea el correcto despues de los cambios en la base
            lstBookstruct.Add(articulo69B.GetBookStructure(m_AssemblyName));

            CLS_EstatusInvestigacionBAL estatusInvestigacionBAL69B = new CLS_EstatusInvestigacionBAL();
            lstBookstruct.Add(estatusInvestigacionBAL69B.GetBookStructure(m_AssemblyName));

            CLS_HistorialVerificacionArticulo69BAL hvart69 = new CLS_HistorialVerificacionArticulo69BAL();
            lstBookstruct.Add(hvart69.GetBookStructure(m_AssemblyName));

            CLS_HistorialEstatusInvestigacionArticulo69BAL hstart69 = new CLS_HistorialEstatusInvestigacionArticulo69BAL();
            lstBookstruct.Add(hstart69.GetBookStructure(m_AssemblyName));

            CLS_Solicitud_BAL SolicitudBAL = new CLS_Solicitud_BAL();
            lstBookstruct.Add(SolicitudBAL.GetBookStructure(m_AssemblyName));       

            CLS_Verificacion_BAL VerificacionBAL = new CLS_Verificacion_BAL();
            lstBookstruct.Add(VerificacionBAL.GetBookStructure(m_AssemblyName));

            CLS_Descarga_BAL DescargaBAL = new CLS_Descarga_BAL();
            lstBookstruct.Add(DescargaBAL.GetBookStructure(m_AssemblyName));

            CLS_SatCfdiDiario_BAL SatCfdiDiarioBAL = new CLS_SatCfdiDiario_BAL();
            lstBookstruct.Add(SatCfdiDiarioBAL.GetBookStructure(m_AssemblyName));

            CLS_ConfigERP_BAL ConfigERPBAL = new CLS_ConfigERP_BAL();
            lstBookstruct.Add(ConfigERPBAL.GetBookStructure(m_AssemblyName));

            CLS_PagosERP_BAL PagosERPBAL = new CLS_PagosERP_BAL();
            lstBookstruct.Add(PagosERPBAL.GetBookStructure(m_AssemblyName));

            CLS_SupplierERP_BAL SupplierERPBAL = new CLS_SupplierERP_BAL();
            lstBookstruct.Add(SupplierERPBAL.GetBookStructure(m_AssemblyName));
        
            CLS_Digitalizador_BAL DigitalizadorBAL = new CLS_Digitalizador_BAL();
            lstBookstruct.Add(DigitalizadorBAL.GetBookStructure(m_AssemblyName));

            CLS_gMaestraObservaciones_BAL gObservacionesBAL = new CLS_gMaestraObservaciones_BAL();
            lstBookstruct.Add(gObservacionesBAL.GetBookStructure(m_AssemblyName));

            CLS_Conf_Import_SPBAL confImportSPDAL = new CLS_Conf_Import_SPBAL();
            lstBookstruct.Add(confImportSPDAL.GetBookStructure(m_AssemblyName));

            CLS_ImpuestoProductoBAL ImpuestoProductoBAL = new CLS_ImpuestoProductoBAL();
            lstBookstruct.Add(ImpuestoProductoBAL.GetBookStructure(m_AssemblyName));

            CLS_PagoConciliado_BAL PagoConciliadoBAL = new CLS_PagoConciliado_BAL();
            lstBookstruct.Add(PagoConciliadoBAL.GetBookStructure(m_AssemblyName));

            CLS_ExclusionesREP_BAL ExclusionesREPBAL = new CLS_ExclusionesREP_BAL();
            lstBookstruct.Add(ExclusionesREPBAL.GetBookStructure(m_AssemblyName));

            CLS_ProveedoresFactorajeERP_BAL ProveedoresFactorajeERPBAL = new CLS_ProveedoresFactorajeERP_BAL();
            lstBookstruct.Add(ProveedoresFactorajeERPBAL.GetBookStructure(m_AssemblyName));

            CLS_BalanzaComprobacion_BAL BalanzaComprobacionBAL = new CLS_BalanzaComprobacion_BAL();
            lstBookstruct.Add(BalanzaComprobacionBAL.GetBookStructure(m_AssemblyName));

            CLS_CatalogoCuenta_BAL CatalogoCuentaBAL = new CLS_CatalogoCuenta_BAL();
            lstBookstruct.Add(CatalogoCuentaBAL.GetBookStructure(m_AssemblyName));

            CLS_ConciliacionManualREP_BAL ConciliacionManualREPBAL = new CLS_ConciliacionManualREP_BAL();
            lstBookstruct.Add(ConciliacionManualREPBAL.GetBookStructure(m_AssemblyName));

            CLS_ClavesDiesel_BAL ClavesDieselBAL = new CLS_ClavesDiesel_BAL();
            lstBookstruct.Add(ClavesDieselBAL.GetBookStructure(m_AssemblyName));

            CLS_CuotaAnualDiesel_BAL CuotaAnualDieselBAL = new CLS_CuotaAnualDiesel_BAL();
            lstBookstruct.Add(CuotaAnualDieselBAL.GetBookStructure(m_AssemblyName));

            CLS_CuotaDiesel_BAL CuotaDieselBAL = new CLS_CuotaDiesel_BAL();
            lstBookstruct.Add(CuotaDieselBAL.GetBookStructure(m_AssemblyName));

            CLS_FormaDePagoDiesel_BAL FormaDePagoDieselBAL = new CLS_FormaDePagoDiesel_BAL();
            lstBookstruct.Add(FormaDePagoDieselBAL.GetBookStructure(m_AssemblyName));

            CLS_AddendaNumOrden_BAL AddendaNumOrden = new CLS_AddendaNumOrden_BAL();
            lstBookstruct.Add(AddendaNumOrden.GetBookStructure(m_AssemblyName));

            CLS_ValesDeDespensa_BAL ValesDeDespensaBAL = new CLS_ValesDeDespensa_BAL();
            lstBookstruct.Add(ValesDeDespensaBAL.GetBookStructure(m_AssemblyName));

            CLS_EstadoDeCuentaCombustibleBAL estadoDeCuentaCombustibleBll = new CLS_EstadoDeCuentaCombustibleBAL();
            lstBookstruct.Add(estadoDeCuentaCombustibleBll.GetBookStructure(m_AssemblyName));

            CLS_ACuentaTerceros_BAL ACTBAL = new CLS_ACuentaTerceros_BAL();
            lstBookstruct.Add(ACTBAL.GetBookStructure(m_AssemblyName));

            CLS_FieldsImport_BAL fieldsImportBAL = new CLS_FieldsImport_BAL();
            lstBookstruct.Add(fieldsImportBAL.GetBookStructure(m_AssemblyName));

            CLS_TipoRelacionCFDI_BAL TipoRelacionBAL = new CLS_TipoRelacionCFDI_BAL();
            lstBookstruct.Add(TipoRelacionBAL.GetBookStructure(m_AssemblyName));

            CLS_UUIDRelacionadoCFDI_BAL UUIDRelacionadoBAL = new CLS_UUIDRelacionadoCFDI_BAL();
            lstBookstruct.Add(UUIDRelacionadoBAL.GetBookStructure(m_AssemblyName));

            CLS_FailsImport_BAL FailsImportBAL = new CLS_FailsImport_BAL("");
            lstBookstruct.Add(FailsImportBAL.GetBookStructure(m_AssemblyName));

            CLS_ImpuestosLocalesBAL ImpuestosLocalesBAL = new CLS_ImpuestosLocalesBAL();
            lstBookstruct.Add(ImpuestosLocalesBAL.GetBookStructure(m_AssemblyName));

            CLS_RetencionesLocalesBAL RetencionesLocalesBAL = new CLS_RetencionesLocalesBAL();
            lstBookstruct.Add(RetencionesLocalesBAL.GetBookStructure(m_AssemblyName));

            CLS_TrasladosLocalesBAL TrasladosLocalesBAL = new CLS_TrasladosLocalesBAL();
            lstBookstruct.Add(TrasladosLocalesBAL.GetBookStructure(m_AssemblyName));

            CLS_BloqueoDescargas_BAL BloqueoDescargasBAL = new CLS_BloqueoDescargas_BAL("");
            lstBookstruct.Add(BloqueoDescargasBAL.GetBookStructure(m_AssemblyName));

            CLS_CFDIClaveProdServBAL CFDIClaveProdServBAL = new CLS_CFDIClaveProdServBAL();
            lstBookstruct.Add(CFDIClaveProdServBAL.GetBookStructure(m_AssemblyName));

            CLS_CFDIUsoCfdiBAL CFDIUsoCfdiBAL = new CLS_CFDIUsoCfdiBAL();
            lstBookstruct.Add(CFDIUsoCfdiBAL.GetBookStructure(m_AssemblyName));

            CLS_VisorPortalSATBAL VisorPortalSATBAL = new CLS_VisorPortalSATBAL();
            lstBookstruct.Add(VisorPortalSATBAL.GetBookStructure(m_AssemblyName));

            CLS_MetadatosSAT_BAL dbMetadatos = new CLS_MetadatosSAT_BAL("");
            lstBookstruct.Add(dbMetadatos.GetBookStructure(m_AssemblyName));

            CLS_PHPMetadatos_BAL PHPMetadatos_BAL = new CLS_PHPMetadatos_BAL("");
            lstBookstruct.Add(PHPMetadatos_BAL.GetBookStructure(m_AssemblyName));

            CLS_VisoresSATBAL VisoresSATBAL = new CLS_VisoresSATBAL();
            lstBookstruct.Add(VisoresSATBAL.GetBookStructure(m_AssemblyName));

            CLS_VisoresSATDataBAL visoresSATDataBAL = new CLS_VisoresSATDataBAL();
            lstBookstruct.Add(visoresSATDataBAL.GetBookStructure(m_AssemblyName));

            CLS_CodigoPostalBAL cpostal = new CLS_CodigoPostalBAL();
            lstBookstruct.Add(cpostal.GetBookStructure(m_AssemblyName));

            CLS_EstadoBAL estado = new CLS_EstadoBAL();
            lstBookstruct.Add(estado.GetBookStructure(m_AssemblyName));

            CLS_LocalidadBAL localidad = new CLS_LocalidadBAL();
            lstBookstruct.Add(localidad.GetBookStructure(m_AssemblyName));

            CLS_MunicipioBAL municipio = new CLS_MunicipioBAL();
            lstBookstruct.Add(municipio.GetBookStructure(m_AssemblyName));

            // Paper's books (ChkPaper's list), made here before fillDefaultDataSource adds Paper's settings row.
            lstBookstruct.AddRange(new Paper.ChkPaper().GetDefaultBookStruct());

            // The list order is the order of the Add calls, with Paper's structures appended last.
            return lstBookstruct;
        }

        /// <summary>
        /// Entry point for install or upgrade. All steps run between
        /// StartConnectionsAndTransactions and CloseWithCommit. An exception from any step reaches
        /// the catch, which closes the wait form and calls CloseWithRollBack. Registry values and
        /// the background image file written along the way are outside any database transaction and
        /// stay in place after a rollback. The method returns the count from the base structure
        /// update, or 0 when the connection check skips the whole run.
        /// </summary>
        public override int ExecuteAssemblyBookStructure()
        {
            var CHKConnections = new CLS_CHKConnections(); 

            // intReg stays 0 unless the base update runs. It is the value returned on both normal
            // exit paths.
            int intReg = 0;

            try
            {
                // Opens the connections and begins their transactions. Exactly one of
                // CloseWithCommit or CloseWithRollBack below ends them, except on the path where
                // every property stays null.
                CHKConnections.StartConnectionsAndTransactions();

                // Si ejecutamos els BookStructures existentes en el programa
                if (!CHKConnections.GetType().GetProperties().All(p => p.GetValue(CHKConnections) == null))
                {
                    // Reached only when at least one public property of CHKConnections is non-null
                    // after opening. If all are null, the setup is skipped and 0 is returned with
                    // nothing committed or closed. The instance is stored on the static
                    // SqlHelper.CHKConnections, and the catch block tests that same static before
                    // rolling back.
                    SqlHelper.CHKConnections = CHKConnections;
                    
                    // Opens the wait form whose text the later steps update. CreaIndicesATablas
                    // closes it in its finally block, so later steps check IsSplashFormVisible or
                    // reopen it before writing messages.
                    SplashScreenManager.ShowForm(new Form(), typeof(WaitForm1), true, true, false);
                    SplashScreenManager.Default.SetWaitFormDescription("Verificando estructuras...");

                    // Created early but used only once, for FixFoldersPermissions near the end of
                    // the run.
                    CLS_Fixes_DAL fixesDAL = new CLS_Fixes_DAL();
                    // Runs before the base update, on the Estuder configuration connection rather
                    // than the book connection that most other steps use.
                    RequiredColumns();

                    // primero actualizaimos la estructura Core, bookstruct.
                    intReg = base.ExecuteAssemblyBookStructure();

                    // Static adjustment of the QR code field. It runs after the base update, so it
                    // works on the tables as that update left them.
                    Facturak.BusinessLayer.CLS_QRCodeBAL.AlterTableFieldQRCode();

                    fillDefaultDataSource();  // esto rellena los registros iniciales de las tablas de origen, tipo comprobante...

                    // Help lists are created before verifyDefaultReport, which looks up the help
                    // named AYUDA-gOrigenFiltradoSinNomina to attach it to a report question. That
                    // name matches the helper called in Ayudas.
                    Ayudas();
                    // Environment variables are created next. VerifyDefaultMinetraEnv rethrows any
                    // failure with its own name as prefix, and that exception then ends the run
                    // with a rollback.
                    VerifyDefaultMinetraEnv();

                    // Todos los reportes nuevos, hay que programarlos aqui, y en la parte donde corresponde
                    verifyDefaultReport();   // esto verifica información de los reportes

                    // Subsets come before verifyDefaultIntegrador and before the menu. Both of
                    // those read subsets by code and use their Id without a null check, for
                    // example eSubconjuntoEmployee and Subset_Tipo_Relacion_Cliente.
                    verifyDefaultSubsets();

                    verifyDefaultIntegrador();
                    verifyDefaultStoredProcedures();  // esto actualiza o crea los procedimientos almacenados de sql.
                    // Function verification follows the procedures. It covers the receipt and
                    // gMaestra SQL functions only. The general SQL helper functions are created
                    // later in DataBaseFixes.
                    verifyDefaultFunctions();

                    // Dashboards are created before the menu, whose dashboard options store Ids
                    // that CLS_DashboardBAL.GetId looks up by code at menu-build time.
                    verifyDashboards();
                    // Adds the missing-supplier report, its subset, the insert procedure and the
                    // subset button. See creaProcedimiento_gMaestraVSeSupplier.
                    creaProcedimiento_gMaestraVSeSupplier();
                    DataBaseFixes();

                    //Iniciamos la tabla de los resultados del proceso de descarga a nivel de User.
                    CLS_SATProcess_BAL satProcessBAL = new CLS_SATProcess_BAL();
                    satProcessBAL.CreateTablesSATProcess();

                    CLS_dbMetadatos_DAL metadataDAL = new CLS_dbMetadatos_DAL("");
                    metadataDAL.CreateTable();

                    // gMaestra and the bitácora each exist in two business classes: the AuditaNET
                    // SAT one and the shared Guardata or Facturak one. Both variants are altered
                    // here, matching the paired structures listed in GetDefaultBookStruct.
                    CLS_gMaestraSAT_BAL gmaestraSATBAL = new CLS_gMaestraSAT_BAL();
                    gmaestraSATBAL.AltergMaestra();

                    Guardata.Core.BusinessLayer.CLS_gMaestraBAL gmaestraBAL = new Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
                    gmaestraBAL.AltergMaestra();

                    CLS_Bitacora_BAL bitacoraSATBAL = new CLS_Bitacora_BAL();
                    bitacoraSATBAL.AltergBitacora();

                    LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_BitacoraBAL bitacoraBAL = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_BitacoraBAL();
                    bitacoraBAL.AltergBitacora();

                    // Reopens the wait form if an earlier step closed it, so that the
                    // gComprobanteENC message below can be shown.
                    if (!SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.ShowWaitForm();
                    }

                    if (SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.SetWaitFormDescription("Alterando gComprobanteENC...");
                    }

                    CLS_gComproanteSAT_BAL gComprobantesSATBAL = new CLS_gComproanteSAT_BAL();
                    // Alters the comprobante header table. The stored procedure step runs again
                    // right after this, once the gMaestra, bitácora and gComprobanteENC
                    // alterations are all in place.
                    gComprobantesSATBAL.AltergComprobanteENC();

                    // Second run of the same step that already ran before the table alterations
                    // above.
                    verifyDefaultStoredProcedures();  // esto actualiza o crea los procedimientos almacenados de sql.

                    // Creates the indexes. Its finally block closes the wait form, which is why
                    // the menu message below is set only while the form is still visible.
                    CreaIndicesATablas();
                    
                    if (SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.SetWaitFormDescription("Verificando el menú...");
                    }

                    // The menu is built after the reports, dashboards, subsets and initial task
                    // list exist, because its options store their Ids. The ribbon comes next and
                    // uses the same captions that the menu options receive here.
                    verifyAuditaNETMenu();
                    verifyAuditaNETRibbon();
                    // Writes the background image file when needed and registers it with the
                    // client configuration. The returned value is ignored.
                    InstallBackgroundImage();
                    // Permissions are verified after the menu and ribbon have been created.
                    new CLS_PermissionBAL().VerifyAuditaNetPermissions();

                    // FixIEBrowserEmulator has no try block, so a registry failure propagates and
                    // rolls back the whole run. AddJSONReadRegistryKey catches its own exceptions
                    // and returns false, and that result is ignored here.
                    FixIEBrowserEmulator();
                    AddJSONReadRegistryKey();

                    CLS_Verificacion_BAL verificacionBAL = new CLS_Verificacion_BAL();
                    verificacionBAL.AlterFieldsBySQL();

                    // Closes the wait form for good. The remaining steps run without progress
                    // text.
                    if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.CloseForm();
                    }

                    // Must run after verifyAuditaNETMenu, because it searches for the Procesos
                    // Iniciales LISTA option created there and points the client configuration at
                    // it.
                    SetMenuOptionInClientConfig();

                    // Passes true on every run, so each setup sets this flag again whatever value
                    // it held before.
                    new CLS_GeneralConfig_BAL().UpdateFieldVisualizarResumen(true);

                    // Mail templates and the 69 and 69-B templates are ensured for both article
                    // classes after the menu is built.
                    new CLS_Articulo69BAL().VerifyMailTemplate();
                    new CLS_Articulo69B_BAL().VerifyMailTemplate();
                    new CLS_Articulo69BAL().GetOrCreateTemplateArticulo69();
                    new CLS_Articulo69B_BAL().GetOrCreateTemplateArticulo69B();

                    new CLS_ExclusionesREP_BAL().AlterColumns();

                    new CLS_ComplementosPagosSATBAL().AlterTipoFactorANDTasaOCuota();//agregando campo a tipo texto para poder guardar los valores exentos.
                    new CLS_ComplementosPagosSATBAL().CheckFieldsPagosPagosSAT();//Agregando campos adicionales a la tabla
                    new CLS_ComplementosPagosSATBAL().CheckFieldsDoctoRelacionadoSAT();//Agregando campos adicionales a la tabla
                    new CLS_ComplementosPagosSATBAL().CheckFieldsPagosRetencionSAT();//Agregando campos adicionales a la tabla
                    new CLS_ComplementosPagosSATBAL().CheckFieldsPagosTrasladoSAT();//Agregando campos adicionales a la tabla

                    // The uso CFDI catalog is imported from Excel on every run, as a step inside
                    // the same transaction.
                    new CLS_CFDIUsoCfdiBAL().ImportFromExcel();

                    VerifyFields();

                    // Runs after the menu build so that it sees every item that
                    // verifyAuditaNETMenu created or refreshed.
                    FixItemsMenuDuplicados();

                    // Folder permissions are fixed for this module's program code, using the DAL
                    // created at the start of the run.
                    fixesDAL.FixFoldersPermissions(ChkAuditaNET.m_AssemblyName);

                    //Al fin es todo correcto realiamos el commit a todas las BD's
                    CHKConnections.CloseWithCommit();

                    // Returns the count reported by the base structure update after the commit.
                    return intReg;
                }
            }
            catch (Exception ex)
            {
                // The wait form is closed first so it does not stay on screen while the error
                // propagates.
                if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                {
                    SplashScreenManager.CloseForm();
                }

                // The rollback depends on the static SqlHelper.CHKConnections being non-null, and
                // this method assigns that static just after the property check. The rollback
                // itself is called on the local instance.
                if (SqlHelper.CHKConnections != null)
                {
                    CHKConnections.CloseWithRollBack();
                }

                // Only the original message is carried over, prefixed with the method name. The
                // caller receives a plain Exception.
                throw new Exception(string.Format("ExecuteAssemblyBookStructure: {0}", ex.Message));
            }


            // Reached only when every property of CHKConnections was null. No setup step ran,
            // nothing was committed or closed, and intReg is still 0.
            return intReg;
        }


        #region DataBaseFixes
        /// <summary>
        /// Runs the process-button fix and creates the SQL helper functions through CLS_Fixes_DAL.
        /// In the setup it runs after procedures, functions and dashboards have been verified,
        /// inside the same transaction as the other steps.
        /// </summary>
        public void DataBaseFixes()
        {
            CLS_Fixes_DAL fixesBAL = new CLS_Fixes_DAL();
            fixesBAL.fixProcessButtons();
            fixesBAL.CreateSQLFunctionStringSplit();
            fixesBAL.CreateSQLFunctionEOMonth();
            fixesBAL.CreateSQLFunctionDateFromParts();
            fixesBAL.CreateSQLFunctionRoundSAT();
            fixesBAL.CreateSQLFunctionLimitPrecision();
        }

        /// <summary>
        /// Hands the module code and a fixed version literal to the duplicate-menu fix. The setup
        /// calls it after verifyAuditaNETMenu and SetMenuOptionInClientConfig.
        /// </summary>
        public void FixItemsMenuDuplicados()
        {
            CLS_Fixes_DAL fixesBAL = new CLS_Fixes_DAL();
            fixesBAL.FixItemsMenuDuplicados(m_AssemblyName,"4.0.3.2");
        }

        /// <summary>
        /// Creates the origin-filter help and the group helpers used by report questions. In the
        /// setup it runs before verifyDefaultReport, which looks one of these helps up by name.
        /// </summary>
        public void Ayudas()
        {
            CLS_Funciones funcionesBAL = new CLS_Funciones();
            funcionesBAL.AyudaOrigenFiltradoSinNomina();

            CLS_Reports_BAL rpt = new CLS_Reports_BAL();
            rpt.CreateGroupHelpers();



        }


        #endregion


        /// <summary>
        /// Adds dbCONFIG99.BackupFrecuency as INT NOT NULL with default 1, but only when
        /// sys.columns shows no such column on that table, so repeated runs change nothing. Because
        /// the column is NOT NULL with a default, existing rows receive 1. The statement runs on
        /// the Estuder connection, and any failure is rethrown with the method name as prefix.
        /// </summary>
        private void RequiredColumns()
        {
            try
            {
                SqlHelper.ExecuteNonQuery("IF NOT EXISTS(SELECT 1 FROM sys.columns WHERE Name = N'BackupFrecuency' AND Object_ID = Object_ID(N'dbCONFIG99')) BEGIN ALTER TABLE[dbCONFIG99] ADD[BackupFrecuency] INT NOT NULL DEFAULT(1) END", LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString);
            }
            catch (System.Exception ex)
            {
                throw new Exception(string.Format("RequiredColumns: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Creates or refreshes the default subsets that later steps depend on. The bitácora
        /// subsets are requested from both the AuditaNET and the Facturak class, with different
        /// arguments. Where a subset then gets buttons, the Id returned by the get-or-create call
        /// is used directly, so each such call must return an object or the setup stops here.
        /// </summary>
        private void verifyDefaultSubsets()
        {
            //Creamos o actualizamos los subconjuntos existentes en el sistema.
            new CLS_Bitacora_BAL().GetOrCreateBitacoraSubset(0);

            new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_BitacoraBAL().GetOrCreateBitacoraSubset(1);

            new CLS_AdditionalComponentsBAL.eProductSupplier().GetOrCreateDefaultSubset();

            new CLS_AdditionalComponentsBAL.eProduct().GetOrCreateDefaultSubset();

            new CLS_AdditionalComponentsBAL.eProductTrabajador().GetOrCreateDefaultSubset();

            new CLS_AdditionalComponentsBAL.eTrabajador().GetOrCreateDefaultSubset();

            new CLS_EmployeeBAL().GetOrCreateDefaultSubset();
            
            CLS_RecepcionPagosBAL pbal = new CLS_RecepcionPagosBAL();
            // One generic payments subset is ensured per origin. The "Proveedores" and "Clientes"
            // texts are the same origin names used for the generic payment reports in
            // verifyDefaultReport.
            CLS_SubsetInfo proveedoresSubset = pbal.GetOrCreateSubsetGenericPagosProveedoresClientes(1, "Proveedores");
            CLS_SubsetInfo clientesSubset = pbal.GetOrCreateSubsetGenericPagosProveedoresClientes(1, "Clientes");

            pbal.AddBotonesVisualesToSubsetPagosProveedoresClientes(proveedoresSubset.Id, 1);
            pbal.AddBotonesVisualesToSubsetPagosProveedoresClientes(clientesSubset.Id, 1);


            CLS_EmployeeSAT_BAL empSatBAL = new CLS_EmployeeSAT_BAL();
            // The nómina-per-worker subset is created and immediately receives its button through
            // the Id it returns.
            empSatBAL.addButontoSubset(empSatBAL.GetOrCreateDefaultSubsetNominaXTrabajador().Id);

            CLS_ResultSATProcess_BAL srcBAL = new CLS_ResultSATProcess_BAL();
            srcBAL.GetOrCreateDefaultSubset();

            CLS_ProveedoresFactorajeERP_BAL proveedoresFactorajeBAL = new CLS_ProveedoresFactorajeERP_BAL();
            proveedoresFactorajeBAL.GetOrCreateDefaultSubset();

            // Inicializa los subconjuntos del complemento de claves diesel
            CLS_ClavesDiesel_BAL ClavesDiesel_BAL = new CLS_ClavesDiesel_BAL();
            ClavesDiesel_BAL.GetOrCreateDefaultSubset();
            CLS_CuotaAnualDiesel_BAL CuotaAnualDiesel_BAL = new CLS_CuotaAnualDiesel_BAL();
            CuotaAnualDiesel_BAL.GetOrCreateDefaultSubset();
            CLS_CuotaDiesel_BAL CuotaDiesel_BAL = new CLS_CuotaDiesel_BAL();
            CuotaDiesel_BAL.GetOrCreateDefaultSubset();
            CLS_FormaDePagoDiesel_BAL FormaDePagoDiesel_BAL = new CLS_FormaDePagoDiesel_BAL();
            FormaDePagoDiesel_BAL.GetOrCreateDefaultSubset();

            //Subsets para visores sat recepcion, emision.
            CLS_SubsetDefault_BAL subSetDefaultBAL = new CLS_SubsetDefault_BAL();
            // The lowercase "clientes" and "proveedores" arguments match those passed to
            // GetOrCreateReportTipoRelacionSAT in verifyDefaultReport. The menu later reads Tipo
            // Relación subsets by code.
            subSetDefaultBAL.GetOrCreateSubsetTipoRelacionSAT("clientes");
            subSetDefaultBAL.GetOrCreateSubsetTipoRelacionSAT("proveedores");
        }

        /// <summary>
        /// Ensures default views, subsets and integrators for suppliers and clients, attaches
        /// buttons to them, and handles the employee integrator. It ends with the same four diesel
        /// subset calls that verifyDefaultSubsets makes earlier in the setup. Each add method
        /// receives the Id of an object returned by a get-or-create call just before it.
        /// </summary>
        private void verifyDefaultIntegrador()
        {
            CLS_Proveedores_BAL suppliersBAL = new CLS_Proveedores_BAL();
            suppliersBAL.getOrCreateDefaultView();

            // createDefaultSubset's result goes straight into addButontoSubset. A null return
            // would throw here and abort the setup with a rollback.
            suppliersBAL.addButontoSubset(suppliersBAL.createDefaultSubset().Id);

            CLS_Clientes_BAL clientsBAL = new CLS_Clientes_BAL();
            clientsBAL.getOrCreateDefaultView();

            clientsBAL.addButontoSubset(clientsBAL.createDefaultSubset().Id);

            Satelites.Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eSupplier eSupplierIntegrador = new Satelites.Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eSupplier();

            // GetOrCreateDefaultIntegrador is called again for each of the four supplier buttons.
            // Each call supplies the integrator Id that the add method on the same line uses.
            suppliersBAL.addButon2Integrador(eSupplierIntegrador.GetOrCreateDefaultIntegrador().Id);
            suppliersBAL.addButon2IntegradorDetalle(eSupplierIntegrador.GetOrCreateDefaultIntegrador().Id);
            suppliersBAL.addProductsSupplierButon2Integrador(eSupplierIntegrador.GetOrCreateDefaultIntegrador().Id);
            suppliersBAL.addProductsSupplierButon2IntegradorDetalle(eSupplierIntegrador.GetOrCreateDefaultIntegrador().Id);

            Satelites.Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eClient eClientIntegrador = new Satelites.Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eClient();

            // The client integrator follows the same pattern: four buttons, each fed by its own
            // GetOrCreateDefaultIntegrador call.
            clientsBAL.addButon2Integrador(eClientIntegrador.GetOrCreateDefaultIntegrador().Id);
            clientsBAL.addButon2IntegradorDetalle(eClientIntegrador.GetOrCreateDefaultIntegrador().Id);
            clientsBAL.addProductsClientButon2Integrador(eClientIntegrador.GetOrCreateDefaultIntegrador().Id);
            clientsBAL.addProductsClientButon2IntegradorDetalle(eClientIntegrador.GetOrCreateDefaultIntegrador().Id);

            CLS_EmployeeSAT_BAL employeeSATBAL = new CLS_EmployeeSAT_BAL();
            CLS_IntegradorConfigInfo integradorEmp = employeeSATBAL.GetOrCreateDefaultIntegrador();

            // Only the employee integrator is checked for null. When it is absent, neither the
            // nómina subset button nor the employee integrator button is added. The subset is read
            // by the code eSubconjuntoEmployee and its Id is used without a check, so that subset
            // must already exist.
            if (integradorEmp != null)
            {
                employeeSATBAL.AddButtonNominaToSubset(new CLS_SubSet().GetSubSetConfiguration("eSubconjuntoEmployee").Id);
                employeeSATBAL.AddButtonEmployeeToIntegrador(integradorEmp.Id);
            }

            // The product-per-client and product-per-supplier subsets are ensured after their
            // integrators.
            clientsBAL.getOrCreateProductClientSubset();

            suppliersBAL.getOrCreateProductSupplierSubset();

            // Same four diesel subset calls as at the end of verifyDefaultSubsets, which runs
            // first in the setup.
            CLS_ClavesDiesel_BAL ClavesDiesel_BAL = new CLS_ClavesDiesel_BAL();
            ClavesDiesel_BAL.GetOrCreateDefaultSubset();
            CLS_CuotaAnualDiesel_BAL CuotaAnualDiesel_BAL = new CLS_CuotaAnualDiesel_BAL();
            CuotaAnualDiesel_BAL.GetOrCreateDefaultSubset();
            CLS_CuotaDiesel_BAL CuotaDiesel_BAL = new CLS_CuotaDiesel_BAL();
            CuotaDiesel_BAL.GetOrCreateDefaultSubset();
            CLS_FormaDePagoDiesel_BAL FormaDePagoDiesel_BAL = new CLS_FormaDePagoDiesel_BAL();
            FormaDePagoDiesel_BAL.GetOrCreateDefaultSubset();
        }

        /// <summary>
        /// Creates the environment variables held by the Guardata viewer class and the portal
        /// viewer's last-update variable. Any failure is rethrown with the method name as prefix.
        /// </summary>
        private void VerifyDefaultMinetraEnv()
        {
            try
            {
                Satelites.Guardata.Core.BusinessLayer.CLS_VisoresSATBAL visorBAL = new Satelites.Guardata.Core.BusinessLayer.CLS_VisoresSATBAL();
                visorBAL.CreateVarEnvLastUpdate();
                visorBAL.CreateVarEnvLimitDecimals();
                visorBAL.CreateVarEnvStyleOfRound();
                visorBAL.CreateVarEnvTyperRFCRegimenesGeneration();
                visorBAL.CreateVarEnvYearInitGeneration();
                visorBAL.CreateVarEnvModuleGeneration();

                new CLS_VisorPortalSATBAL().CreateVarEnvLastUpdate();
            }
            catch (System.Exception ex)
            {
                throw new System.Exception("VerifyDefaultMinetraEnv: " + ex.Message);
            }
        }

        /// <summary>
        /// Seeds the default rows for origins, voucher types, groupings, general, Paper and ERP
        /// configuration, diesel keys and diesel payment forms. It then imports field mappings from
        /// CSV and inserts default product and service keys. The setup runs it right after the base
        /// structure update. Paper's configuration is seeded here even though Paper's book
        /// structures come from ChkPaper in GetDefaultBookStruct.
        /// </summary>
        private void fillDefaultDataSource()
        {
            new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_gOrigen().FillDefaulDataBase();
            new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_gTipoComprobante().FillDefaulDataBase();
            new CLS_AgrupacionesSAT_BAL().FillDefaulDataBase();
            new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_AgrupacionesBAL().FillDefaulDataBase();

            CLS_GeneralConfig_BAL generalConfigBll = new CLS_GeneralConfig_BAL();
            generalConfigBll.FillDefaultDAtabase();

            Satelites.AuditaNET.Core.BusinessLayer.Paper.CLS_ConfPaper_BAL confPaperBll = new Satelites.AuditaNET.Core.BusinessLayer.Paper.CLS_ConfPaper_BAL();
            confPaperBll.FillDefaultDAtabase();

            CLS_ConfigERP_BAL CLS_ConfigERP_BAL = new CLS_ConfigERP_BAL();
            CLS_ConfigERP_BAL.FillDefaultDatabase();

            CLS_ClavesDiesel_BAL ClavesDiesel_BAL = new CLS_ClavesDiesel_BAL();
            ClavesDiesel_BAL.FillDefaultDatabase();

            CLS_FormaDePagoDiesel_BAL FormaDePagoBAL = new CLS_FormaDePagoDiesel_BAL();
            FormaDePagoBAL.FillDefaultDatabase();

            new CLS_FieldsImport_BAL().ImportarCSV();
            new CLS_CFDIClaveProdServBAL().InsertDefaultRecords();
        }

        /// <summary>
        /// Builds the module menu tree under a root item named after the module, with
        /// Configuración, Operación, Reportes and Procesos sections. Each CreateMenuItem call
        /// returns the Id used as parent for the next level. EXE options launch an executable with
        /// a parameter string. REPORTE and DASHBOARD options store an Id as text. SUBSET and LISTA
        /// options use this class's twelve-argument overload so they can carry a target Id and
        /// title. Any exception is rethrown as a new Exception with the same message.
        /// </summary>
        private void verifyAuditaNETMenu()
        {
            try
            {

                CLS_MenuInfo menuFilter = new CLS_MenuInfo();
                menuFilter.ParentId = 0;
                menuFilter.ProgramCode = m_AssemblyName;
                CLS_MENU menuBAL = new CLS_MENU();
                menuBAL.FindBy(menuFilter);

                CLS_Book bookBAL = new CLS_Book();
                CLS_SubSet subsetBAL = new CLS_SubSet();

                // The employee integrator's Id is used without a check in the Trabajadores option,
                // so GetEntityObject must find eIntegradorEmployee. verifyDefaultIntegrador runs
                // earlier in the setup.
                CLS_IntegradorConfigInfo eIntegradorEmployee = new CLS_IntegradorConfigBAL().GetEntityObject("eIntegradorEmployee");

                CLS_Fixes_DAL fixesBAL = new CLS_Fixes_DAL();


                //GENERALES
                var intMenuPadre = menuBAL.CreateMenuItem("0200010001", 0, m_AssemblyName, "", m_AssemblyName);
                #region Configuración

                var intMenuConfiguracion = menuBAL.CreateMenuItem("0201010002", intMenuPadre, "Configuración", "", m_AssemblyName);

                var IdMenuInicializaSistema = menuBAL.CreateMenuItem("0201010003", intMenuConfiguracion, "Inicializa Sistema", "", m_AssemblyName);
                // EXE options pass "&USR &PASS" followed by a code, and often the same executable.
                // Between most options only that trailing code differs.
                menuBAL.CreateMenuOption("0201020004", IdMenuInicializaSistema, "Asistente de Configuración", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAD", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.Configuration_Wizard, ImageFormat.Png), "", m_AssemblyName);

                var IdMenuConfigBasica = menuBAL.CreateMenuItem("0201010005", intMenuConfiguracion, "Configuración Básica", "", m_AssemblyName);
                menuBAL.CreateMenuOption("0201020006", IdMenuConfigBasica, "Datos de la Empresa", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAC", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.datos_dela_empresa, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0201020007", IdMenuConfigBasica, "Configuración General", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAD", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.configuracion_general, ImageFormat.Png), "", m_AssemblyName);
                

                var IdMenuConfigAvanzada = menuBAL.CreateMenuItem("0201010008", intMenuConfiguracion, "Configuración Avanzada", "", m_AssemblyName);
                menuBAL.CreateMenuOption("0201020009", IdMenuConfigAvanzada, "Catalogo de Clasificaciones SAT", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANCH", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.catalogode_clasificacion_sat, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0201020010", IdMenuConfigAvanzada, "Configuración FIEL", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANBF", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.configuracion_fiel, ImageFormat.Png), "", m_AssemblyName);
                
                #endregion

                #region Operación

                var IdMenuOperacion = menuBAL.CreateMenuItem("0202010011", intMenuPadre, "Operación", "", m_AssemblyName);
                var IdMenuDiaria = menuBAL.CreateMenuItem("202010012", IdMenuOperacion, "Diaria", "", m_AssemblyName);


                #region Diaria

                #region Descarga

                var IdMenuDescarga = menuBAL.CreateMenuItem("0202010013", IdMenuDiaria, "Descarga", "", m_AssemblyName);
                menuBAL.CreateMenuOption("0202020014", IdMenuDescarga, "Analisis Metadatos vs Descargados", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANDJ", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.analisis_metados_descargados, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0202020015", IdMenuDescarga, "Descarga por navegador SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAA", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.descarga_por_navegador, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0202020016", IdMenuDescarga, "Importación <2000 SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBL", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.importacion_2000, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0202020017", IdMenuDescarga, "Resumen de descargas", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCA", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.resumen_de_descargas, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0202020018", IdMenuDescarga, "Descarga por UUID", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANED", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.EmptyTableRowSeparator_32x32, ImageFormat.Png), "", m_AssemblyName);

                var IdMenuDescargaMasiva = menuBAL.CreateMenuItem("0202010020", IdMenuDiaria, "Descarga Masiva", "", m_AssemblyName);
                menuBAL.CreateMenuOption("0202020021", IdMenuDescargaMasiva, "Envio de Solicitud", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCM", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.envio_de_solicitud, ImageFormat.Png), "", m_AssemblyName);
                // Some parameter strings carry extra values after the code. They are stored
                // exactly as written, trailing space included where present.
                menuBAL.CreateMenuOption("0202020022", IdMenuDescargaMasiva, "Monitor de Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCN 1 0", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.monitor_solicitudes, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0202020023", IdMenuDescargaMasiva, "Monitor Multiempresa", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCZ 1 0", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.monitor_multiempresa, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0202020024", IdMenuDescargaMasiva, "Descarga e Importación", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCO 1 0", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.Descarga_e_importacion, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0202020025", IdMenuDescargaMasiva, "Descarga Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANDA 1 0 1 0", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.descarga_de_solicitudes, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0202020026", IdMenuDescargaMasiva, "Importación Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANDB 1 0 1 0 ", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.importacion_solicitudes, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0202020027", IdMenuDescargaMasiva, "Paquetes Descargados", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCV", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.paq_down, ImageFormat.Png), "", m_AssemblyName);

                // This option is attached to IdMenuDescarga, the Descarga item, and not to the
                // Descarga Masiva item created just above.
                menuBAL.CreateMenuOption("0202020028", IdMenuDescarga, "Historial de Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCQ", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.historial_de_solicitudes, ImageFormat.Png), "", m_AssemblyName);


                var IdMenuMetadatos = menuBAL.CreateMenuItem("0202010029", IdMenuDiaria, "Metadatos", "", m_AssemblyName);
                menuBAL.CreateMenuOption("0202020030", IdMenuMetadatos, "Análisis de Metadatos", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCT", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.analisis_de_metadatos, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0202020031", IdMenuMetadatos, "Fechas Analizadas", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCU", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.fechas_analizadas, ImageFormat.Png), "", m_AssemblyName);



                var IdMenuCancelaciones = menuBAL.CreateMenuItem("0202010032", IdMenuDiaria, "Cancelaciones", "", m_AssemblyName);
                // string.Format with no placeholders returns m_DefaultGuardataExe unchanged, the
                // same value the neighbouring options pass directly.
                menuBAL.CreateMenuOption("0202020033", IdMenuCancelaciones, "Verificación Cancelados SAT", "", "EXE", string.Format(m_DefaultGuardataExe), "&USR &PASS ANBQ", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.verificacion_cancelados_sat, ImageFormat.Png), "", m_AssemblyName);
                #endregion
                #endregion
                #region Catalogos

                var IdMenuCatalogos = menuBAL.CreateMenuItem("0202010034", IdMenuOperacion, "Catálogos", "", m_AssemblyName);
                menuBAL.CreateMenuOption("0202020035", IdMenuCatalogos, "Clientes", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAM", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.clientes, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0202020036", IdMenuCatalogos, "Proveedores", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAK", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.proveedores, ImageFormat.Png), "", m_AssemblyName);
                // The Trabajadores option is of type INTEGRADOR. Its path is the integrator code,
                // and its parameters end with the Id read at the top of the method.
                menuBAL.CreateMenuOption("0202020037", IdMenuCatalogos, "Trabajadores", "", "INTEGRADOR", "eIntegradorEmployee", String.Format("&USR &PASS {0}", eIntegradorEmployee.Id.ToString()), PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.trabajadores, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0202020038", IdMenuCatalogos, "Productos", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAN", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.productos, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0202020039", IdMenuCatalogos, "Rel. productos por Proveedor", "Relación productos por proveedor", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAÑ", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.productos_por_proveedor, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0202020040", IdMenuCatalogos, "Perc. y Ded. por Trabajador", "Percepciones y deducciones por trabajador", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAO", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.percepciones_y_deducciones, ImageFormat.Png), "", m_AssemblyName);

                #region Catalogos SAT

                menuBAL.CreateMenuOption("0203020101", IdMenuCatalogos, "Codigos Postales", "Importación de Codigos Postales SAT", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANRV", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.import_box, ImageFormat.Png), "", m_AssemblyName);

                #endregion
                #endregion
                #region Reportes

                var IdMenuReportes = menuBAL.CreateMenuItem("0203010041", intMenuPadre, "Reportes", "", m_AssemblyName);
                var IdMenuOperativos = menuBAL.CreateMenuItem("0203010042", IdMenuReportes, "Operativos", "", m_AssemblyName);
                var IdMenuAuditoria = menuBAL.CreateMenuItem("0203010043", IdMenuOperativos, "Auditoría", "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020044", IdMenuAuditoria, "Auditar", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAI", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.Auditar, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020045", IdMenuAuditoria, "Auditar Nómina", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANEJ", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.auditar_nomina, ImageFormat.Png), "", m_AssemblyName);

                var IdMenuCFDI = menuBAL.CreateMenuItem("0203010046", IdMenuOperativos, "CFDI", "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020047", IdMenuCFDI, "Comprobantes Importados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAB", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.comprobantes_importados_sat, ImageFormat.Png), "", m_AssemblyName);
                // This option launches Guardata.exe directly rather than m_DefaultGuardataExe.
                menuBAL.CreateMenuOption("0203020048", IdMenuCFDI, "Comprobantes por Rango SAT", "", "EXE", "Guardata.exe", "&USR &PASS GBE 1", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.comprobantes_rango, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020049", IdMenuCFDI, "Comprobantes Cancelados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCG 1", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.comprobantes_cancelados, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020050", IdMenuCFDI, "Resumen Anual SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAG", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.resumen_anual_sat, ImageFormat.Png), "", m_AssemblyName);

                // The report Id is looked up by name while the menu is built and stored as text.
                // verifyDefaultReport runs earlier in the setup, so the report
                // AuditaNET_FacturasDetallado is expected to exist by now.
                menuBAL.CreateMenuOption("0203020051", IdMenuCFDI, "Facturas Detallado", "", "REPORTE", "", "" + new CLS_ReportBAL().GetId("AuditaNET_FacturasDetallado") + "", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.reporte_anual_productos_sat, ImageFormat.Png), "", m_AssemblyName);

                menuBAL.CreateMenuOption("0203020052", IdMenuCFDI, "Búsqueda Avanzada SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANRN 1", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.Busqueda_Avanzada_SAT, ImageFormat.Png), "", m_AssemblyName);

                var IdMenuPagos = menuBAL.CreateMenuItem("0203010053", IdMenuOperativos, "Pagos", "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020054", IdMenuPagos, "Comprobantes con pagos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBR 1", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.comprobantes_de_pago, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020055", IdMenuPagos, "Complementos de Pagos Emitidos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBY", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.complementos_pago_emitidos, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020056", IdMenuPagos, "Complementos de Pagos Recibidos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBX", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.complementos_pago_recibidos, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020057", IdMenuPagos, "Resumen Anual de Pagos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBS 1", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.resumenanual_de_pagos, ImageFormat.Png), "", m_AssemblyName);

                var IdMenuNomina = menuBAL.CreateMenuItem("0203010058", IdMenuOperativos, "Nómina", "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020059", IdMenuNomina, "Nóminas Importadas SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANFD 1", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.nominas_importadas_sat, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020060", IdMenuNomina, "Recibos de Nóminas Duplicados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBV", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.recibo_de_nomina_duplicados, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020061", IdMenuNomina, "Recibos de Nóminas Detallados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBW", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.recibos_nomina_detallados, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020062", IdMenuNomina, "Per. y Ded. sumarizados", "Percepciones y deducciones, Busqueda Fecha Pago", "EXE", m_DefaultGuardataExe, "&USR &PASS ANEW", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.per_ded_sumarizados, ImageFormat.Png), "", m_AssemblyName);

                var IdMenuImpuestos = menuBAL.CreateMenuItem("0203010063", IdMenuOperativos, "Impuestos", "", m_AssemblyName);
                // Calls the static get-or-create for the IVA refund report, which
                // verifyDefaultReport also calls, and stores the returned Id as text.
                menuBAL.CreateMenuOption("0203020064", IdMenuImpuestos, "Reporte Devolución IVA SAT", "", "REPORTE", "", CLS_Reports_BAL.GetOrCreateReportedevoluciónIVASAT().ToString(), PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.reporte_devolucion_iva_sar, ImageFormat.Png), "", m_AssemblyName);

                var IdMenuGerenciales = menuBAL.CreateMenuItem("0203010065", IdMenuReportes, "Gerenciales", "", m_AssemblyName);
                var IdMenuAuditoriaGerenciales = menuBAL.CreateMenuItem("0203010066", IdMenuGerenciales, "Auditoría", "", m_AssemblyName);
                // Dashboard Ids are resolved by code through CLS_DashboardBAL.GetId.
                // verifyDashboards has already run in the setup.
                menuBAL.CreateMenuOption("0203020067", IdMenuAuditoriaGerenciales, "Dashboard Clave Producto Servicio", "Claves de producto/servicio SAT", "DASHBOARD", "", "" + new CLS_DashboardBAL().GetId("Dashboard_AN_ClaveProductoServicio") + "", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.product_service, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020068", IdMenuAuditoriaGerenciales, "Dashboard Usos de CFDI General", "Dashboard sobre Uso CFDI", "DASHBOARD", "", "" + new CLS_DashboardBAL().GetId("Dashboard_AN_Uso_CFDI_General") + "", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.cfdi_general, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020069", IdMenuAuditoriaGerenciales, "Dashboard Uso de CFDI Incidencias", "Dashboard sobre Uso CFDI & Regimen Fiscal", "DASHBOARD", "", "" + new CLS_DashboardBAL().GetId("Dashboard_AN_Uso_CFDI_Incidencias") + "", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.cfdi_incidencias, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020070", IdMenuAuditoriaGerenciales, "Dashboard CFDI Ingreso Parci...", "Resumen de Parcialidades - Ingreso", "DASHBOARD", "", "" + new CLS_DashboardBAL().GetId("Dashboard_AN_CFDI_Parcialidades_Ingreso") + "", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.cfdi_recibido, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020071", IdMenuAuditoriaGerenciales, "Dashboard CFDI Egreso Parcia...", "Resumen de Parcialidades - Egreso", "DASHBOARD", "", "" + new CLS_DashboardBAL().GetId("Dashboard_AN_CFDI_Parcialidades_Egreso") + "", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.cfdi_emitido, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020072", IdMenuAuditoriaGerenciales, "Dashboard Visor Detalle Ingreso", "Dashboard similar al Portal del SAT", "DASHBOARD", "", "" + new CLS_DashboardBAL().GetId("Dashboard_Visor_Ingreso_SAT_AuditaNet") + "", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.Chart, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020073", IdMenuAuditoriaGerenciales, "Dashboard Visor Versus Ingreso", "Dashboard comparativo AuditaNet vs Portal del SAT", "DASHBOARD", "", "" + new CLS_DashboardBAL().GetId("Dashboard_Visor_General_SAT_Versus_Totalizado") + "", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.Chart, ImageFormat.Png), "", m_AssemblyName);

                menuBAL.CreateMenuOption("0203020094", IdMenuAuditoriaGerenciales, "Dashboard Monitor de VisoresSAT", "Monitor de visores del SAT", "DASHBOARD", "", "" + new CLS_DashboardBAL().GetId("Dashboard_Visores_SAT_Monitor_Global") + "", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.Chart, ImageFormat.Png), "", m_AssemblyName);
                // Deletes the option that matches unique name 0203020095, this caption and the
                // module code, before 0203020096 is created. This method creates nothing under
                // 0203020095.
                fixesBAL.RemoveMenuOptionByEntityObject(new CLS_MenuInfo { UniqueName = "0203020095", OptionName = "Dashboard Pago Versus | VisoresSAT", ProgramCode = m_AssemblyName });
                menuBAL.CreateMenuOption("0203020096", IdMenuAuditoriaGerenciales, "Dashboard Versus - VisoresSAT", "Ingreso y egreso del regimen simplificado", "DASHBOARD", "", "" + new CLS_DashboardBAL().GetId("Dashboard_Visores_SAT_Versus_Ingreso_Egreso") + "", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.Chart, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020097", IdMenuAuditoriaGerenciales, "Dashboard Ventas con ClaveProdServ", "Ventas ClaveProdServ", "DASHBOARD", "", "" + new CLS_DashboardBAL().GetId("Dashboard_ClaveProdServ_Ventas_General") + "", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.Chart, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020098", IdMenuAuditoriaGerenciales, "Dashboard Compras con ClaveProdServ", "Compras ClaveProdServ", "DASHBOARD", "", "" + new CLS_DashboardBAL().GetId("Dashboard_ClaveProdServ_Compras_General") + "", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.Chart, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020099", IdMenuAuditoriaGerenciales, "Dashboard Ventas 80/20", "Ventas 80/20", "DASHBOARD", "", "" + new CLS_DashboardBAL().GetId("Dashboard_ClaveProdServ_Ventas_80_20") + "", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.Chart, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020100", IdMenuAuditoriaGerenciales, "Dashboard Compras 80/20", "Compras 80/20", "DASHBOARD", "", "" + new CLS_DashboardBAL().GetId("Dashboard_ClaveProdServ_Compras_80_20") + "", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.Chart, ImageFormat.Png), "", m_AssemblyName);


                var IdMenuCFDIGerenciales = menuBAL.CreateMenuItem("0203010074", IdMenuGerenciales, "CFDI", "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020075", IdMenuCFDIGerenciales, "Reporte Empresa vs SAT Anual", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCX", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.reporte_empresa_vs_sat_anual, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020076", IdMenuCFDIGerenciales, "Reporte Anual Cliente/Proveedor SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAR", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.reporte_anual_clienteproveedor, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020077", IdMenuCFDIGerenciales, "Reporte Clientes 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAS", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.client_80_20, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020078", IdMenuCFDIGerenciales, "Reporte Proveedores 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAT", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.reporte_proveedores8020, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020079", IdMenuCFDIGerenciales, "Reporte Ventas Anual", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAU", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.report_vent, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020080", IdMenuCFDIGerenciales, "Reporte Compras Anual", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAV", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.reporte_compras_anual, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020081", IdMenuCFDIGerenciales, "Reporte Ingresos vs. Egresos", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAW", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.ingr_egre, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020082", IdMenuCFDIGerenciales, "Reporte Ventas por Producto 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAX", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.report_ven_80, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020083", IdMenuCFDIGerenciales, "Reporte Compras por Producto 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAY", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.report_comp_80, ImageFormat.Png), "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020084", IdMenuCFDIGerenciales, "Reporte Anual de Productos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBB", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.reporte_anual_productos_sat, ImageFormat.Png), "", m_AssemblyName);

                // The Tipo Relación subsets are read by code, and their Id and Title go into the
                // option without a null check. verifyDefaultSubsets, which runs earlier, creates
                // the Tipo Relación subsets.
                var SATSubsetrecibidos = subsetBAL.GetSubSetConfiguration("Subset_Tipo_Relacion_Cliente");
                // Uses the twelve-argument CreateMenuOption so that the subset Id lands in
                // LongDescription and its title in ShortDescription.
                CreateMenuOption("0203020085", IdMenuCFDIGerenciales, "Reporte Tipo Relacion - Cliente", "CFDI con tipo relacion con origen clientes", "SUBSET", "", "&USR &PASS " + SATSubsetrecibidos.Id.ToString(), PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.Reports_icon, ImageFormat.Png), "", m_AssemblyName, SATSubsetrecibidos.Id.ToString(), SATSubsetrecibidos.Title);

                var SATSubsetemitidos = subsetBAL.GetSubSetConfiguration("Subset_Tipo_Relacion_Proveedor");
                CreateMenuOption("0203020086", IdMenuCFDIGerenciales, "Reporte Tipo Relacion | Proveedor", "CFDI con tipo relacion con origen proveedores", "SUBSET", "", "&USR &PASS " + SATSubsetemitidos.Id.ToString(), PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.Reports_icon, ImageFormat.Png), "", m_AssemblyName, SATSubsetemitidos.Id.ToString(), SATSubsetemitidos.Title);



                var IdMenuPagosGerenciales = menuBAL.CreateMenuItem("0203010087", IdMenuGerenciales, "Pagos", "", m_AssemblyName);
                menuBAL.CreateMenuOption("0203020088", IdMenuPagosGerenciales, "Dashboard Pagos vs AuditaNet", "Dashboard Pagos vs AuditaNet", "DASHBOARD", "", "" + new CLS_DashboardBAL().GetId("eDash_PagosERPvsAuditaNET") + "", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.Chart, ImageFormat.Png), "", m_AssemblyName);

                // The Nómina and Impuestos items under Gerenciales get no options here, and their
                // Ids are not kept.
                menuBAL.CreateMenuItem("0203010089", IdMenuGerenciales, "Nómina", "", m_AssemblyName);
                menuBAL.CreateMenuItem("0203010090", IdMenuGerenciales, "Impuestos", "", m_AssemblyName);
                #endregion
                #region Procesos

                var IdMenuProcesos = menuBAL.CreateMenuItem("0204010091", intMenuPadre, "Procesos", "", m_AssemblyName);
                menuBAL.CreateMenuOption("0204020092", IdMenuProcesos, "Verificación de tablas", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAE", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.verificacion_tablas, ImageFormat.Png), "", m_AssemblyName);

                // The task list is created or refreshed first because the LISTA option needs its
                // Id. SetMenuOptionInClientConfig later finds this option by ShortDescription
                // "Procesos Iniciales" and by LongDescription equal to the same Id, so these two
                // values must stay in step.
                var intIdInitialTaskList = CreateOrUpdateInitialTaskList().ToString();
                CreateMenuOption("0204020093", IdMenuProcesos, "Procesos Iniciales", "", "LISTA", "", "&USR &PASS " + intIdInitialTaskList.ToString(), PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Resources.procesos_iniciales, ImageFormat.Png), "", m_AssemblyName, intIdInitialTaskList.ToString(), "Procesos Iniciales");

                #endregion

                // Runs after every item exists, so its update sees the rows this method just
                // wrote.
                RepairMenu();
                #endregion
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Updates stored menu options whose PARAM01 equals the GAW parameter string and whose
        /// ProgramCode is 'Auditanet'. It sets them to AuditaNET.exe with the ANFD parameters that
        /// the Nóminas Importadas option uses. Updated rows no longer match the WHERE clause, so
        /// later runs change nothing. A failure is rethrown with the method name as prefix.
        /// </summary>
        private void RepairMenu()
        {
            try
            {

                StringBuilder sbScript = new StringBuilder();

                sbScript.AppendLine("update dbDBFILE01 set PARAM01='&USR &PASS ANFD 1', ARCHIVO01='AuditaNET.exe' where PARAM01='&USR &PASS GAW 1' and ProgramCode='Auditanet'");
                SqlHelper.ExecuteNonQuery(sbScript.ToString(), LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("RepairMenu: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Builds the ribbon page only when the license serial differs from the literal compared
        /// below. It fixes the group program codes, drops the Básico and Configuración groups, adds
        /// Descarga at position 0 and Reportes at position 1 with their captions, and removes
        /// missing items and empty groups. The captions are the same strings given to menu options
        /// in verifyAuditaNETMenu, which runs just before.
        /// </summary>
        private void verifyAuditaNETRibbon()
        {
            CLS_RibbonConfiguration ribbonBAL = new CLS_RibbonConfiguration();
            try
            {

                if (LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseSerial != "XXXX-XXXX-XXXX-0000")
                {
                    int IdRibbonPage = ribbonBAL.RibbonAddPage(m_AssemblyName, m_AssemblyName);

                    ribbonBAL.RibbonFixGroupProgramCode(IdRibbonPage, m_AssemblyName);
                    ribbonBAL.RibbonCleanObsoleteGroup(IdRibbonPage, "Básico", m_AssemblyName);
                    ribbonBAL.RibbonCleanObsoleteGroup(IdRibbonPage, "Configuración", m_AssemblyName);

                    int idRibbonGroup = ribbonBAL.RibbonAddGroup(IdRibbonPage, 0, "Descarga", m_AssemblyName);
                    List<string> lstItems = new List<string>();
                    lstItems.Add("Analisis Metadatos vs Descargados");
                    lstItems.Add("Importación <2000 SAT");
                    lstItems.Add("Envio de Solicitud");
                    ribbonBAL.RibbonAddItems(idRibbonGroup, lstItems, m_AssemblyName);
                    // Items in the group that are not in lstItems are removed after the additions,
                    // so the list is the full content of the group. A new ribbon button needs its
                    // caption added to this list.
                    ribbonBAL.RibbonRemoveMissingItems(idRibbonGroup, lstItems);

                    idRibbonGroup = ribbonBAL.RibbonAddGroup(IdRibbonPage, 1, "Reportes", m_AssemblyName);
                    lstItems = new List<string>();
                    lstItems.Add("Auditar");
                    lstItems.Add("Comprobantes Importados SAT");
                    lstItems.Add("Resumen Anual SAT");
                    lstItems.Add("Resumen Anual de Pagos SAT");
                    ribbonBAL.RibbonAddItems(idRibbonGroup, lstItems, m_AssemblyName);
                    ribbonBAL.RibbonRemoveMissingItems(idRibbonGroup, lstItems);

                    // Runs last so that groups emptied by the removals above are dropped as well.
                    ribbonBAL.RibbonRemoveEmptyGroups(IdRibbonPage);

                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Writes the embedded background image to the working directory as
        /// auditanetBackgroundv001.png when that file is missing or the configuration names one of
        /// two other images, then passes the path to the client configuration. It also replaces an
        /// empty or "Basic" theme with "Office 2019 White". It returns true on every completed run,
        /// and the caller ignores the value.
        /// </summary>
        private bool InstallBackgroundImage()
        {
            string strBackupFile = "auditanetBackgroundv001.png";
            string strSaveImageFilePath = Path.Combine(System.Environment.CurrentDirectory, strBackupFile);

            CLS_ClientConfiguration estConfig = new CLS_ClientConfiguration();
            CLS_EstuderConfigurationInfo estConfigInfo = estConfig.GetConfig();
            bool forceChangeBackgroundImage = false;

            if (estConfigInfo != null)
            {
                string[] imageNames = new string[] { "minetra.jpg", "auditanetBackground.png" };

                if (string.IsNullOrWhiteSpace(estConfigInfo.Theme) || estConfigInfo.Theme.Equals("Basic"))
                {
                    estConfigInfo.Theme = "Office 2019 White";
                    estConfig.Save(estConfigInfo);
                }

                foreach (string imageName in imageNames)
                {
                    // Contains is a substring test on the stored image name. A stored name ending
                    // in auditanetBackground.png forces a rewrite. One ending in
                    // auditanetBackgroundv001.png does not, because "v001" sits between
                    // "Background" and ".png".
                    if (!string.IsNullOrWhiteSpace(estConfigInfo.ImageName) && estConfigInfo.ImageName.Contains(imageName))
                    {
                        forceChangeBackgroundImage = true;
                        break;
                    }
                }
            }

            // When GetConfig returns null, the flag stays false and only a missing file triggers
            // the write.
            if (!File.Exists(strSaveImageFilePath) || forceChangeBackgroundImage)
            {
                byte[] bteBackupFile = CLS_Image.ConvertImageToByteArray(Resources.auditanetBackground, ImageFormat.Png);
                CLS_FileAccess.WriteFile(strSaveImageFilePath, bteBackupFile);
            }

            // Checked again so that a path is registered only when the file is actually on disk.
            if (File.Exists(strSaveImageFilePath))
            {
                estConfig.InstallBackgroundImage(strSaveImageFilePath);
            }
            return true;
        }

        /// <summary>
        /// Creates or updates print formats, report procedures, generic reports, cubes and the data
        /// reports behind the dashboards, all through get-or-create calls. The field-name objects
        /// are built once and shared by every generic report that needs the column names of
        /// gMaestraSAT, the comprobante header and detail, nómina receipts, payments and related
        /// documents. The gMaestraSATBAL created at the top is used only for the
        /// payment-comprobantes report further down.
        /// </summary>
        private void verifyDefaultReport()
        {
            // I Bloque - Funciones
            CLS_gMaestraSAT_BAL gMaestraSATBAL = new CLS_gMaestraSAT_BAL();

            CLS_gComproanteSAT_BAL gComprobanteSATBAL = new CLS_gComproanteSAT_BAL();
            // Print formats are ensured for both the SAT and the shared comprobante and receipt
            // classes, matching the paired structures in GetDefaultBookStruct.
            gComprobanteSATBAL.GetOrCreateDefaultFormatPrint();

            var cGeneralCFDIBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gComprobanteBAL();
            cGeneralCFDIBAL.GetOrCreateDefaultFormatPrint();

            CLS_ReciboSAT_BAL reciboBAL = new CLS_ReciboSAT_BAL();
            reciboBAL.GetOrCreateDefaultFormatPrint();

            var reciboGeneralBAL = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_ReciboBAL();
            reciboGeneralBAL.GetOrCreateDefaultFormatPrint();


            // 1.1.- Procedures
            CLS_Reports_BAL reportsBAL = new CLS_Reports_BAL();
            reportsBAL.getOrCreateReportProducts();
            #region PILOTO REPORTES DIRECTOS

            reportsBAL.CreateProductsCube();
            reportsBAL.GetOrCreateResumenMensual();
            reportsBAL.GetOrCreateResumenAnual();
            reportsBAL.GetOrCreateResumenAnualPagos();
            reportsBAL.GetOrCreateResumenAnualPagos2();
            reportsBAL.GetOrCreateReporteAuditoria();
            reportsBAL.getOrCreateReportComparativoClient();
            reportsBAL.getOrCreateReportComparativoSupplier();
            reportsBAL.GetOrCreateUpdatePaymentId();
            reportsBAL.GetOrCreateReporteAuditoria2();
            reportsBAL.GetOrCreateResumenMensualCancelados();
            reportsBAL.GetOrCreateBusquedaAvanzada();
            reportsBAL.GetOrCreateBusquedaAvanzadaGuardata();




            Guardata.Core.BusinessLayer.CLS_gMaestraBAL gMaestraGuardataBal = new Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
            gMaestraGuardataBal.GetOrCreateGetGenericPayments(1);

            // One instance of each field-name class is passed to every report below that takes it.
            // The reports therefore share the same column naming for the SAT tables.
            var gMaestraSATFieldNames = new CLS_gMaestraSATFieldNames();
            var gComprobanteSATFieldNames = new CLS_gComprobanteSATFieldNames();
            var gComprobanteSATDetalleFieldNames = new CLS_gComprobanteDetalleSATFieldNames();
            var reciboSATFieldNames = new CLS_RecbioSATFieldNames();
            var gPagoSATFieldNames = new Core.EntityObjects.Complementos.Pagos.CLS_PagoSATFieldsName();
            var gDoctoRelSATFieldNames = new Core.EntityObjects.Complementos.Pagos.CLS_DoctoRelacionadoSATFieldsName();

            #region Setting GenericGetRecibosDuplicados (One & Three)
            gMaestraGuardataBal.GetOrCreateGetGenericRecibosDuplicados(1,
                                                                        gMaestraSATFieldNames,
                                                                        gComprobanteSATFieldNames,
                                                                        reciboSATFieldNames);
            #endregion
            #region Setting GenericGetNominaExcel (One & Five)
            gMaestraGuardataBal.GetOrCreateGetGenericGetNominaExcel(1,
                                                                        gMaestraSATFieldNames,
                                                                        gComprobanteSATFieldNames,
                                                                        reciboSATFieldNames);
            #endregion
            #region Setting GenericPagos (Clientes & Proveedores)
            gMaestraGuardataBal.GetOrCreateGenericPagosProveedoresClientes(1, "Proveedores", gMaestraSATFieldNames, gPagoSATFieldNames, gDoctoRelSATFieldNames);
            gMaestraGuardataBal.GetOrCreateGenericPagosProveedoresClientes(1, "Clientes", gMaestraSATFieldNames, gPagoSATFieldNames, gDoctoRelSATFieldNames);
            #endregion

            gMaestraGuardataBal.GerCreateGenericComprobantes(1,
                                                                gMaestraSATFieldNames,
                                                                gComprobanteSATFieldNames);   
            reportsBAL.GetOrCreateReporteAuditoria3();
            gMaestraGuardataBal.GetOrCreateGetReporteFacturasDetallado(1,
                                                                        gMaestraSATFieldNames,
                                                                        gComprobanteSATFieldNames,
                                                                        gComprobanteSATDetalleFieldNames);

            // Reportes de impuestos detallados de ventas de clientes
            gMaestraGuardataBal.GetOrCreateGetReporteFacturasResumen(1,
                                                                        gMaestraSATFieldNames,
                                                                        gComprobanteSATFieldNames);
            // Reporte de ventas por cliente 100%
            gMaestraGuardataBal.GetOrCreateGetReporteGetVentasCliente_100(1,
                                                                        gMaestraSATFieldNames,
                                                                        gComprobanteSATFieldNames);
            // Reporte de compras por proveedor 100%
            gMaestraGuardataBal.GetOrCreateGetReporteGetComprasProveedor_100(1,
                                                                        gMaestraSATFieldNames,
                                                                        gComprobanteSATFieldNames);
            // Reporte de compras por producto 100%
            gMaestraGuardataBal.GetOrCreateGetReporteGetComprasProducto_100(1,
                                                                        gMaestraSATFieldNames,
                                                                        gComprobanteSATFieldNames,
                                                                        gComprobanteSATDetalleFieldNames);

            // Reporte de ventas por producto 100%
            gMaestraGuardataBal.GetOrCreateGetReporteGetVentasProducto_100(1,
                                                                        gMaestraSATFieldNames);
            gMaestraGuardataBal.GetOrCreateGetReporteGetFacturasDuplicadas(1,
                                                                        gMaestraSATFieldNames);
            gMaestraGuardataBal.GetOrCreateGetReporteVentasAnualGeneric(1,
                                                                        gMaestraSATFieldNames,
                                                                        gComprobanteSATFieldNames);
            gMaestraGuardataBal.GetOrCreateGetReporteComprasAnualGeneric(1,
                                                                        gMaestraSATFieldNames,
                                                                        gComprobanteSATFieldNames);

            gMaestraGuardataBal.GetOrCreateReportVentasCliente8020Generic(1,
                                                                        gMaestraSATFieldNames);

            gMaestraGuardataBal.GetOrCreateReportComprasProveedores8020Generic(1,
                                                                        gMaestraSATFieldNames,
                                                                        gComprobanteSATFieldNames);

            gMaestraGuardataBal.GetOrCreateReportComprasProductos8020Generic(1,
                                                                        gMaestraSATFieldNames,
                                                                        gComprobanteSATFieldNames,
                                                                        gComprobanteSATDetalleFieldNames);

            gMaestraGuardataBal.GetOrCreateReportIngresosVsEgresosGeneric(1);

            gMaestraGuardataBal.GetOrCreateReportVentasProducto8020Generic(1,
                                                                        gMaestraSATFieldNames,
                                                                        gComprobanteSATDetalleFieldNames);

            // This report's Id is kept so that its @ORIGEN question can be linked to a help list.
            // An Id of 0 or less skips the linking.
            int IdReportProductsAnual = gMaestraGuardataBal.GetOrCreateReportProductsAnual2Generic(1,
                                                                         gMaestraSATFieldNames,
                                                                         gComprobanteSATFieldNames,
                                                                         gComprobanteSATDetalleFieldNames);

            if (IdReportProductsAnual > 0)
            {
                const string FILTER_GIVEN = "@ORIGEN";
                const string QUESTION_HELP_NAME = "AYUDA-gOrigenFiltradoSinNomina";

                //.... ACTUALIZAR LA o las preguntas que tengan ese mismo NOMBRE
                List<CLS_ReportQuestionInfo> reportQuestionInfos = new CLS_ReportBAL().GetReportVariables(IdReportProductsAnual);
                if (reportQuestionInfos != null && reportQuestionInfos.Count > 0)
                {
                    // The filter name is compared case-insensitively under the current culture, so
                    // a question named @origen matches too. Find returns only the first matching
                    // question.
                    CLS_ReportQuestionInfo reportQuestionInfo = reportQuestionInfos.Find(x => x.FilterName.Equals(FILTER_GIVEN, StringComparison.CurrentCultureIgnoreCase));

                    if (reportQuestionInfo != null)
                    {
                        // GetHelpId resolves the help by name. Ayudas runs earlier in the setup,
                        // so the help is expected to exist.
                        int questionIdHelper = new CLS_HELP().GetHelpId(QUESTION_HELP_NAME);
                        CLS_Fixes_DAL fixesDAL = new CLS_Fixes_DAL();
                        fixesDAL.UpdateQuestionHelp(reportQuestionInfo.Id, questionIdHelper);
                    }
                }
            }


            // Cube 80/20, relacionados con proveedores y clientes (origen = PROVEEDORES, CLIENTES)
            gMaestraGuardataBal.GetCreateClientSupplierCube(1,
                                                            gMaestraSATFieldNames);
            gMaestraGuardataBal.GetOrCreateReportDashBoardEmpresasVsSATAnual();

            gMaestraGuardataBal.GetOrCreateGenericFacturasPagosProveedoresClientes(1, "Proveedores", gMaestraSATFieldNames, gPagoSATFieldNames, gDoctoRelSATFieldNames);
            gMaestraGuardataBal.GetOrCreateGenericFacturasPagosProveedoresClientes(1, "Clientes", gMaestraSATFieldNames, gPagoSATFieldNames, gDoctoRelSATFieldNames);

            // The only use of the gMaestraSATBAL instance created at the top of the method.
            gMaestraSATBAL.CreateReportComprobantes_de_Pago();

            reportsBAL.GetOrCreateReporteAuditoriaFenreVik();
            // Reporte detallado de facturas
            reportsBAL.GetOrCreateReporteComprobantesDetalladoSAT();
            // Reporte Auditoria Sólo Nóminas
            reportsBAL.GetOrCreateReporteAuditoriaNomina();
            // Reporte Auditoria NUEVO con impuestos
            reportsBAL.GetOrCreateReporteAuditoriaConImpuestos();
            // Reporte de Nominas Importadas
            reciboBAL.GetOrCreateReportReporteNominasImportadasSAT();
            #region Procedimientos almacenados para pagos 
            CLS_PagoConciliado_BAL pagosConciliadosBAL = new Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagoConciliado_BAL();
            pagosConciliadosBAL.GetOrCreateReportPagosERPConciliados();
            pagosConciliadosBAL.GetOrCreateReportPagosERPNoEmitidos();
            pagosConciliadosBAL.GetOrCreateReportPagosERPEstatusRFC();
            pagosConciliadosBAL.GetOrCreateReportFacturasERPNoEmitidosComplementarios();
            #endregion
            #region Procedimiento Cuota Diesel
            CLS_CuotaDiesel_BAL cuotadiesel = new Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaDiesel_BAL();
            CLS_CuotaAnualDiesel_BAL cuotanual = new Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL();
            cuotadiesel.GetOrCreateReportCalculoDiesel();
            cuotanual.GetOrCreateReportCalculoDieselAnual();
            #endregion
            #region Procedimiento Devolución Iva
            // Same static get-or-create that verifyAuditaNETMenu calls to get the Id for its IVA
            // refund option.
            CLS_Reports_BAL.GetOrCreateReportedevoluciónIVASAT();
            #endregion
            #region Reporte Catalogo de Cuenta
            CLS_CatalogoCuenta_BAL CatalogoCuentaBAL = new CLS_CatalogoCuenta_BAL();
            CatalogoCuentaBAL.GetOrCreateReportCatalogoCuenta();
            #endregion
            #region Reporte Balanza de Comprobacion
            CLS_BalanzaComprobacion_BAL BalanzaCompBAL = new CLS_BalanzaComprobacion_BAL();
            BalanzaCompBAL.GetOrCreateReportBalanzaComprobacion();
            #endregion

            reportsBAL.GetOrCreateReportAnalisisDescargadoSAT();    // esto crea un reporte que resume la descarga de XMLs

            // Dashboards CFDI
            reportsBAL.GetOrCreateReportDashboardCFDIParcialidades();
            reportsBAL.GetOrCreateReportDashboardUsoCFDI();

            reportsBAL.GetOrCreateReporteDashBoardReporteClaveProductoServicio();
            reportsBAL.GetOrCreateGroupReportsDashboardVisorSAT();

            reportsBAL.GetOrCreateReportDashboardPagosERPvsAuditaNET();

            // Inician los procedimientos para el dashboard de visores SAT, 
            // procedimientos y reportes base, procedimientos detalle y  procedimientos wrappers para dashboards
            reportsBAL.GetOrCreateProcedureTipoRelacionMainCommon();
            reportsBAL.GetOrCreateProcedureTipoRelacionDetCommon();

            // The shared main and detail Tipo Relación procedures are created and then executed,
            // before the four main and detail reports for proveedores and clientes are requested.
            reportsBAL.ExecuteProceduresTipoRelacion();

            reportsBAL.GetOrCreateReportTipoRelacionSAT("main", "proveedores");
            reportsBAL.GetOrCreateReportTipoRelacionSAT("detail", "proveedores");
            reportsBAL.GetOrCreateReportTipoRelacionSAT("main", "clientes");
            reportsBAL.GetOrCreateReportTipoRelacionSAT("detail", "clientes");
            reportsBAL.CreateGroupReportsDashboardVisoresSAT();

            // Base Origen Emitidos y Recibidos para VISORES SAT
            reportsBAL.GetOrCreateReportgMetadatosForVisorSAT();
            reportsBAL.GetOrCreateReportVentasCompras();
            reportsBAL.GetOrCreateReportVentasComprasResumenRFCRazones();
            reportsBAL.GetOrCreateReportVentasComprasResumenEntidadesFederativas();
            reportsBAL.GetOrCreateReportVentasComprasResumenDescripcionProdServ();

            #endregion
        }
        /// <summary>
        /// Creates the default dashboards: parcialidades for Clientes and Proveedores, uso CFDI for
        /// the arguments "1" and "2", ingresos por clave, the visor groups, ERP payments, and
        /// compras and ventas with their 80/20 variants for CLIENTES and PROVEEDORES. The menu step
        /// later resolves dashboard Ids by code, which is why this runs first.
        /// </summary>
        private void verifyDashboards()
        {
            //Creamos los dashboards si es que no existen en el sistema.
            CLS_DashboardDefaultBAL dashDefaultBAL = new CLS_DashboardDefaultBAL();

            //Dash base de CFDI parcialidades y dash base de uso de CFDI
            dashDefaultBAL.GetOrCreateDashCFDIParcialidades("Clientes");
            dashDefaultBAL.GetOrCreateDashCFDIParcialidades("Proveedores");
            dashDefaultBAL.GetOrCreateDashUsoCFDI("1");
            dashDefaultBAL.GetOrCreateDashUsoCFDI("2");

            dashDefaultBAL.GetOrCreateIngresosxClaveProductoServicio();

            #region VisorSAT
            dashDefaultBAL.CreateGroupDashboardsVisorSAT();
            dashDefaultBAL.CreateGroupProcessesDashboardsVisorSAT();
            #endregion
            #region DashboardERPPagos
            dashDefaultBAL.GetOrCreateDashboardPagosERPvsAuditaNET();
            #endregion

            dashDefaultBAL.CreateGroupDashboardsVisoresSAT();

            dashDefaultBAL.CreateGroupProcessesDashboardsVisoresSAT();


            // inicio de los dashboards de Compras y Ventas
            dashDefaultBAL.GetOrCreateDashboardComprasVentas("CLIENTES");
            dashDefaultBAL.GetOrCreateDashboardComprasVentas8020("CLIENTES");
            dashDefaultBAL.GetOrCreateDashboardComprasVentas("PROVEEDORES");
            dashDefaultBAL.GetOrCreateDashboardComprasVentas8020("PROVEEDORES");

            CLS_CuotaAnualDiesel_BAL CuotaAnualBAL = new Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL();

        }

        /// <summary>
        /// Verifies the stored procedures for receipts, reports, ERP payments, payment
        /// reconciliation, gMaestra comprobantes, metadata bulk insert and the SAT viewers. The
        /// setup calls it twice: once before and once after the table alterations.
        /// </summary>
        private void verifyDefaultStoredProcedures()
        {
            // Procedures
            CLS_ReciboSAT_BAL reciboSATBAL = new CLS_ReciboSAT_BAL();
            reciboSATBAL.VerifyDefaultStored();

            LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_ReciboBAL reciboGeneralBAL = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_ReciboBAL();
            reciboGeneralBAL.VerifyDefaultStored();


            CLS_Reports_BAL rptBAL = new CLS_Reports_BAL();
            rptBAL.VerifyDefaultProcedures();


            CLS_PagosERP_BAL PagosERPBAL = new CLS_PagosERP_BAL();
            PagosERPBAL.VerifyDefaultStored();
            PagosERPBAL.VerifyStoredProcedureComparativa();

            PagosERPBAL.VerifyStoredProcedurePagosSAT();
            PagosERPBAL.VerifyStoredProcedurePagosERPNoEmitidos();
            PagosERPBAL.VerifyStoredProcedureFacturasNoEmitidosComplementarios();
            PagosERPBAL.VerifyStoredProcedureResumidoAnualPagos();
            PagosERPBAL.VerifyStoredProcedureERPPagosEjecutivo();

            CLS_PagoConciliado_BAL PagoConciliadoBAL = new CLS_PagoConciliado_BAL();
            PagoConciliadoBAL.VerifyStoredProcedureConciliacionPagosSAT();
            PagoConciliadoBAL.VerifyStoredProcedureConciliacionPagosParcialidadSAT();
            PagoConciliadoBAL.verifyDefaultStoredProcedures();

            CLS_gMaestraSAT_BAL yBAL = new CLS_gMaestraSAT_BAL();
            yBAL.VerifyStoredProcedureComprobantesSAT();

            CLS_dbMetadatos_DAL mddal = new CLS_dbMetadatos_DAL("");

            mddal.VerifyStoredProcedureBULKINSERTTOTABLES();

            //Creacion default de procedimientos para los visores.
            new Satelites.Guardata.Core.BusinessLayer.CLS_DefaultProceduresBAL().CreateProceduresVisoresSAT();
        }

        /// <summary>
        /// Verifies the SQL functions of the shared receipt and gMaestra classes. In the setup it
        /// runs right after the first procedure verification.
        /// </summary>
        private void verifyDefaultFunctions()
        {
            LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_ReciboBAL reciboBAL2 = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_ReciboBAL();
            reciboBAL2.VerifyDefaultFunctions();

            Guardata.Core.BusinessLayer.CLS_gMaestraBAL cMaestraBAL = new Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
            cMaestraBAL.VerifyDefaultFunctions();
        }

        /// <summary>
        /// Runs a script from the resources on the book connection, with 3600 as the timeout
        /// argument. Any exception is discarded, so a caller never sees a failure from it.
        /// </summary>
        private void AltergMaestraSATNUM_DOCs()
        {
            try
            {
                SqlHelper.ExecuteNonQuery(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources.script_gMaestraSAT_NUM_DOCs, LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK, 3600);
            }
            catch
            {


            }
        }

        /// <summary>
        /// Ensures the per-user FEATURE_BROWSER_EMULATION key exists and writes a DWORD named after
        /// GetAssemblyName() plus ".exe", with value 9000. For example, a resource program name of
        /// X gives the value name X.exe. There is no try block, so a registry error propagates to
        /// ExecuteAssemblyBookStructure and causes a rollback. It returns true whenever it
        /// completes.
        /// </summary>
        private bool FixIEBrowserEmulator()
        {
            RegistryKey rk = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(
                @"SOFTWARE\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION", true);

            // OpenSubKey returns null when the key does not exist. CreateSubKey then creates it
            // and returns it open for writing.
            if (rk == null)
            {
                rk = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(
                  @"SOFTWARE\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION");
            }

            rk.SetValue(string.Format("{0}.exe", GetAssemblyName()), 9000, RegistryValueKind.DWord);
            rk.Close();
            return true;
        }

        /// <summary>
        /// Ensures the application/json MIME content-type key exists under HKEY_CLASSES_ROOT and
        /// writes a CLSID string and a binary Encoding value into it. It returns true when the
        /// values were written, and false when no key could be obtained or anything threw. The
        /// caller ignores the result.
        /// </summary>
        private bool AddJSONReadRegistryKey()
        {
            try
            {
                RegistryKey rkJSON = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("MIME\\Database\\Content Type\\application/json", true);
                if (rkJSON == null)
                {
                    // Second lookup: GetValue reads a value of that name on the root and casts it
                    // to RegistryKey. Only when this also yields null does CreateSubKey create the
                    // key with write access.
                    rkJSON = (RegistryKey)Microsoft.Win32.Registry.ClassesRoot.GetValue("MIME\\Database\\Content Type\\application/json", null);

                    if (rkJSON == null)
                    {
                        rkJSON = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("MIME\\Database\\Content Type\\application/json", true);
                    }
                }

                if (rkJSON != null)
                {
                    rkJSON.SetValue("CLSID", "{25336920-03F9-11cf-8FD0-00AA00686F13}", RegistryValueKind.String);
                    rkJSON.SetValue("Encoding", new byte[] { 0x08, 0x00, 0x00, 0x00 }, RegistryValueKind.Binary);
                    rkJSON.Close();
                    return true;
                }

                return false;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Creates indexes on the comprobante, receipt, gMaestra, product and product/service key
        /// tables, updating the wait form text before the longer ones. The wait form is shown at
        /// the start and closed in finally, so it is gone whether the method returns or throws.
        /// Callers that write messages afterwards therefore check IsSplashFormVisible first.
        /// </summary>
        private void CreaIndicesATablas()
        {
            try
            {
                SplashScreenManager.ShowForm(new Form(), typeof(WaitForm1), true, true, false);

                // Each message update is guarded by null and visibility checks, so index creation
                // goes on even when no wait form is available.
                if (SplashScreenManager.Default != null)
                {
                    if (!SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.ShowWaitForm();
                    }
                    SplashScreenManager.Default.SetWaitFormDescription("Creando los índices para las tablas...");
                }

                CLS_gComproanteSAT_BAL gComprobanteBAL = new CLS_gComproanteSAT_BAL();
                gComprobanteBAL.CreateIdgMaestraIndex();

                if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                {
                    SplashScreenManager.Default.SetWaitFormDescription("Creando indice relacion NC...");
                }

                gComprobanteBAL.CreateIndexComprobanteCFDIRelacionado();


                CLS_ReciboSAT_BAL reciboBAL = new CLS_ReciboSAT_BAL();
                reciboBAL.CreateIdComprobanteIndex();

                reciboBAL.CreateClaveNominaIndex();

                CLS_gMaestraSAT_BAL gMaestraBAL = new CLS_gMaestraSAT_BAL();

                CLS_ProductBAL productosBAL = new CLS_ProductBAL();

                gMaestraBAL.CreateAnioMesOrigenIndex();

                if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                {
                    SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Resumen Anual...");
                }
                gMaestraBAL.CreateResumenAnualIndex();


                if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                {
                    SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Comprobantes Importados...");
                }
                gMaestraBAL.CreateComprobantesImportadosIndex();


                if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                {
                    SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Comprobantes Con Pago...");
                }
                gMaestraBAL.CreateComprobantesConPagoIndex();


                if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                {
                    SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Productos...");
                }
                // This index call is given the book connection string explicitly, unlike the other
                // index calls here.
                productosBAL.CreateIndexProductosNUM_DOCAndClave(LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK);

                CLS_CFDIClaveProdServBAL clavesProductosServiciosBAL = new CLS_CFDIClaveProdServBAL();
                clavesProductosServiciosBAL.CreateClaveProductoServicioIndex();

            }
            catch (Exception gex)
            {
                // The exception is rethrown after the finally block has closed the wait form.
                // ExecuteAssemblyBookStructure then rolls back.
                throw gex;
            }
            finally
            {
                if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                {
                    SplashScreenManager.Default.CloseWaitForm();
                }
            }
        }

        /// <summary>
        /// Verifies comprobante detail fields, comercio exterior fields and payment fields. The
        /// setup runs it after the client configuration is pointed at the initial task list and
        /// after the payment-complement field checks.
        /// </summary>
        private void VerifyFields()
        {

            CLS_gComproanteSAT_BAL comprobanteSatBAL = new CLS_gComproanteSAT_BAL();
            comprobanteSatBAL.VerifyDetailFields();

            CLS_ComercioExteriorSAT_BAL comercioExteriorSAT_BAL = new CLS_ComercioExteriorSAT_BAL();
            comercioExteriorSAT_BAL.VerifyFieldsComercioExterior();
            CLS_ComplementosPagosSATBAL cpagosSATBAL = new CLS_ComplementosPagosSATBAL();
            cpagosSATBAL.AlterFieldsPagos();
        }
        /// <summary>
        /// Finds the task list with code InitialProcesses, or starts a new one, and sets its name,
        /// description and silent mode. It then makes sure the list holds two items: the client's
        /// configured initial option, and a run of m_DefaultGuardataExe with
        /// DEFAULT_DESCARGA_PARAM. It returns the existing Id when the list was found and nothing
        /// was added; otherwise it returns what SaveTaskList returns. verifyAuditaNETMenu and
        /// SetMenuOptionInClientConfig both call it.
        /// </summary>
        private int CreateOrUpdateInitialTaskList()
        {
            try
            {
                CLS_TaskList taskListBAL = new CLS_TaskList();
                CLS_TaskListInfo TaskListInfo = new CLS_TaskListInfo { Code = "InitialProcesses" };
                List<CLS_TaskListInfo> lstTaskList = taskListBAL.FindBy(TaskListInfo);

                if (lstTaskList != null && lstTaskList.Count > 0)
                {
                    // When several lists share the code, only the first one returned is loaded.
                    taskListBAL = new CLS_TaskList(lstTaskList[0].Id);
                }

                // The detail list may be null. An empty list is created so the Find and Add calls
                // below always have a list to work on.
                if (taskListBAL.ListDetail == null)
                {
                    taskListBAL.ListDetail = new List<CLS_TaskItemInfo>();
                }

                taskListBAL.Code = TaskListInfo.Code;
                taskListBAL.Name = "Procesos Iniciales";
                taskListBAL.Description = "Lista de procesos que serán ejecutados al inicializar Minetra.";
                taskListBAL.IsSilenceMode = true;

                bool booSaveTaskList = false;


                const string DEFAULT_DESCARGA_PARAM = "&USR &PASS ANDE 1";
                // Id of the client's configured initial option. A value of 0 or less skips adding
                // that option.
                int intInitializeOptionId = new CLS_ClientConfiguration().GetOptionType();
                CLS_OptionType optionTypeBAL = new CLS_OptionType();
                int intEXEOptionTypeId = optionTypeBAL.GetId("EXE");

                if (intInitializeOptionId > 0)
                {
                    // Obtenga el menú y su información y agreguelo a la lista de tareas.
                    CLS_TaskItemInfo TaskItemInfo = new CLS_TaskItemInfo();
                    CLS_MenuOptionInfo itemMenuOption = new CLS_MENU_FILE().GetMenuOption(intInitializeOptionId);

                    TaskItemInfo = new CLS_TaskItemInfo();
                    TaskItemInfo.ItemTypeId = itemMenuOption.ItemType;
                    // For EXE options the item stores the parameters and the path. For any other
                    // type it stores the long and short descriptions, the fields in which the
                    // twelve-argument CreateMenuOption keeps a LISTA or SUBSET option's target Id
                    // and title.
                    TaskItemInfo.ItemParam = TaskItemInfo.ItemTypeId == intEXEOptionTypeId ? itemMenuOption.Parameters : itemMenuOption.LongDescription;
                    TaskItemInfo.ItemDescription = TaskItemInfo.ItemTypeId == intEXEOptionTypeId ? itemMenuOption.FileFullPath : itemMenuOption.ShortDescription;

                    int intLISTOptionTypeId = optionTypeBAL.GetId("LISTA");
                    // The configured option is added only when its description is not the list
                    // name, its parameter is not the list Id, its type is not LISTA, and no
                    // identical item exists. If the configured option is the Procesos Iniciales
                    // LISTA option, it is skipped, so the list does not end up containing itself.
                    if (TaskItemInfo.ItemDescription.Trim() != taskListBAL.Name.Trim() && TaskItemInfo.ItemParam.Trim() != taskListBAL.Id.ToString() && TaskItemInfo.ItemTypeId != intLISTOptionTypeId && taskListBAL.ListDetail.Find(x => x.ItemTypeId == TaskItemInfo.ItemTypeId && x.ItemParam == TaskItemInfo.ItemParam && x.ItemDescription == TaskItemInfo.ItemDescription) == null)
                    {
                        taskListBAL.ListDetail.Add(TaskItemInfo);
                        booSaveTaskList = true;
                    }
                }

                // Descarga e Importación
                CLS_TaskItemInfo itemTaskInfo = new CLS_TaskItemInfo { ItemTypeId = intEXEOptionTypeId, ItemParam = DEFAULT_DESCARGA_PARAM, ItemDescription = m_DefaultGuardataExe };
                // The match uses type, parameter and description together. An existing item that
                // differs in any of these counts as absent, and a new item is added.
                if (taskListBAL.ListDetail.Find(x => x.ItemTypeId == itemTaskInfo.ItemTypeId && x.ItemParam == itemTaskInfo.ItemParam && x.ItemDescription == itemTaskInfo.ItemDescription) == null)
                {
                    taskListBAL.ListDetail.Add(itemTaskInfo);
                    booSaveTaskList = true;
                }

                // A found list with Id 7 that already holds both items returns 7 without saving.
                // The same list missing the download item gets the item added, and SaveTaskList's
                // result is returned. A list that was not found is saved unless its Id is already
                // positive and nothing was added.
                return taskListBAL.Id > 0 && !booSaveTaskList ? taskListBAL.Id : taskListBAL.SaveTaskList();
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("CreateOrUpdateInitialTaskList: {0}", ex.Message));
            }
        }


        /// <summary>
        /// Points the client configuration at the Procesos Iniciales menu option. It gets the task
        /// list Id, finds the LISTA option whose ShortDescription is "Procesos Iniciales" and whose
        /// LongDescription is that Id, and saves that option's MenuId into OptionTypeId when the
        /// two differ. No match leaves the configuration as it is. Errors are rethrown with the
        /// method name as prefix.
        /// </summary>
        private void SetMenuOptionInClientConfig()
        {
            try
            {
                int intOptionTypeIdLISTA = new CLS_OptionType().GetId("LISTA");
                CLS_MENU_FILE menuFileBAL = new CLS_MENU_FILE();
                // CreateOrUpdateInitialTaskList runs again here. Once the menu step has saved the
                // list, this call normally finds it unchanged and returns the same Id that the
                // LISTA option stored.
                CLS_MenuOptionInfo menuOptionInfoFilter = new CLS_MenuOptionInfo { ItemType = intOptionTypeIdLISTA, ShortDescription = "Procesos Iniciales", LongDescription = CreateOrUpdateInitialTaskList().ToString() };
                List<CLS_MenuOptionInfo> lstMenuOptionInfo = new List<CLS_MenuOptionInfo>();
                lstMenuOptionInfo = menuFileBAL.FindBy(menuOptionInfoFilter, false);

                CLS_ClientConfiguration clientconfigBAL = new CLS_ClientConfiguration();
                CLS_EstuderConfigurationInfo clientconfigInfo = clientconfigBAL.GetConfig();

                if (lstMenuOptionInfo != null && lstMenuOptionInfo.Count > 0 && clientconfigInfo.OptionTypeId != lstMenuOptionInfo[0].MenuId)
                {
                    clientconfigInfo.OptionTypeId = lstMenuOptionInfo[0].MenuId;
                    clientconfigBAL.Save(clientconfigInfo);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("SetMenuOptionInClientConfig: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Returns the Id of the first entry in Menus whose OptionName equals
        /// MenuConfig.OptionName, and otherwise asks CLS_MENU to create the item. A null list
        /// always leads to creation. The match uses the caption alone, so equal captions under
        /// different parents resolve to the same Id.
        /// </summary>
        public int CreateMenuItem(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, CLS_MenuInfo MenuConfig, CLS_MenuOptionInfo OptionConfig)
        {

            if (Menus != null)
            {
                CLS_MenuInfo menu = Menus.Find(x => x.OptionName == MenuConfig.OptionName);
                if (menu != null)
                    return menu.Id;
            }

            return MenuBAL.CreateMenuItem(MenuConfig, OptionConfig);
        }

        /// <summary>
        /// Same caption-only lookup as the overload above, taking the parent, caption, description
        /// and program code as separate arguments.
        /// </summary>
        public int CreateMenuItem(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string ProgramCode)
        {
            if (Menus != null)
            {
                CLS_MenuInfo menu = Menus.Find(x => x.OptionName == Caption);
                if (menu != null)
                    return menu.Id;
            }

            return MenuBAL.CreateMenuItem(ParentId, Caption, Description, ProgramCode);
        }

        /// <summary>
        /// Caption-only lookup again; when there is no match, the option is created from a numeric
        /// option Id.
        /// </summary>
        public int CreateMenuOption(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string OptionType, int OptionId, byte[] Icon, string UrlDocumentation, string ProgramCode)
        {
            if (Menus != null)
            {
                CLS_MenuInfo menu = Menus.Find(x => x.OptionName == Caption);
                if (menu != null)
                    return menu.Id;
            }



            return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType, OptionId, Icon, UrlDocumentation, ProgramCode);
        }

        /// <summary>
        /// Caption-only lookup; when there is no match, the option is created from an assembly path
        /// and a parameter string.
        /// </summary>
        public int CreateMenuOption(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string OptionType, string AssemblyPath, string Parameters, byte[] Icon, string UrlDocumentacion, string ProgramCode)
        {

            if (Menus != null)
            {
                CLS_MenuInfo menu = Menus.Find(x => x.OptionName == Caption);
                if (menu != null)
                    return menu.Id;
            }


            return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType, AssemblyPath, Parameters, Icon, UrlDocumentacion, ProgramCode);
        }

        /// <summary>
        /// Builds a CLS_MenuInfo and a CLS_MenuOptionInfo from the arguments and creates both with
        /// CLS_MENU.CreateMenuItem. Unlike the CLS_MENU.CreateMenuOption calls in
        /// verifyAuditaNETMenu, it lets the caller set LongDescription and ShortDescription, which
        /// SUBSET and LISTA options use for the target Id and title. UniqueName is stored both as
        /// the menu's UniqueName and as the option's Clave. Errors are rethrown with the method
        /// name as prefix.
        /// </summary>
        public int CreateMenuOption(string UniqueName, int ParentId, string Caption, string Description, string OptionType, string AssemblyPath, string Parameters, byte[] Icon, string UrlDocumentacion, string ProgramCode, string LongDescription, string ShortDescription)
        {
            try
            {
                CLS_MenuInfo menuConfig = new CLS_MenuInfo();
                menuConfig.IsActive = true;
                menuConfig.ParentId = ParentId;
                menuConfig.OptionName = Caption;
                menuConfig.Description = Description;
                menuConfig.SystemId = 1; //Bak Office
                menuConfig.ProgramCode = ProgramCode;
                menuConfig.UniqueName = UniqueName;

                CLS_OptionType optionTypeBAL = new CLS_OptionType();
                CLS_MenuOptionInfo OptionConfig = new CLS_MenuOptionInfo();
                OptionConfig.FileFullPath = AssemblyPath;
                OptionConfig.Parameters = Parameters;
                // OptionType is a type name such as EXE, SUBSET or LISTA, resolved to its Id
                // through CLS_OptionType.GetEntityObject.
                OptionConfig.ItemType = optionTypeBAL.GetEntityObject(OptionType).Id;
                OptionConfig.ProgramCode = ProgramCode;
                OptionConfig.Icon = Icon;
                OptionConfig.UrlDocumentation = UrlDocumentacion;
                OptionConfig.Clave = UniqueName;
                OptionConfig.LongDescription = LongDescription;
                OptionConfig.ShortDescription = ShortDescription;

                CLS_MENU menuBAL = new CLS_MENU();
                return menuBAL.CreateMenuItem(menuConfig, OptionConfig);
            }
            catch (Exception ex)
            {

                throw new Exception(String.Format("CreateMenuOption: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Sets up the copying of suppliers that appear in gMaestraSAT with origin PROVEEDORES but
        /// have no eSupplier row. It builds a direct SQL report that lists them, a read-only subset
        /// over that report, a stored procedure that inserts them, and a subset button that runs
        /// the procedure. Each piece is created only when none exists under its name, and existing
        /// ones are reused unchanged. Edits to the SQL text here therefore do not reach databases
        /// where the report or procedure already exists.
        /// </summary>
        private void creaProcedimiento_gMaestraVSeSupplier()
        {
            CLS_MAESTRA maestra = new CLS_MAESTRA();
            // The physical table names are resolved at run time and concatenated into both SQL
            // texts below.
            string tableNameForgComprobanteSATENC = maestra.GetHeaderTableName("gComprobanteSATENC");
            string tablaeSupplier = maestra.GetHeaderTableName("eSupplier");

            int reportId = 0;

            string reportName = "rpt_gMaestraVSeSupplier";
            CLS_ReportBAL reportBAL = new CLS_ReportBAL();
            CLS_ReportInfo report = new CLS_ReportInfo();
            report = reportBAL.GetReport(reportName);
            if (report == null)
            {
                // The LEFT JOIN plus ES.RFC IS NULL keeps RFCs with no eSupplier row whose NUM_DOC
                // is above 0. GROUP BY on the emisor RFC gives one row per supplier, and MAX picks
                // one value per column when an RFC has several comprobantes.
                string sql = "SELECT DISTINCT(GM.RFCEMISORSAT) RFCGMAESTRA, MAX(GM.RAZONSOCIALEMISORSAT) RAZONSOCIALEMISORSAT, MAX(ISNULL(GCOMP.EMISORCALLESAT, '')) EMISORCALLESAT, MAX(ISNULL(GCOMP.EMISORCOLONIASAT, '')) EMISORCOLONIASAT, MAX(ISNULL(GCOMP.EMISORNOEXTERIORSAT, '')) EMISORNOEXTERIORSAT, MAX(ISNULL(GCOMP.EMISORMUNICIPIOSAT, '')) EMISORMUNICIPIOSAT, MAX(ISNULL(GCOMP.RECEPTORCODIGOPOSTALSAT, '')) RECEPTORCODIGOPOSTALSAT, MAX(ISNULL(GCOMP.EMISORESTADOSAT, '')) EMISORESTADOSAT, MAX(ISNULL(GCOMP.EMISORPAISSAT, '')) EMISORPAISSAT " +
                               "FROM GMAESTRASAT GM " +
                               "INNER JOIN " + tableNameForgComprobanteSATENC + " GCOMP ON (GCOMP.IDGMAESTRASAT = GM.NUM_DOC) " +
                               "LEFT JOIN " + tablaeSupplier + " ES ON (ES.RFC = GM.RFCEMISORSAT) AND ES.NUM_DOC > 0 " +
                               "WHERE GM.ORIGENSAT = 'PROVEEDORES' AND ES.RFC IS NULL AND GM.NUM_DOC > 0 GROUP BY GM.RFCEMISORSAT; ";

                report = new CLS_ReportInfo();
                report.Name = reportName;
                report.Description = "Reporte para mostrar que proveedores estando en gMaestraSAT no se encuentran en el Book eSupplier.";
                report.ReportType = CLS_ReportInfo.eReportType.DIRECTASP;
                report.SQLStatement = sql;


                // When Save does not give a positive Id, reportId stays 0 and the subset below is
                // created with that value as its SourceId.
                reportBAL.Save(report, null);
                if (report.Id > 0)
                {
                    reportId = report.Id;
                }
            }
            else
            {
                reportId = report.Id;
            }


            int IdSubconjunto = 0;
            string subsetName = "subset_gMaestraVSeSupplier";

            CLS_SubSet subsetBAL = new CLS_SubSet();
            CLS_SubsetInfo subsetCFDIComp = subsetBAL.GetSubSetConfiguration(subsetName);

            // The new subset is read-only with no editing or new rows, shows the Excel and preview
            // buttons, and takes the report above as its source.
            if (subsetCFDIComp == null)
            {
                subsetCFDIComp = new CLS_SubsetInfo();
                subsetCFDIComp.AllowEdit = false;
                subsetCFDIComp.AllowNew = false;
                subsetCFDIComp.ReadOnly = true;
                subsetCFDIComp.Code = subsetName;
                subsetCFDIComp.DisplayEmailButton = false;
                subsetCFDIComp.DisplayExcelButton = true;
                subsetCFDIComp.DisplayPreviewButton = true;
                subsetCFDIComp.SourceId = reportId;
                subsetCFDIComp.SourceType = CLS_SubsetInfo.eSubSetSourceType.Report;
                subsetCFDIComp.Title = "PROVEEDORES FALTANTES";

                IdSubconjunto = subsetBAL.Save(subsetCFDIComp);
            }
            else
            {
                IdSubconjunto = subsetCFDIComp.Id;
            }

            int IdProcedure = 0;
            string procedureName = "process_gMaestraVSeSupplier";

            CLS_ProceduresDbBAL procedureBAL = new CLS_ProceduresDbBAL();
            CLS_ProceduresDbInfo procedureFilter = procedureBAL.GetEntityObjectsByName(procedureName);
            CLS_ProgramParametersBAL progParamBAL = new CLS_ProgramParametersBAL();
            List<CLS_ProgramParametersInfo> programParams = new List<CLS_ProgramParametersInfo>();

            // The procedure body declares its cursor inside dynamic SQL so the resolved table
            // names can be spliced in. Quotes inside that dynamic text are therefore doubled. The
            // outer code then opens and walks the cursor by name.
            if (procedureFilter == null)
            {
                // For each RFC the body reads the active ESUPPLIER FOL_ACT, inserts with that
                // NUM_DOC, stores FOL_ACT plus one, and commits; an error rolls back that row only
                // and the loop goes on. With FOL_ACT 57 and two missing RFCs, they get 57 and 58
                // and FOL_ACT ends at 59. Single quotes in values become spaces, so O'Neil is
                // stored as O Neil. The razón social fills both NOMBRECOMERCIAL and RAZONSOCIAL.
                // @RESULT is set to FINALIZADO at the end.
                string strQuery = "/* OBTENEMOS EL CONTADOR MAXIMO DE ESUPPLIER */ " +
                              "DECLARE @CVE_BLOQ VARCHAR(10); " +
                              "SET @CVE_BLOQ = (SELECT CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ = 'ESUPPLIER'); " +
                              "/* DECLARACION DE VARIABLES PARA USARLAS MAS ADELANTE */ " +
                              "DECLARE @RFC VARCHAR(20), @RAZONSOCIAL NVARCHAR(300), @CALLE NVARCHAR(500), @COLONIA NVARCHAR(300), @NOEXTERIOR NVARCHAR(300), @MUNICIPIO NVARCHAR(300), @CODIGOPOSTAL VARCHAR(100), @ESTADO NVARCHAR(300), @PAIS NVARCHAR(300), @NUM_DOC VARCHAR(10), @SQLQUERY NVARCHAR(MAX),@SQLQUERY_SUPPLIER NVARCHAR(MAX); " +
                              "/* CREAMOS Y EJECUTAMOS UN QUERY DINAMICO CON LOS NOMBRES DE TABLAS ENCONTRADOS ANTERIORMENTE */ " +
                              "SET @SQLQUERY = 'DECLARE ESUPPLIER_MISSING CURSOR FOR " +
                              "SELECT DISTINCT(GM.RFCEMISORSAT) RFCGMAESTRA, MAX(ISNULL(GM.RAZONSOCIALEMISORSAT, '''')) RAZONSOCIALEMISORSAT, MAX(ISNULL(GCOMP.EMISORCALLESAT, '''')) EMISORCALLESAT, MAX(ISNULL(GCOMP.EMISORCOLONIASAT, '''')) EMISORCOLONIASAT, MAX(ISNULL(GCOMP.EMISORNOEXTERIORSAT, '''')) EMISORNOEXTERIORSAT, MAX(ISNULL(GCOMP.EMISORMUNICIPIOSAT, '''')) EMISORMUNICIPIOSAT, MAX(ISNULL(GCOMP.RECEPTORCODIGOPOSTALSAT, '''')) RECEPTORCODIGOPOSTALSAT, MAX(ISNULL(GCOMP.EMISORESTADOSAT, '''')) EMISORESTADOSAT, MAX(ISNULL(GCOMP.EMISORPAISSAT, '''')) EMISORPAISSAT " +
                              "FROM GMAESTRASAT GM " +
                              "INNER JOIN " + tableNameForgComprobanteSATENC + " GCOMP ON (GCOMP.IDGMAESTRASAT = GM.NUM_DOC) " +
                              "LEFT JOIN " + tablaeSupplier + " ES ON (ES.RFC = GM.RFCEMISORSAT) AND ES.NUM_DOC > 0 " +
                              "WHERE GM.ORIGENSAT = ''PROVEEDORES'' AND ES.RFC IS NULL AND GM.NUM_DOC > 0 GROUP BY GM.RFCEMISORSAT;" +
                              "'; " +
                              "EXEC SP_EXECUTESQL @SQLQUERY; " +
                              "/* INICIAMOS EL CURSOR*/ " +
                              "OPEN ESUPPLIER_MISSING; " +
                              "FETCH NEXT FROM ESUPPLIER_MISSING INTO @RFC, @RAZONSOCIAL, @CALLE, @COLONIA, @NOEXTERIOR, @MUNICIPIO, @CODIGOPOSTAL, @ESTADO, @PAIS; " +
                              "WHILE @@FETCH_STATUS = 0 " +
                              "BEGIN " +
                              "BEGIN TRY " +
                              "BEGIN TRANSACTION; " +
                              "/* OBTENEMOS EL MAX DE NUM_DOC*/ " +
                              "SET @NUM_DOC = (SELECT FOL_ACT FROM DBCONF_BLOQ WHERE DES_BLOQ = 'ESUPPLIER' AND ESTATUS = 'A'); " +
                              "/* INSERTAMOS EN ESUPPLIER */ " +
                              "SET @SQLQUERY_SUPPLIER = 'INSERT INTO " + tablaeSupplier + " (CVE_BLOQ, NUM_DOC, USUARIO, RFC, NOMBRECOMERCIAL, RAZONSOCIAL, CALLE, COLONIA, NOEXTERIOR, MUNICIPIO, CODIGOPOSTAL, ESTADO, PAIS) VALUES (' + @CVE_BLOQ + ', ' + @NUM_DOC + ', ''LORVAVEX'', ''' + @RFC + ''', ''' + REPLACE(@RAZONSOCIAL,'''',' ') + ''', ''' + REPLACE(@RAZONSOCIAL,'''',' ') + ''', ''' + REPLACE(@CALLE,'''',' ') + ''', ''' + REPLACE(@COLONIA,'''',' ') + ''', ''' + REPLACE(@NOEXTERIOR,'''',' ') + ''', ''' + REPLACE(@MUNICIPIO,'''',' ') + ''', ''' + REPLACE(@CODIGOPOSTAL,'''',' ') + ''', ''' + REPLACE(@ESTADO,'''',' ') + ''', ''' + REPLACE(@PAIS,'''',' ') + ''');'; " +
                              "EXEC SP_EXECUTESQL @SQLQUERY_SUPPLIER; " +
                              "/* ACTUALIZAMOS DBCONF_BLOQ */ " +
                              "UPDATE DBCONF_BLOQ SET FOL_ACT = @NUM_DOC + 1 WHERE DES_BLOQ = 'ESUPPLIER' AND ESTATUS = 'A'; " +
                              "COMMIT TRANSACTION; " +
                              "END TRY " +
                              "BEGIN CATCH " +
                              "ROLLBACK TRANSACTION; " +
                              "END CATCH " +
                              "FETCH NEXT FROM ESUPPLIER_MISSING INTO @RFC, @RAZONSOCIAL, @CALLE, @COLONIA, @NOEXTERIOR, @MUNICIPIO, @CODIGOPOSTAL, @ESTADO, @PAIS; " +
                              "END; " +
                              "CLOSE ESUPPLIER_MISSING; " +
                              "DEALLOCATE ESUPPLIER_MISSING; " +
                              "SET @RESULT = 'FINALIZADO';";

                procedureFilter = new CLS_ProceduresDbInfo();

                procedureFilter.Code = "gMaestraVSeSupplier";
                procedureFilter.Description = "Inserta en el Book eSupplier, proveedores faltantes que se encuentren en gMaestraSAT.";
                procedureFilter.Name = procedureName;
                procedureFilter.StoredProcedure = strQuery;

                // Parameters are added and the procedure is refreshed only when Save returns a
                // positive Id.
                IdProcedure = procedureBAL.Save(procedureFilter);

                //Si se creó le agregamos parametros de entrada o salida a nuestro procedimiento
                if (IdProcedure > 0)
                {
                    int intparam = 0;
                    // Parameters
                    intparam = progParamBAL.Save(new CLS_ProgramParametersInfo()
                    {
                        ProcedureId = IdProcedure,
                        Name = "@RESULT",
                        Description = "Mensaje de respuesta.",
                        FieldType = "TEXTO",
                        Comparator = "=",
                        DefaultValue = "INICIARPROCESO",
                        Type = "SALIDA",
                        EnvironmentVariable = 0,
                        Mandatory = false,
                        Read_Only = true
                    });
                    //Actualizamos el maximo de columnas de nuestro procemiento.
                    procedureFilter = procedureBAL.GetEntityObjects(IdProcedure);
                    programParams = progParamBAL.GetEntityObjectsList(intparam);

                    // After the output parameter @RESULT is saved with default INICIARPROCESO, the
                    // procedure is reloaded by Id and passed to UpdateBaseStoredProcedure. The
                    // body's final SET assigns this same parameter.
                    procedureBAL.UpdateBaseStoredProcedure(procedureFilter);
                }

            }
            else
            {
                IdProcedure = procedureFilter.Id;
            }


            //Creamos el boton para ejecutar nuestro procedimiento para la actualizacion del book eSupplier
            var programName = CLS_ButtonInfo.eProgramName.SubSet.ToString();
            var programSectionName = CLS_ButtonInfo.eSectionProgramName.BOTON.ToString();
            var prompt = "Actualizar Proveedores";

            CLS_Button buttonBAL = new CLS_Button();
            CLS_ButtonInfo buttonInfo = buttonBAL.GetEntityObject(programName, programSectionName, prompt);


            if (buttonInfo == null)
            {
                buttonInfo = new CLS_ButtonInfo();

                buttonInfo.ProgramName = programName;
                buttonInfo.ProgramSectionName = programSectionName;
                buttonInfo.Prompt = prompt;
                buttonInfo.Description = "Proceso para sincronizar los proveedores de gMaestraSAT con el Book eSupplier";
                buttonInfo.ProcessType = CLS_ButtonInfo.eType.PROCEDIMIENTO;
                buttonInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Integrador;
                buttonInfo.UpdateAfterExecution = true;
                buttonInfo.Enabled = true;
                // OptionTypeId holds the procedure Id as text and IdConfiguracion holds the subset
                // Id, which ties the button to both. UpdateAfterExecution is set true for the new
                // button.
                buttonInfo.OptionTypeId = IdProcedure.ToString();
                buttonInfo.IdConfiguracion = IdSubconjunto;


                buttonInfo.Id = buttonBAL.Save(buttonInfo);
            }

        }
    }
}
