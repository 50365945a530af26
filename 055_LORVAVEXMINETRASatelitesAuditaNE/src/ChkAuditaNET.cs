/*
 * Checks and installs what the program needs in its databases and on the client. That covers book
 * structures, default catalog data, reports, subsets, integradores, stored procedures, functions,
 * indexes, the menu tree, the ribbon, a background image, a browser-emulation registry value and
 * the initial task list. ExecuteAssemblyBookStructure drives everything: it opens connections and
 * transactions through CLS_CHKConnections, publishes them on SqlHelper.CHKConnections, calls the
 * base check and then each private step in a fixed order. It commits only when every step returns,
 * and any exception closes the wait form, rolls back and is rethrown with a prefixed message.
 * GetDefaultBookStruct supplies the book structures, each built for m_AssemblyName. Most steps
 * look up an object by code, name or caption before creating it, so a later run mostly finds what
 * an earlier run installed.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;

using System.Reflection;


using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.EVRERA.Clases;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.EVRERA.DataAccess;

using LORVAVEX.EVRERA.BusinessLayer;

using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks;


using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;


using LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.Interfaces;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Complementos.ImpLocal;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ContabilidadElectronica;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos;
using System.IO;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Clase que implementa la interfaz ICLS_AssemblyStructure
    /// que verifica las tablas necesarias del programa, tambien
    /// lee e instala el menu asociado al programa y la estructura
    /// de los libros.
    /// 
    /// Importante: ESTA CLASE DEBERÁ TENER EL MISMO NOMBRE DE LA CLASE
    ///             DE BUSINESS LAYER CONSIDERANDO CHK + NOMBRE_CORTO
    ///             DEFINIDO EN LA HERRAMIENTA DE ARMADO
    /// </summary>
    public class ChkAuditaNET : CLS_AssemblyStructure
    {
        /// <summary>
        /// Program code passed to every book structure, menu item, menu option and ribbon call in
        /// this class, and also the caption of the root menu item. GetAssemblyName does not return
        /// this constant but the ProgramName resource, so the two values can differ.
        /// </summary>
        public const string m_AssemblyName = "AuditaNET";
        private const string m_AssemblyDescription = "";
        /// <summary>
        /// Executable stored as the target of most EXE menu options and of the fixed last item of
        /// the initial task list. Two options, one under Diaria and one under Reportes, name a
        /// different executable literal instead, and RepairMenu writes a file name literal of its
        /// own, so changing this constant does not move those.
        /// </summary>
        private const string m_DefaultGuardataExe = "AuditaNET.exe";

        private const string m_DefaultIntegradorCode = "eIntegradorTrabajadores";

        public ChkAuditaNET() : base()
        {
        }

        #region Overrided Methods

        /// <summary>
        /// Returns the ProgramName resource rather than m_AssemblyName; FixIEBrowserEmulator
        /// appends .exe to this value to name its registry entry, so changing the resource also
        /// renames that entry.
        /// </summary>
        public override string GetAssemblyName()
        {
            return Properties.Resources.ProgramName;
        }

        public override string GetAssemblyDescription()
        {
            return Properties.Resources.ProgramDescription;
        }

        public override System.Drawing.Image GetAssemblyIcon()
        {
            return Properties.Resources.auditanetICON;
        }

        public override string GetAssemblyUrl()
        {
            return "www.satellite-product.example";
        }

        /// <summary>
        /// Builds a new list on each call by creating one business object per book and appending
        /// what it returns for m_AssemblyName, in a fixed order. Several books come in pairs: a
        /// class from this business layer followed by the matching class from the other satellite
        /// namespace, for example CLS_Bitacora_BAL then CLS_BitacoraBAL, so both sets of tables are
        /// described. Nothing here checks a returned structure for null before adding it.
        /// </summary>
        public override List<CLS_BookStructure> GetDefaultBookStruct()
        {
            List<CLS_BookStructure> estructura;

            estructura = new List<CLS_BookStructure>();

            var comproanteSAT_BAL = new CLS_gComproanteSAT_BAL();
            estructura.Add(comproanteSAT_BAL.GetBookStructure(m_AssemblyName));

            var gcomprobante_BAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gComprobanteBAL();
            estructura.Add(gcomprobante_BAL.GetBookStructure(m_AssemblyName));

            var bitacoraSAT_BAL = new CLS_Bitacora_BAL();
            estructura.Add(bitacoraSAT_BAL.GetBookStructure(m_AssemblyName));
            var bitacora_BAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_BitacoraBAL();
            estructura.Add(bitacora_BAL.GetBookStructure(m_AssemblyName));

            var gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
            estructura.Add(gMaestraSAT_BAL.GetBookStructure(m_AssemblyName));
            var gMaestra_BAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
            estructura.Add(gMaestra_BAL.GetBookStructure(m_AssemblyName));

            // Company, client, employee, branch and series books use differently named getters
            // such as GetCompanyInfoBookStructure or GetSucursalesBookStructure, but each call
            // still appends exactly one structure.
            var company_BAL = new CLS_CompaniaBAL();
            estructura.Add(company_BAL.GetCompanyInfoBookStructure(m_AssemblyName));

            var reciboSAT_BAL = new CLS_ReciboSAT_BAL();
            estructura.Add(reciboSAT_BAL.GetBookStructure(m_AssemblyName));

            var recibo_BAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_ReciboBAL();
            estructura.Add(recibo_BAL.GetBookStructure(m_AssemblyName));

            var tipoComprobante = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gTipoComprobante();
            estructura.Add(tipoComprobante.GetBookStructure(m_AssemblyName));

            var origen = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gOrigen();
            estructura.Add(origen.GetBookStructure(m_AssemblyName));

            var generalConfig = new CLS_GeneralConfig_BAL();
            estructura.Add(generalConfig.GetBookStructure(m_AssemblyName));

            var agrupacionesSAT_BAL = new CLS_AgrupacionesSAT_BAL();
            estructura.Add(agrupacionesSAT_BAL.GetBookStructure(m_AssemblyName));

            var agrupaciones_BAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AgrupacionesBAL();
            estructura.Add(agrupaciones_BAL.GetBookStructure(m_AssemblyName));

            var grupoCompSAT_BAL = new CLS_GruposComprobantesSAT_BAL();
            estructura.Add(grupoCompSAT_BAL.GetBookStructure(m_AssemblyName));

            var grupoComp_BAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_GruposComprobantesBAL();
            estructura.Add(grupoComp_BAL.GetBookStructure(m_AssemblyName));

            var grupoNombresSAT_BAL = new CLS_GruposNombresSAT_BAL();
            estructura.Add(grupoNombresSAT_BAL.GetBookStructure(m_AssemblyName));

            var grupoNombres_BAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_GruposNombresBAL();
            estructura.Add(grupoNombres_BAL.GetBookStructure(m_AssemblyName));

            // Client, product, supplier and product-supplier books come from the shared
            // default-book classes, which live in two namespaces that differ only in the casing of
            // eBook and eBOOK.
            var clients_BAL = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client();
            estructura.Add(clients_BAL.GetClientsBookStructure(m_AssemblyName));

            var product_BAL = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL();
            estructura.Add(product_BAL.GetBookStructure(m_AssemblyName));

            var supplier_BAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL();
            estructura.Add(supplier_BAL.GetBookStructure(m_AssemblyName));

            var product_supplier_BAL = new CLS_ProductSupplier();
            estructura.Add(product_supplier_BAL.GetBookStructure(m_AssemblyName));

            var gEmployee_BAL = new CLS_EmployeeBAL();
            estructura.Add(gEmployee_BAL.GetEmployeeBookStructure(m_AssemblyName));

            var gProductTrabajadorBAL = new CLS_ProductTrabajadorBAL();
            estructura.Add(gProductTrabajadorBAL.GetBookStructure(m_AssemblyName));

            var registroComprobantesSAT_BAL = new CLS_RegistroComprobantesDescargados_BAL();
            estructura.Add(registroComprobantesSAT_BAL.GetBookStructure(m_AssemblyName));

            var gImpTrasladosBAL = new CLS_ImpuestosTrasladosBAL();
            estructura.Add(gImpTrasladosBAL.GetBookStructure(m_AssemblyName));

            var gImpRetencionesBAL = new CLS_ImpuestosRetencionesBAL();
            estructura.Add(gImpRetencionesBAL.GetBookStructure(m_AssemblyName));

            var generalSucursal = new CLS_SucursalBAL();
            estructura.Add(generalSucursal.GetSucursalesBookStructure(m_AssemblyName));

            var generalSeries = new CLS_SerieBAL();
            estructura.Add(generalSeries.GetSeriesBookStructure(m_AssemblyName));

            var userSerieBAL = new Restricciones.CLS_UserSerieBAL();
            estructura.Add(userSerieBAL.GetBookStructure(m_AssemblyName));

            var userSucursalBAL = new Restricciones.CLS_UserSucursalBAL();
            estructura.Add(userSucursalBAL.GetBookStructure(m_AssemblyName));

            var fielTemporalBAL = new CLS_FielTemporal_BAL();
            estructura.Add(fielTemporalBAL.GetBookStructure(m_AssemblyName));

            // One payment-complement object contributes seven structures through GetBookStructure
            // to GetBookStructure7, appended consecutively.
            var bookStruct = new CLS_ComplementosPagosSATBAL();
            estructura.Add(bookStruct.GetBookStructure(m_AssemblyName));
            estructura.Add(bookStruct.GetBookStructure2(m_AssemblyName));
            estructura.Add(bookStruct.GetBookStructure3(m_AssemblyName));
            estructura.Add(bookStruct.GetBookStructure4(m_AssemblyName));
            estructura.Add(bookStruct.GetBookStructure5(m_AssemblyName));
            estructura.Add(bookStruct.GetBookStructure6(m_AssemblyName));
            estructura.Add(bookStruct.GetBookStructure7(m_AssemblyName));

            var resultSATBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_ResultSATProcess_BAL();
            estructura.Add(resultSATBAL.GetBookStructure(m_AssemblyName));

            var gQRCode = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_QRCodeBAL();
            estructura.Add(gQRCode.GetBookStructure(m_AssemblyName));

            // The foreign-trade complement object contributes three structures the same way.
            var gCE = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Complementos.ComercioExterior.CLS_ComercioExteriorSAT_BAL();
            estructura.Add(gCE.GetBookStructure(m_AssemblyName));
            estructura.Add(gCE.GetBookStructure2(m_AssemblyName));
            estructura.Add(gCE.GetBookStructure3(m_AssemblyName));

            var art69SATBAL = new CLS_Articulo69BAL();
            estructura.Add(art69SATBAL.GetBookStructure(m_AssemblyName));

            var art69BSATBAL = new CLS_Articulo69B_BAL();
            // ActualizacionNuevosEstatus runs before the structure is taken, so whatever it does
            // happens every time this list is built, by any caller of GetDefaultBookStruct and not
            // only during the verification run.
            art69BSATBAL.ActualizacionNuevosEstatus();
            estructura.Add(art69BSATBAL.GetBookStructure(m_AssemblyName));

            var estatusInvestigacion = new CLS_EstatusInvestigacionBAL();
            estructura.Add(estatusInvestigacion.GetBookStructure(m_AssemblyName));

            var histVerif69 = new CLS_HistorialVerificacionArticulo69BAL();
            estructura.Add(histVerif69.GetBookStructure(m_AssemblyName));

            var histEstInv69 = new CLS_HistorialEstatusInvestigacionArticulo69BAL();
            estructura.Add(histEstInv69.GetBookStructure(m_AssemblyName));

            var solicitudWSSAT = new CLS_Solicitud_BAL();
            estructura.Add(solicitudWSSAT.GetBookStructure(m_AssemblyName));

            var verificationWSSAT = new CLS_Verificacion_BAL();
            estructura.Add(verificationWSSAT.GetBookStructure(m_AssemblyName));

            var descargaSAT = new CLS_Descarga_BAL();
            estructura.Add(descargaSAT.GetBookStructure(m_AssemblyName));

            var satCfdiDiarioSAT = new CLS_SatCfdiDiario_BAL();
            estructura.Add(satCfdiDiarioSAT.GetBookStructure(m_AssemblyName));

            var erpConfig = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_ConfigERP_BAL();
            estructura.Add(erpConfig.GetBookStructure(m_AssemblyName));

            var erpConfigPagos = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagosERP_BAL();
            estructura.Add(erpConfigPagos.GetBookStructure(m_AssemblyName));

            var proovedorERP = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_SupplierERP_BAL();
            estructura.Add(proovedorERP.GetBookStructure(m_AssemblyName));

            var digitalizador = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.Digitalizador.CLS_Digitalizador_BAL();
            estructura.Add(digitalizador.GetBookStructure(m_AssemblyName));

            var maestraObs_BAL = new Guardata.Core.BusinessLayer.CLS_gMaestraObservaciones_BAL();
            estructura.Add(maestraObs_BAL.GetBookStructure(m_AssemblyName));

            var importSerie_BAL = new Guardata.Core.BusinessLayer.CLS_Conf_Import_SPBAL();
            estructura.Add(importSerie_BAL.GetBookStructure(m_AssemblyName));
            var impProd_BAL = new CLS_ImpuestoProductoBAL();
            estructura.Add(impProd_BAL.GetBookStructure(m_AssemblyName));
            var pagoConciliado_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagoConciliado_BAL();
            estructura.Add(pagoConciliado_BAL.GetBookStructure(m_AssemblyName));

            var exclusion = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_ExclusionesREP_BAL();
            estructura.Add(exclusion.GetBookStructure(m_AssemblyName));

            var proovedoresFactoraje_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_ProveedoresFactorajeERP_BAL();
            estructura.Add(proovedoresFactoraje_BAL.GetBookStructure(m_AssemblyName));

            var balanzaComprobacion_BAL = new CLS_BalanzaComprobacion_BAL();
            estructura.Add(balanzaComprobacion_BAL.GetBookStructure(m_AssemblyName));

            var catalogoCuenta_BAL = new CLS_CatalogoCuenta_BAL();
            estructura.Add(catalogoCuenta_BAL.GetBookStructure(m_AssemblyName));
            
            var erpconciliacionmanual_bal = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_ConciliacionManualREP_BAL();
            estructura.Add(erpconciliacionmanual_bal.GetBookStructure(m_AssemblyName));

            var clavesDiesel_BAL = new CLS_ClavesDiesel_BAL();
            estructura.Add(clavesDiesel_BAL.GetBookStructure(m_AssemblyName));

            var cuotaAnualDiesel_BAL = new CLS_CuotaAnualDiesel_BAL();
            estructura.Add(cuotaAnualDiesel_BAL.GetBookStructure(m_AssemblyName));

            var cuotaDiesel_BAL = new CLS_CuotaDiesel_BAL();
            estructura.Add(cuotaDiesel_BAL.GetBookStructure(m_AssemblyName));

            var formaPagoDiesel_BAL = new CLS_FormaDePagoDiesel_BAL();
            estructura.Add(formaPagoDiesel_BAL.GetBookStructure(m_AssemblyName));

            var addendaSATOrden_BAL = new CLS_AddendaNumOrden_BAL();
            estructura.Add(addendaSATOrden_BAL.GetBookStructure(m_AssemblyName));

            var valesDespensa = new CLS_ValesDeDespensa_BAL();
            estructura.Add(valesDespensa.GetBookStructure(m_AssemblyName));

            var estadoCuentaBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BussinesLayer.CLS_EstadoDeCuentaCombustibleBAL();
            estructura.Add(estadoCuentaBAL.GetBookStructure(m_AssemblyName));

            var actTerBAL = new CLS_ACuentaTerceros_BAL();
            estructura.Add(actTerBAL.GetBookStructure(m_AssemblyName));

            var fieldsImport = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_FieldsImport_BAL();
            estructura.Add(fieldsImport.GetBookStructure(m_AssemblyName));

            var cfdiTipoRelacionado_BAL = new CLS_TipoRelacionCFDI_BAL();
            estructura.Add(cfdiTipoRelacionado_BAL.GetBookStructure(m_AssemblyName));

            var cfdiUUIDRelacionado_BAL = new CLS_UUIDRelacionadoCFDI_BAL();
            estructura.Add(cfdiUUIDRelacionado_BAL.GetBookStructure(m_AssemblyName));

            var importFails = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_FailsImport_BAL("");
            estructura.Add(importFails.GetBookStructure(m_AssemblyName));

            //Complementos de impuestos locales.
            var implocal = new CLS_ImpuestosLocalesBAL();
            estructura.Add(implocal.GetBookStructure(m_AssemblyName));

            var impretencionlocal = new CLS_RetencionesLocalesBAL();
            estructura.Add(impretencionlocal.GetBookStructure(m_AssemblyName));

            var imptrasladolocal = new CLS_TrasladosLocalesBAL();
            estructura.Add(imptrasladolocal.GetBookStructure(m_AssemblyName));

            var blockDownloadBAL = new CLS_BloqueoDescargas_BAL("");
            estructura.Add(blockDownloadBAL.GetBookStructure(m_AssemblyName));

            // The list is a local built fresh on every call; nothing is cached between calls.
            return estructura;
        }

        /// <summary>
        /// Runs the whole verification inside the transactions opened by CLS_CHKConnections and
        /// returns the value of the base ExecuteAssemblyBookStructure unchanged. The steps after
        /// the base call change the database but not the returned value. If the connection object
        /// ends up with no non-null property, no step runs and 0 is returned without
        /// CloseWithCommit or CloseWithRollBack being called.
        /// </summary>
        public override int ExecuteAssemblyBookStructure()
        {
            var CHKConnections = new CLS_CHKConnections();


            // Stays 0 unless the base call runs; it is the only value this method returns.
            var modificado = 0;

            try
            {
                // Opens the connections and starts their transactions; an exception thrown here
                // goes straight to the catch block, before this call assigns
                // SqlHelper.CHKConnections.
                CHKConnections.StartConnectionsAndTransactions();
                // Reads every public property of the connection object through reflection. All is
                // true when each one is null, and also when the type has no public properties,
                // because All over an empty sequence returns true. Example: with two properties
                // both still null after StartConnectionsAndTransactions, the test is true and
                // every step in the block below is skipped.
                var all_are_null = CHKConnections.GetType().GetProperties().All(p => p.GetValue(CHKConnections) == null);
                if (!all_are_null)
                {

                    // Publishes the opened connections on the static SqlHelper.CHKConnections
                    // before any step runs; the catch block uses this same static field to decide
                    // whether to roll back.
                    SqlHelper.CHKConnections = CHKConnections;

                    // Shows the DevExpress wait form with a throwaway Form as parent. The last
                    // argument, false, keeps ShowForm from throwing when a wait form is already
                    // open, which matters because CreaIndicesATablas calls ShowForm again later in
                    // this run.
                    SplashScreenManager.ShowForm(new Form(), typeof(WaitForm1), true, true, false);

                    // This first description stays on screen while the column check, the base call
                    // and the early default-data steps run.
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Verificando estructuras...");


                    // Adds the dbCONFIG99 column before the base structure check, so it exists for
                    // the base call and every later step of this run.
                    RequiredColumns();

                    // Only this result is kept; none of the following calls update modificado.
                    modificado = base.ExecuteAssemblyBookStructure();

                    // Every step from here on runs after the base call and inside the same try, so
                    // an exception in any of them ends in the rollback of the catch block.
                    LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_QRCodeBAL.AlterTableFieldQRCode();
                    fillDefaultDataSource();

                    verifyDefaultReport();
                    // verifyDefaultSubsets runs before verifyDefaultIntegrador. The latter looks
                    // up the subset with code eSubconjuntoEmployee and reads its Id without a null
                    // check, so it depends on that subset already existing when it runs.
                    verifyDefaultSubsets();
                    verifyDefaultIntegrador();
                    verifyDefaultStoredProcedures();
                    verifyDefaultFunctions();
                    // Creates, when missing, the missing-supplier report, its read-only subset,
                    // the stored procedure that copies those suppliers into eSupplier and the
                    // button that runs it.
                    creaProcedimiento_gMaestraVSeSupplier();

                    var procesoBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_SATProcess_BAL();
                    procesoBAL.CreateTablesSATProcess();

                    // Both master tables and both log tables are altered, each time the class from
                    // this business layer first and then the matching class from the other
                    // namespace.
                    var gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                    gMaestraSAT_BAL.AltergMaestra();
                    var gMaestra_BAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
                    gMaestra_BAL.AltergMaestra();

                    var bitacoraSAT_BAL = new CLS_Bitacora_BAL();
                    bitacoraSAT_BAL.AltergBitacora();
                    var bitacora_BAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_BitacoraBAL();
                    bitacora_BAL.AltergBitacora();


                    // An earlier step can have closed the wait form, so it is shown again here.
                    // The description is then set only when the form is really visible, which
                    // avoids calling SetWaitFormDescription on a closed form.
                    if (!SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.ShowWaitForm();
                    }

                    if (SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.SetWaitFormDescription("Alterando gComprobanteENC...");
                    }

                    var comproanteSAT_BAL = new CLS_gComproanteSAT_BAL();
                    // The voucher header alter runs right before the index creation, with its own
                    // description on the wait form.
                    comproanteSAT_BAL.AltergComprobanteENC();

                    
                    // CreaIndicesATablas shows the wait form itself and closes it in its finally
                    // block, so after it returns the form may be gone; that is why the next
                    // description update checks IsSplashFormVisible again.
                    CreaIndicesATablas();

                    // Default values for the investigation-status catalog and its history are
                    // installed after the indexes and before the menu is built.
                    var estatusinvestigacion = new CLS_EstatusInvestigacionBAL();
                    estatusinvestigacion.InstallDefaultValues();

                    var historialestatusinvestigacion = new CLS_HistorialEstatusInvestigacionArticulo69BAL();
                    historialestatusinvestigacion.InstallDefaultValues();

                    if (SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.SetWaitFormDescription("Verificando el menú...");
                    }

                    // The menu step also creates or updates the initial task list through the
                    // Procesos Iniciales option and runs RepairMenu. The ribbon step that follows
                    // uses button codes that are the same strings as captions given to menu
                    // options in the menu step.
                    verifyAuditaNETMenu();

                    verifyAuditaNETRibbon();

                    // After the menu and ribbon come the background image, the permissions check,
                    // the browser-emulation registry value and the verification-field alter, all
                    // while the wait form may still be shown.
                    InstallBackgroundImage();

                    var perBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL();
                    perBAL.VerifyAuditaNetPermissions();

                    FixIEBrowserEmulator();

                    var verificationWSSAT = new CLS_Verificacion_BAL();
                    verificationWSSAT.AlterFieldsBySQL();

                    // The wait form is closed here for good. The client-configuration,
                    // mail-template, payment-field and VerifyFields steps run with no wait form,
                    // and the null check on Default also covers the case of no active splash
                    // manager.
                    if ((SplashScreenManager.Default != null) && (SplashScreenManager.Default.IsSplashFormVisible))
                    {
                        SplashScreenManager.CloseForm();
                    }

                    // This calls CreateOrUpdateInitialTaskList a second time in the same run. By
                    // then the list saved during the menu step normally already holds both items,
                    // so the second call returns its Id without saving.
                    SetMenuOptionInClientConfig();

                    var generalConfig = new CLS_GeneralConfig_BAL();
                    // UpdateFieldVisualizarResumen is called with true on every verification run.
                    generalConfig.UpdateFieldVisualizarResumen(true);

                    // The two article-69 objects each verify their mail template first, and the
                    // same two instances then get or create their article template.
                    var articulos69B = new CLS_Articulo69BAL();
                    articulos69B.VerifyMailTemplate();

                    var articulos69BLight = new CLS_Articulo69B_BAL();
                    articulos69BLight.VerifyMailTemplate();

                    articulos69B.GetOrCreateTemplateArticulo69();
                    articulos69BLight.GetOrCreateTemplateArticulo69B();


                    var erpConfigPagos = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_ExclusionesREP_BAL();
                    erpConfigPagos.AlterColumns();

                    // The alter of TipoFactor and TasaOCuota runs before the four field checks on
                    // the payment, related-document, withholding and transfer tables.
                    var complemenPagos_BAL = new CLS_ComplementosPagosSATBAL();
                    complemenPagos_BAL.AlterTipoFactorANDTasaOCuota();

                    complemenPagos_BAL.CheckFieldsPagosPagosSAT();
                    complemenPagos_BAL.CheckFieldsDoctoRelacionadoSAT();
                    complemenPagos_BAL.CheckFieldsPagosRetencionSAT();
                    complemenPagos_BAL.CheckFieldsPagosTrasladoSAT();

                    VerifyFields();

                    // The commit happens only here, after every step has returned; an exception
                    // anywhere above skips it and takes the rollback path.
                    CHKConnections.CloseWithCommit();

                }

                // Also reached when every connection property was null, in which case 0 is
                // returned.
                return modificado;
            }
            catch (Exception ex)
            {
                // The wait form is closed before the rollback so it does not stay on screen after
                // a failure.
                if ((SplashScreenManager.Default != null) && (SplashScreenManager.Default.IsSplashFormVisible))
                {
                    SplashScreenManager.CloseForm();
                }

                // The rollback is attempted only when the static SqlHelper.CHKConnections is set,
                // which this method does once the connection check passes.
                if (SqlHelper.CHKConnections != null)
                {
                    CHKConnections.CloseWithRollBack();
                }
                // Only the message survives, prefixed with the method name, and no inner exception
                // is attached. Prefixes stack: a failure in RequiredColumns reaches the caller as
                // ExecuteAssemblyBookStructure: RequiredColumns: followed by the database message.
                throw new Exception(string.Format("ExecuteAssemblyBookStructure: {0}", ex.Message));
            }
        }

        #endregion

        /// <summary>
        /// Adds BackupFrecuency to dbCONFIG99 only when sys.columns has no column of that name on
        /// that table, so running it again changes nothing. Because the new column is NOT NULL with
        /// DEFAULT(1), SQL Server fills every existing row with 1 when the column is added. The
        /// statement runs on the connection string from the global configuration, and any failure
        /// is rethrown with the RequiredColumns prefix.
        /// </summary>
        private void RequiredColumns()
        {
            try
            {
                var strQuery = "IF NOT EXISTS(SELECT 1 FROM sys.columns" +
                               " WHERE Name = N'BackupFrecuency' AND Object_ID = Object_ID(N'dbCONFIG99'))" +
                               " BEGIN ALTER TABLE[dbCONFIG99] ADD[BackupFrecuency] INT NOT NULL DEFAULT(1) END";

                SqlHelper.ExecuteNonQuery(strQuery, LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("RequiredColumns: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Verifica la creacion de los subconjuntos del estándar por default del programa.
        /// </summary>
        private void verifyDefaultSubsets()
        {
            //Bitacora
            var bitacoraBAL = new CLS_Bitacora_BAL();
            // The two log subsets are requested with different integer arguments: 0 for this
            // layer's class and 1 for the other namespace's class.
            bitacoraBAL.GetOrCreateBitacoraSubset(0);

            var bitacoraBAL2 = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_BitacoraBAL();
            bitacoraBAL2.GetOrCreateBitacoraSubset(1);

            //IProductSupplier
            var prsup = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eProductSupplier();
            prsup.GetOrCreateDefaultSubset();

            //IProduct
            var pr = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eProduct();
            pr.GetOrCreateDefaultSubset();

            //IProductTrabajador
            var prt = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eProductTrabajador();
            prt.GetOrCreateDefaultSubset();

            //ITrabajador
            var t = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eTrabajador();
            t.GetOrCreateDefaultSubset();

            //IEmployee 
            var e = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_EmployeeBAL();
            e.GetOrCreateDefaultSubset();

            //Pagos Proveedores y Pagos Cliente
            var pagosBAL = new Guardata.Core.BusinessLayer.Complementos.CLS_RecepcionPagosBAL();
            // Both payment subsets are fetched or created first, and their Ids are then used to
            // attach the visual buttons; the two calls differ only in the text Proveedores or
            // Clientes. A null subset would throw on .Id, and that exception reaches the rollback
            // in ExecuteAssemblyBookStructure.
            var pagosProveedoresSubset = pagosBAL.GetOrCreateSubsetGenericPagosProveedoresClientes(1, "Proveedores");
            var pagosClientesSubset = pagosBAL.GetOrCreateSubsetGenericPagosProveedoresClientes(1, "Clientes");
            pagosBAL.AddBotonesVisualesToSubsetPagosProveedoresClientes(pagosProveedoresSubset.Id, 1);
            pagosBAL.AddBotonesVisualesToSubsetPagosProveedoresClientes(pagosClientesSubset.Id, 1);

            // Botones de integrador
            var nominaXTrabajadorBAL = new CLS_EmployeeSAT_BAL();
            // The inner call runs first and supplies the Id of the payroll-per-worker subset that
            // receives the button.
            nominaXTrabajadorBAL.addButontoSubset(nominaXTrabajadorBAL.GetOrCreateDefaultSubsetNominaXTrabajador().Id);

            // IResultSATProcess 
            var rs = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_ResultSATProcess_BAL();
            rs.GetOrCreateDefaultSubset();

            // IProveedoresFactorajeERP 
            var pf = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_ProveedoresFactorajeERP_BAL();
            pf.GetOrCreateDefaultSubset();

            // IClaveDiesel 
            var cd = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_ClavesDiesel_BAL();

            // The four diesel objects get or create their default subsets here, and
            // verifyDefaultIntegrador makes the same four calls again. Each
            // GetOrCreateDefaultSubset therefore runs twice per verification and has to accept an
            // existing subset.
            cd.GetOrCreateDefaultSubset();

            // ICuotaAnualDiesel 
            var cad = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL();
            cad.GetOrCreateDefaultSubset();

            // ICuotaDiesel 
            var cda = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaDiesel_BAL();
            cda.GetOrCreateDefaultSubset();

            // IFormaPagoDiesel 
            var fpda = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_FormaDePagoDiesel_BAL();
            fpda.GetOrCreateDefaultSubset();
        }

        /// <summary>
        /// Verifica la creacion de los integradores de trabajadores, proveedores,
        /// y clientes.
        /// </summary>
        private void verifyDefaultIntegrador()
        {
            //IProductSupplier
            var subsetProdSupplierBAL = new CLS_Proveedores_BAL();
            // The default view is requested before createDefaultSubset, and the Id of the subset
            // it returns goes straight to addButontoSubset; the client block that follows uses the
            // same sequence.
            subsetProdSupplierBAL.getOrCreateDefaultView();
            subsetProdSupplierBAL.addButontoSubset(subsetProdSupplierBAL.createDefaultSubset().Id);

            //IProductCliente
            var clientBAL = new CLS_Clientes_BAL();
            clientBAL.getOrCreateDefaultView();
            clientBAL.addButontoSubset(clientBAL.createDefaultSubset().Id);

            //IProveedor
            var prov = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eSupplier();
            // Each of the four button calls asks the supplier component for its default integrador
            // again and passes that Id; the client block below repeats the pattern with eClient.
            // All of them run after the subsets and views above.
            subsetProdSupplierBAL.addButon2Integrador(prov.GetOrCreateDefaultIntegrador().Id);
            subsetProdSupplierBAL.addButon2IntegradorDetalle(prov.GetOrCreateDefaultIntegrador().Id);
            subsetProdSupplierBAL.addProductsSupplierButon2Integrador(prov.GetOrCreateDefaultIntegrador().Id);
            subsetProdSupplierBAL.addProductsSupplierButon2IntegradorDetalle(prov.GetOrCreateDefaultIntegrador().Id);
            //ICliente 
            var cli = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eClient();
            clientBAL.addButon2Integrador(cli.GetOrCreateDefaultIntegrador().Id);
            clientBAL.addButon2IntegradorDetalle(cli.GetOrCreateDefaultIntegrador().Id);
            clientBAL.addProductsClientButon2Integrador(cli.GetOrCreateDefaultIntegrador().Id);
            clientBAL.addProductsClientButon2IntegradorDetalle(cli.GetOrCreateDefaultIntegrador().Id);

            // ITrabajador 

            var employe_BAL = new CLS_EmployeeSAT_BAL();

            var employeeIntegrador = employe_BAL.GetOrCreateDefaultIntegrador();

            // The worker buttons are added only when an employee integrador is returned; when it
            // is null both calls are skipped. The subset is found by the code eSubconjuntoEmployee
            // and its Id is read without a null check.
            if (employeeIntegrador != null)
            {
                employe_BAL.AddButtonNominaToSubset(new CLS_SubSet().GetSubSetConfiguration("eSubconjuntoEmployee").Id);

                employe_BAL.AddButtonEmployeeToIntegrador(employeeIntegrador.Id);
            }

            // The product-client and product-supplier subsets are requested last, after both
            // integradores have their buttons.
            clientBAL.getOrCreateProductClientSubset();
            subsetProdSupplierBAL.getOrCreateProductSupplierSubset();

            // IClaveDiesel 
            var cd = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_ClavesDiesel_BAL();

            // Same four diesel subset calls as at the end of verifyDefaultSubsets, here on new
            // objects.
            cd.GetOrCreateDefaultSubset();

            // ICuotaAnualDiesel 
            var cad = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL();
            cad.GetOrCreateDefaultSubset();

            // ICuotaDiesel 
            var cda = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaDiesel_BAL();
            cda.GetOrCreateDefaultSubset();

            // IFormaPagoDiesel 
            var fpda = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_FormaDePagoDiesel_BAL();
            fpda.GetOrCreateDefaultSubset();

        }

        /// <summary>
        /// Verifica la creacion tablas y llena los datos iniciales
        /// para el catalogo del SAT.
        /// </summary>
        private void fillDefaultDataSource()
        {
            // Seeds default rows in order: origins, voucher types and both groupings, then the
            // general, paper and ERP configurations and the two diesel catalogs. The last step
            // imports the import-field definitions through ImportarCSV. Each call uses a new
            // object and takes no arguments.
            var origen_BAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gOrigen();
            origen_BAL.FillDefaulDataBase();

            var tipoComprobante_BAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gTipoComprobante();
            tipoComprobante_BAL.FillDefaulDataBase();

            var agrupacionesSAT_BAL = new CLS_AgrupacionesSAT_BAL();
            agrupacionesSAT_BAL.FillDefaulDataBase();

            var agrupaciones_BAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AgrupacionesBAL();
            agrupaciones_BAL.FillDefaulDataBase();

            var generalConfig = new CLS_GeneralConfig_BAL();
            generalConfig.FillDefaultDAtabase();

            var confPaperBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper.CLS_ConfPaper_BAL();
            confPaperBAL.FillDefaultDAtabase();

            var erpConfig = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_ConfigERP_BAL();
            erpConfig.FillDefaultDatabase();

            var clavesDiesel_BAL = new CLS_ClavesDiesel_BAL();
            clavesDiesel_BAL.FillDefaultDatabase();

            var formaPagoDiesel_BAL = new CLS_FormaDePagoDiesel_BAL();
            formaPagoDiesel_BAL.FillDefaultDatabase();

            var fieldsImport = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_FieldsImport_BAL();
            fieldsImport.ImportarCSV();
        }

        /// <summary>
        /// Builds the menu tree under a root item captioned with m_AssemblyName. Configuración
        /// holds two submenus, Operación holds Diaria and a nested bulk-download submenu, Reportes
        /// holds Pagos and Nómina, and Procesos comes last, followed by RepairMenu. Every call goes
        /// through the CreateMenuItem and CreateMenuOption helpers of this class, which return the
        /// Id of an entry already in Menus when its caption matches. Any failure is rethrown with
        /// only its message.
        /// </summary>
        private void verifyAuditaNETMenu()
        {
            try
            {
                #region Declaracion de variables

                var ConfigBAL = new CLS_MENU();
                List<CLS_MenuInfo> Menus;

                // Menus is loaded once, filtered on ParentId 0 and this program code, before
                // anything is created, and items created later in this method are not added to it.
                // So a caption used twice in one run, such as Datos de la Empresa, is compared
                // only with the list loaded here and not with the item just created.
                var FindMenusBy = new CLS_MenuInfo();
                FindMenusBy.ParentId = 0;
                FindMenusBy.ProgramCode = m_AssemblyName;

                Menus = ConfigBAL.FindBy(FindMenusBy);
                var DefaultBook_BAL = new CLS_Book();
                var subset_BAL = new CLS_SubSet();
                var bookProcess = new CLS_IntegradorConfigBAL();
                // The employee integrador config is read up front because its Id goes into the
                // parameters of the Trabajadores option; if GetEntityObject returns null, building
                // those parameters throws and the whole menu step fails.
                CLS_IntegradorConfigInfo BookProcess = bookProcess.GetEntityObject("eIntegradorEmployee");
                #endregion

                #region Crea menú Integraciones

                // Captions are matched without regard to ParentId, so a caption found in Menus
                // returns that entry's Id even when it hangs under another parent.
                int idMenuRoot = CreateMenuItem(ConfigBAL, Menus, 0, ChkAuditaNET.m_AssemblyName, "", ChkAuditaNET.m_AssemblyName); //root
                #region Crea sub-menu Configuración

                int idMenuConfiguration = CreateMenuItem(ConfigBAL, Menus, idMenuRoot, "Configuración", "", ChkAuditaNET.m_AssemblyName);
                #region Crea sub-menu Inicializacion del Sistema

                int InitSystem = CreateMenuItem(ConfigBAL, Menus, idMenuConfiguration, "Inicializa Sistema", "", ChkAuditaNET.m_AssemblyName);
                // EXE options store an executable, a parameter string and a PNG icon. The icon is
                // converted before the helper runs, so the conversion happens even when the option
                // already exists and nothing is created.
                CreateMenuOption(ConfigBAL, Menus, InitSystem, "Configuración General", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAD", CLS_Image.ConvertImageToByteArray(Properties.Resources.Configuration_Wizard, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, InitSystem, "Datos de la Empresa", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAC", CLS_Image.ConvertImageToByteArray(Properties.Resources.Company_icon2, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, InitSystem, "Catalogo de Clasificaciones SAT", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANCH", CLS_Image.ConvertImageToByteArray(Properties.Resources.content_tree_icon, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                #endregion

                #region Crea sub-menu Configuración Básica

                int ConfiguracionBasica = CreateMenuItem(ConfigBAL, Menus, idMenuConfiguration, "Configuración Básica", "", ChkAuditaNET.m_AssemblyName);
                CreateMenuOption(ConfigBAL, Menus, ConfiguracionBasica, "Datos de la Empresa", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAC", CLS_Image.ConvertImageToByteArray(Properties.Resources.Company_icon2, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, ConfiguracionBasica, "Clientes", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAM", CLS_Image.ConvertImageToByteArray(Properties.Resources.Group, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, ConfiguracionBasica, "Proveedores", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAK", CLS_Image.ConvertImageToByteArray(Properties.Resources.Group, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, ConfiguracionBasica, "Productos", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAN", CLS_Image.ConvertImageToByteArray(Properties.Resources.Order, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, ConfiguracionBasica, "Prod-Proveedores", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAÑ", CLS_Image.ConvertImageToByteArray(Properties.Resources.Order, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                // The only INTEGRADOR option: instead of an executable it stores the integrador
                // code, and its parameter string ends in the integrador Id. Example: an Id of 12
                // gives &USR &PASS 12.
                CreateMenuOption(ConfigBAL, Menus, ConfiguracionBasica, "Trabajadores", "", "INTEGRADOR", "eIntegradorEmployee", string.Format("&USR &PASS {0}", BookProcess.Id.ToString()), CLS_Image.ConvertImageToByteArray(Properties.Resources.Group, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, ConfiguracionBasica, "Per-Ded-Trabajador", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAO", CLS_Image.ConvertImageToByteArray(Properties.Resources.Order, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado

                CreateMenuOption(ConfigBAL, Menus, ConfiguracionBasica, "Configuración FIEL", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANBF", CLS_Image.ConvertImageToByteArray(Properties.Resources.Company_icon2, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado

                #endregion
                #endregion

                #region Crea sub-menu Operación

                // Operación's Id is kept in idMenuImport and becomes the parent of Diaria.
                var idMenuImport = CreateMenuItem(ConfigBAL, Menus, idMenuRoot, "Operación", "", ChkAuditaNET.m_AssemblyName);

                #region Crea sub-menu Diaria

                var idDetail = CreateMenuItem(ConfigBAL, Menus, idMenuImport, "Diaria", "", ChkAuditaNET.m_AssemblyName);
                CreateMenuOption(ConfigBAL, Menus, idDetail, "Importación de xml SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAA", CLS_Image.ConvertImageToByteArray(Properties.Resources.browser, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idDetail, "Importación <2000 SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBL", CLS_Image.ConvertImageToByteArray(Properties.Resources.Globe_Download_icon, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idDetail, "Importación de Comprobantes Empresa", "", "EXE", "Guardata.exe", "&USR &PASS GAB", CLS_Image.ConvertImageToByteArray(Properties.Resources.Globe_Download_icon, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idDetail, "Comprobantes Importados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAB", CLS_Image.ConvertImageToByteArray(Properties.Resources.Cloud, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado

                CreateMenuOption(ConfigBAL, Menus, idDetail, "Nóminas Importadas SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANFD 1", CLS_Image.ConvertImageToByteArray(Properties.Resources.Cloud, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idDetail, "Comprobantes con pagos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBR 1", CLS_Image.ConvertImageToByteArray(Properties.Resources.Cloud, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado Complementos de pago.
                CreateMenuOption(ConfigBAL, Menus, idDetail, "Auditar", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAI", CLS_Image.ConvertImageToByteArray(Properties.Resources.pic_balance, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idDetail, "Auditar Nómina", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANEJ", CLS_Image.ConvertImageToByteArray(Properties.Resources.pic_balance, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idDetail, "Bitácora", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAF", CLS_Image.ConvertImageToByteArray(Properties.Resources.Bitacora, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idDetail, "Bitácora Empresa", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAJ", CLS_Image.ConvertImageToByteArray(Properties.Resources.Bitacora, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idDetail, "Resumen de descargas", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCA", CLS_Image.ConvertImageToByteArray(Properties.Resources.Bitacora, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idDetail, "Complementos de Pagos Emitidos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBY", CLS_Image.ConvertImageToByteArray(Properties.Resources.stamp_up, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idDetail, "Complementos de Pagos Recibidos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBX", CLS_Image.ConvertImageToByteArray(Properties.Resources.stamp_up, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idDetail, "Comprobantes Cancelados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCG 1", CLS_Image.ConvertImageToByteArray(Properties.Resources.Cancelled, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idDetail, "Importación de Metadatos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCS", CLS_Image.ConvertImageToByteArray(Properties.Resources.Globe_Download_icon, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idDetail, "Verificación Cancelados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBQ", CLS_Image.ConvertImageToByteArray(Properties.Resources.Cancelled, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado

                #endregion
                #region Crea sub-menu Descarga Masiva

                // The bulk-download submenu is a child of Diaria (idDetail), not of Operación, so
                // it sits one level deeper than Diaria.
                var idMassiveWS = CreateMenuItem(ConfigBAL, Menus, idDetail, "Descarga Masiva WS", "", ChkAuditaNET.m_AssemblyName);
                CreateMenuOption(ConfigBAL, Menus, idMassiveWS, "Envio de Solicitud", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCM", CLS_Image.ConvertImageToByteArray(Properties.Resources.if_application_get_35652, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idMassiveWS, "Monitor de Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCN 1 0", CLS_Image.ConvertImageToByteArray(Properties.Resources.monitorSat, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idMassiveWS, "Descarga e Importación", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCO 1 0", CLS_Image.ConvertImageToByteArray(Properties.Resources.ImportacionDescarga, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idMassiveWS, "Descarga Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANDA 1 0 1 0", CLS_Image.ConvertImageToByteArray(Properties.Resources.DownloadSmall, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idMassiveWS, "Importación Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANDB 1 0 1 0 ", CLS_Image.ConvertImageToByteArray(Properties.Resources.Globe_Download_icon, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idMassiveWS, "Análisis de Metadatos", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCT", CLS_Image.ConvertImageToByteArray(Properties.Resources.browser, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idMassiveWS, "Fechas Analizadas", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCU", CLS_Image.ConvertImageToByteArray(Properties.Resources.Tablita, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idMassiveWS, "Historial de Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCQ", CLS_Image.ConvertImageToByteArray(Properties.Resources.HistoricalDownload, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idMassiveWS, "Paquetes Descargados", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCV", CLS_Image.ConvertImageToByteArray(Properties.Resources.Globe_Download_icon, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idMassiveWS, "Monitor Multiempresa", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCZ 1 0", CLS_Image.ConvertImageToByteArray(Properties.Resources.Multiempresa3, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idMassiveWS, "Analisis Metadatos vs Descargados", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANDJ", CLS_Image.ConvertImageToByteArray(Properties.Resources.DownloadSmall, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado

                #endregion
                #endregion

                #region Crea sub-menu Reportes

                var idMenuReport = CreateMenuItem(ConfigBAL, Menus, idMenuRoot, "Reportes", "", ChkAuditaNET.m_AssemblyName);
                CreateMenuOption(ConfigBAL, Menus, idMenuReport, "Resumen Anual SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAG", CLS_Image.ConvertImageToByteArray(Properties.Resources.Chart, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idMenuReport, "Reporte Anual Cliente/Proveedor SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAR", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idMenuReport, "Reporte Clientes 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAS", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idMenuReport, "Reporte Proveedores 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAT", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idMenuReport, "Reporte Ventas Anual", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAU", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idMenuReport, "Reporte Compras Anual", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAV", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idMenuReport, "Reporte Ingresos vs. Egresos", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAW", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idMenuReport, "Reporte Ventas por Producto 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAX", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idMenuReport, "Reporte Compras por Producto 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAY", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idMenuReport, "Reporte Anual de Productos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBB", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                // Pagos and Nómina are submenus of Reportes; the options after them, from Reporte
                // Comprobantes SAT on, are added to Reportes itself again.
                var idMenuReportPayment = CreateMenuItem(ConfigBAL, Menus, idMenuReport, "Pagos", "", ChkAuditaNET.m_AssemblyName);
                CreateMenuOption(ConfigBAL, Menus, idMenuReportPayment, "Resumen Anual de Pagos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBS 1", CLS_Image.ConvertImageToByteArray(Properties.Resources.Chart, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado

                var idMenuReportNomina = CreateMenuItem(ConfigBAL, Menus, idMenuReport, "Nómina", "", ChkAuditaNET.m_AssemblyName);
                CreateMenuOption(ConfigBAL, Menus, idMenuReportNomina, "Recibos de Nóminas Duplicados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBV", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idMenuReportNomina, "Recibos de Nóminas Excel SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBW", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idMenuReportNomina, "Recibos de Nóminas Importadas SAT", "Busqueda por Fecha de Pago", "EXE", m_DefaultGuardataExe, "&USR &PASS ANEW", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado

                CreateMenuOption(ConfigBAL, Menus, idMenuReport, "Reporte Comprobantes SAT", "", "EXE", "Guardata.exe", "&USR &PASS GBE 1", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                CreateMenuOption(ConfigBAL, Menus, idMenuReport, "Reporte Empresa vs SAT Anual", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCX", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado

                // Uses the int overload, so the report Id from GetOrCreateReportedevoluciónIVASAT
                // becomes the option target. That report method runs on every verification, also
                // when the option already exists; verifyDefaultReport calls it as well, earlier in
                // the run.
                CreateMenuOption(ConfigBAL, Menus, idMenuReport, "Reporte Devolución IVA SAT", "", "REPORTE", CLS_Reports_BAL.GetOrCreateReportedevoluciónIVASAT(), CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", ChkAuditaNET.m_AssemblyName);//Migrado
                #endregion
                #region Crea sub-menu Procesos

                var iMenuProcess = CreateMenuItem(ConfigBAL, Menus, idMenuRoot, "Procesos", "", ChkAuditaNET.m_AssemblyName);
                // Verificación de tablas is created with a null icon, as is Procesos Iniciales.
                CreateMenuOption(ConfigBAL, Menus, iMenuProcess, "Verificación de tablas", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAE", null, "", ChkAuditaNET.m_AssemblyName);//Migrado
                // CreateOrUpdateInitialTaskList is evaluated as an argument, so the task list is
                // created or updated on each run even when the Procesos Iniciales option already
                // exists; the returned list Id becomes the option target.
                CreateMenuOption(ConfigBAL, Menus, iMenuProcess, "Procesos Iniciales", "", "LISTA", CreateOrUpdateInitialTaskList(), null, "", ChkAuditaNET.m_AssemblyName);//Migrado
                RepairMenu();//Se hace para reparar el menú de la version anterior.
                #endregion
                #endregion
            }
            catch (Exception e)
            {
                // Only the message is kept, with no method prefix, so callers see the original
                // text.
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        ///Reparar una opción incorrecta en la estructura anterior del menú
        /// </summary>
        private void RepairMenu()
        {
            // Rewrites dbDBFILE01 rows whose PARAM01 still holds the old parameter string, giving
            // them the parameters and file used by the Nóminas Importadas SAT option. Rewritten
            // rows no longer match the WHERE clause, so later runs change nothing. The filter uses
            // a program code literal whose casing differs from m_AssemblyName, so which rows match
            // depends on the collation of ProgramCode, and the file name is a literal rather than
            // m_DefaultGuardataExe.
            try
            {
                StringBuilder queryFix = new StringBuilder();
                queryFix.AppendLine(@"update dbDBFILE01 set PARAM01='&USR &PASS ANFD 1', ARCHIVO01='AuditaNET.exe' where PARAM01='&USR &PASS GAW 1' and ProgramCode='Auditanet'");
                SqlHelper.ExecuteNonQuery(queryFix.ToString(), LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString);
            }
            catch (Exception ex)
            {
                // The failure is rethrown with the RepairMenu prefix, which ends up after the
                // ExecuteAssemblyBookStructure prefix.
                throw new Exception(string.Format("RepairMenu: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Runs only when the configured license serial differs from the literal in the condition;
        /// otherwise the ribbon is left untouched. It gets or adds the program's page, fixes the
        /// program code of its groups and removes the obsolete Básico and Configuración groups,
        /// then adds six groups at positions 0 to 5. Each group gets RibbonAddItems and then
        /// RibbonRemoveMissingItems with the same list, and RibbonRemoveEmptyGroups runs last.
        /// </summary>
        private void verifyAuditaNETRibbon()
        {
            int pageId;
            int groupId;
            List<string> buttonCodes;

            var ribbonConfigurationBAL = new CLS_RibbonConfiguration();

            try
            {
                #region Verifica Menú del Ribbon

                if (LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseSerial != "XXXX-XXXX-XXX0-0000")
                {
                    // RibbonAddPage receives m_AssemblyName both as page name and as program code,
                    // and the page Id it returns is used by every later call.
                    pageId = ribbonConfigurationBAL.RibbonAddPage(ChkAuditaNET.m_AssemblyName, ChkAuditaNET.m_AssemblyName);
                    ribbonConfigurationBAL.RibbonFixGroupProgramCode(pageId, ChkAuditaNET.m_AssemblyName);
                    ribbonConfigurationBAL.RibbonCleanObsoleteGroup(pageId, "Básico", ChkAuditaNET.m_AssemblyName);
                    ribbonConfigurationBAL.RibbonCleanObsoleteGroup(pageId, "Configuración", ChkAuditaNET.m_AssemblyName);

                    // The button codes are exact menu captions from verifyAuditaNETMenu, for
                    // example Importación <2000 SAT and Analisis Metadatos vs Descargados, so
                    // renaming a menu caption needs the same change here.
                    groupId = ribbonConfigurationBAL.RibbonAddGroup(pageId, 0, "Importación", ChkAuditaNET.m_AssemblyName);
                    buttonCodes = new List<string>();
                    buttonCodes.Add("Importación <2000 SAT");
                    buttonCodes.Add("Envio de Solicitud");
                    buttonCodes.Add("Analisis Metadatos vs Descargados");
                    ribbonConfigurationBAL.RibbonAddItems(groupId, buttonCodes, ChkAuditaNET.m_AssemblyName);
                    ribbonConfigurationBAL.RibbonRemoveMissingItems(groupId, buttonCodes);

                    groupId = ribbonConfigurationBAL.RibbonAddGroup(pageId, 1, "Consultas", ChkAuditaNET.m_AssemblyName);
                    buttonCodes = new List<string>();
                    buttonCodes.Add("Comprobantes Importados SAT");
                    buttonCodes.Add("Historial de Solicitudes");
                    buttonCodes.Add("Auditar");
                    ribbonConfigurationBAL.RibbonAddItems(groupId, buttonCodes, ChkAuditaNET.m_AssemblyName);
                    ribbonConfigurationBAL.RibbonRemoveMissingItems(groupId, buttonCodes);

                    groupId = ribbonConfigurationBAL.RibbonAddGroup(pageId, 2, "Reportes", ChkAuditaNET.m_AssemblyName);
                    buttonCodes = new List<string>();
                    buttonCodes.Add("Resumen Anual SAT");
                    ribbonConfigurationBAL.RibbonAddItems(groupId, buttonCodes, ChkAuditaNET.m_AssemblyName);
                    ribbonConfigurationBAL.RibbonRemoveMissingItems(groupId, buttonCodes);

                    groupId = ribbonConfigurationBAL.RibbonAddGroup(pageId, 3, "Pagos", ChkAuditaNET.m_AssemblyName);
                    buttonCodes = new List<string>();
                    buttonCodes.Add("Comprobantes con pagos SAT");
                    buttonCodes.Add("Resumen Anual de Pagos SAT");
                    ribbonConfigurationBAL.RibbonAddItems(groupId, buttonCodes, ChkAuditaNET.m_AssemblyName);
                    ribbonConfigurationBAL.RibbonRemoveMissingItems(groupId, buttonCodes);

                    groupId = ribbonConfigurationBAL.RibbonAddGroup(pageId, 4, "Nómina", ChkAuditaNET.m_AssemblyName);
                    buttonCodes = new List<string>();
                    buttonCodes.Add("Nóminas Importadas SAT");
                    ribbonConfigurationBAL.RibbonAddItems(groupId, buttonCodes, ChkAuditaNET.m_AssemblyName);
                    ribbonConfigurationBAL.RibbonRemoveMissingItems(groupId, buttonCodes);

                    groupId = ribbonConfigurationBAL.RibbonAddGroup(pageId, 5, "Catálogos", ChkAuditaNET.m_AssemblyName);
                    buttonCodes = new List<string>();
                    buttonCodes.Add("Clientes");
                    buttonCodes.Add("Proveedores");
                    buttonCodes.Add("Trabajadores");
                    ribbonConfigurationBAL.RibbonAddItems(groupId, buttonCodes, ChkAuditaNET.m_AssemblyName);
                    ribbonConfigurationBAL.RibbonRemoveMissingItems(groupId, buttonCodes);

                    ribbonConfigurationBAL.RibbonRemoveEmptyGroups(pageId);
                }

                #endregion
            }
            catch (Exception e)
            {
                // As in the menu step, only the message is rethrown.
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Writes the embedded background PNG under a fixed file name in the current working
        /// directory only when that file is absent, so an existing file is never overwritten. It
        /// then installs the path in the client configuration if the file now exists.
        /// Environment.CurrentDirectory is the process working directory, which need not be the
        /// executable's folder. Every path through the method returns true.
        /// </summary>
        private bool InstallBackgroundImage()
        {
            string file = "auditanetBackground.png";
            string path = System.IO.Path.Combine(Environment.CurrentDirectory, file);

            if (!File.Exists(path))
            {
                byte[] bytesLogo =
                    CLS_Image.ConvertImageToByteArray(Properties.Resources.auditanetBackground,
                        System.Drawing.Imaging.ImageFormat.Png);

                PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(path, bytesLogo);
            }

            if (File.Exists(path))
            {
                var clienteBAL = new CLS_ClientConfiguration();
                clienteBAL.InstallBackgroundImage(path);
            }

            return true;
        }

        /// <summary>
        /// Verifica la existencia de reportes adicionales default.
        /// </summary>
        private void verifyDefaultReport()
        {
            // Default print formats come first, for both voucher classes and then both receipt
            // classes.
            CLS_gComproanteSAT_BAL comprotanceBAL = new CLS_gComproanteSAT_BAL();
            comprotanceBAL.GetOrCreateDefaultFormatPrint();

            var comprotanceBAL2 = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gComprobanteBAL();
            comprotanceBAL2.GetOrCreateDefaultFormatPrint();

            CLS_ReciboSAT_BAL reciboSATBAL = new CLS_ReciboSAT_BAL();
            reciboSATBAL.GetOrCreateDefaultFormatPrint();
            var reciboBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_ReciboBAL();
            reciboBAL.GetOrCreateDefaultFormatPrint();

            #region reportes

            // One CLS_Reports_BAL instance creates the general reports in the order given by the
            // comments below, and every result is discarded.
            var report_BAL = new CLS_Reports_BAL();

            //REPORTE DE PRODUCTOS
            report_BAL.getOrCreateReportProducts();

            //CUBO DE PRODUCTOS
            report_BAL.CreateProductsCube();

            //REPORTE RESUMEN MENSUAL
            report_BAL.GetOrCreateResumenMensual();

            //REPORTE RESUMEN ANUAL
            report_BAL.GetOrCreateResumenAnual();

            //reporte de resumen anual pagos
            report_BAL.GetOrCreateResumenAnualPagos();

            //reporte de resumen anual pagos
            report_BAL.GetOrCreateResumenAnualPagos2();

            //REPORTE DE AUDITORIA
            report_BAL.GetOrCreateReporteAuditoria();
            // The client and supplier comparison reports follow the audit report.
            report_BAL.getOrCreateReportComparativoClient();
            report_BAL.getOrCreateReportComparativoSupplier();

            //REPORTE PARA ACTUALIZAR EL CAMPO PAYMENTDOCUMENTID
            report_BAL.GetOrCreateUpdatePaymentId();

            //REPORTE DE AUDITORIA XML XML
            report_BAL.GetOrCreateReporteAuditoria2();

            //REPORTE RESUMEN MENSUAL CANCELADOS
            report_BAL.GetOrCreateResumenMensualCancelados();

            // This master-table object is created here and reused by all the dynamic reports
            // below.
            var gmaestra_BAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
            gmaestra_BAL.GetOrCreateGetGenericPayments(1);

            #region Reportes con los names y SPs dinámicos.

            // The six field-name objects are built once and shared by every dynamic report call
            // below, each call taking only the sets it needs; a report that needs another field
            // set needs a new object here.
            var gMaestraFields = new CLS_gMaestraSATFieldNames();
            var gComprobanteFields = new CLS_gComprobanteSATFieldNames();
            var gComprobanteDetalleFields = new CLS_gComprobanteDetalleSATFieldNames();
            var gReciboFields = new CLS_RecbioSATFieldNames();
            var pagoFields = new CLS_PagoSATFieldsName();
            var doctoRelFields = new CLS_DoctoRelacionadoSATFieldsName();

            //Recibos Duplicados
            gmaestra_BAL.GetOrCreateGetGenericRecibosDuplicados(1, gMaestraFields, gComprobanteFields, gReciboFields);

            //Nominas Excel
            gmaestra_BAL.GetOrCreateGetGenericGetNominaExcel(1, gMaestraFields, gComprobanteFields, gReciboFields);

            //Visual Reporte de Pagos para Proveedores
            gmaestra_BAL.GetOrCreateGenericPagosProveedoresClientes(1, "Proveedores", gMaestraFields, pagoFields, doctoRelFields);

            //Visual Reporte de Pagos para Clientes
            gmaestra_BAL.GetOrCreateGenericPagosProveedoresClientes(1, "Clientes", gMaestraFields, pagoFields, doctoRelFields);

            //GenericComprobantes
            gmaestra_BAL.GerCreateGenericComprobantes(1, gMaestraFields, gComprobanteFields);

            //REPORTE DE AUDITORIA
            report_BAL.GetOrCreateReporteAuditoria3();

            //Reporte de Facturas con detalle

            gmaestra_BAL.GetOrCreateGetReporteFacturasDetallado(1, gMaestraFields, gComprobanteFields,
                gComprobanteDetalleFields);

            //Reporte de Facturas con información resummida
            gmaestra_BAL.GetOrCreateGetReporteFacturasResumen(1, gMaestraFields, gComprobanteFields);

            //ReporteGetVentasCliente_100
            gmaestra_BAL.GetOrCreateGetReporteGetVentasCliente_100(1, gMaestraFields, gComprobanteFields);

            //ReporteGetComprasProveedor_100
            gmaestra_BAL.GetOrCreateGetReporteGetComprasProveedor_100(1, gMaestraFields, gComprobanteFields);

            //RepoteGetComprasProducto_100
            gmaestra_BAL.GetOrCreateGetReporteGetComprasProducto_100(1, gMaestraFields, gComprobanteFields, gComprobanteDetalleFields);

            //RepoteGetVentasProducto_100
            gmaestra_BAL.GetOrCreateGetReporteGetVentasProducto_100(1, gMaestraFields);

            //Reporte de Facturas Duplicadas
            gmaestra_BAL.GetOrCreateGetReporteGetFacturasDuplicadas(1, gMaestraFields);

            //Reporte de Ventas Anual GetReporteVentasAnualGeneric
            gmaestra_BAL.GetOrCreateGetReporteVentasAnualGeneric(1, gMaestraFields, gComprobanteFields);

            //Reporte de Compras Anual GetReporteComprasAnualGeneric
            gmaestra_BAL.GetOrCreateGetReporteComprasAnualGeneric(1, gMaestraFields, gComprobanteFields);

            //ReportVentasCliente8020Generic -tablas
            gmaestra_BAL.GetOrCreateReportVentasCliente8020Generic(1, gMaestraFields);

            //ReportComprasProveedores8020Generic
            gmaestra_BAL.GetOrCreateReportComprasProveedores8020Generic(1, gMaestraFields, gComprobanteFields);

            //ReportComprasProductos8020Generic
            gmaestra_BAL.GetOrCreateReportComprasProductos8020Generic(1, gMaestraFields, gComprobanteFields, gComprobanteDetalleFields);

            //ReportIngresosVsEgresosGeneric
            gmaestra_BAL.GetOrCreateReportIngresosVsEgresosGeneric(1);

            //ReportVentasProductos8020Generic
            gmaestra_BAL.GetOrCreateReportVentasProducto8020Generic(1, gMaestraFields, gComprobanteDetalleFields);

            //ReportProductsAnual2Generic
            gmaestra_BAL.GetOrCreateReportProductsAnual2Generic(1, gMaestraFields, gComprobanteFields, gComprobanteDetalleFields);

            //Reporte cubo
            gmaestra_BAL.GetCreateClientSupplierCube(1, gMaestraFields);

            //DashBoard DE EMPRESA VS SAT ANUAL
            gmaestra_BAL.GetOrCreateReportDashBoardEmpresasVsSATAnual();

            // GenericFacturasPagosProveedoresClientes
            gmaestra_BAL.GetOrCreateGenericFacturasPagosProveedoresClientes(1, "Proveedores", gMaestraFields, pagoFields, doctoRelFields);

            // GenericFacturasPagosProveedoresClientes
            gmaestra_BAL.GetOrCreateGenericFacturasPagosProveedoresClientes(1, "Clientes", gMaestraFields, pagoFields, doctoRelFields);

            #endregion

            //Reporte XML XML
            report_BAL.GetOrCreateReporteAuditoriaFenreVik();

            //Reporte comprobantes Importados detallado
            report_BAL.GetOrCreateReporteComprobantesDetalladoSAT();

            //Reporte XML XML de nómina
            report_BAL.GetOrCreateReporteAuditoriaNomina();

            //Reporte XML XML con impuestos
            report_BAL.GetOrCreateReporteAuditoriaConImpuestos();

            // The imported-payroll report comes from reciboSATBAL, the receipt object created at
            // the start of this method for its print format.
            reciboSATBAL.GetOrCreateReportReporteNominasImportadasSAT();
            #endregion

            #region Reportes PAGOS Conciliación

            // Four ERP payment reconciliation reports come from one CLS_PagoConciliado_BAL
            // instance.
            var con_bal = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagoConciliado_BAL();
            con_bal.GetOrCreateReportPagosERPConciliados();
            con_bal.GetOrCreateReportPagosERPNoEmitidos();
            con_bal.GetOrCreateReportPagosERPEstatusRFC();
            con_bal.GetOrCreateReportFacturasERPNoEmitidosComplementarios();
            #endregion
            #region Reporte Cálculo Diesel

            // Daily and annual diesel calculation reports are created from separate objects.
            var diaria_bal = new CLS_CuotaDiesel_BAL();

            var anual_bal = new CLS_CuotaAnualDiesel_BAL();

            diaria_bal.GetOrCreateReportCalculoDiesel();

            anual_bal.GetOrCreateReportCalculoDieselAnual();

            #endregion

            #region Devolución IVA
            // The same static call also runs later, in the menu step, so this report is requested
            // twice per verification.
            CLS_Reports_BAL.GetOrCreateReportedevoluciónIVASAT();
            #endregion
            #region Contabilidad electrónica

            // Electronic accounting: the account catalog report first, then the trial balance
            // report.
            var catalogo_bal = new CLS_CatalogoCuenta_BAL();
            catalogo_bal.GetOrCreateReportCatalogoCuenta();
            var balanza_bal = new CLS_BalanzaComprobacion_BAL();
            balanza_bal.GetOrCreateReportBalanzaComprobacion();
            #endregion
        }

        private void verifyDashboards()
        {
            var dashboard_bal = new CLS_DashboardDefaultBAL();

            var cd_bal = new CLS_CuotaAnualDiesel_BAL();

        }

        /// <summary>
        /// Verifica la existencia de procedimientos almacenados por default.
        /// </summary>
        private void verifyDefaultStoredProcedures()
        {
            // Stored procedures are verified in a fixed order: both receipt classes, the general
            // report procedures, the ERP payment procedures, the reconciliation procedures and
            // finally the master-table procedure.
            CLS_ReciboSAT_BAL reciboSAT_BAL = new CLS_ReciboSAT_BAL();
            reciboSAT_BAL.VerifyDefaultStored();

            var recibo_BAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_ReciboBAL();
            recibo_BAL.VerifyDefaultStored();

            var report_BAL = new CLS_Reports_BAL();
            report_BAL.VerifyDefaultProcedures();

            // One CLS_PagosERP_BAL instance handles its default procedures and the six specific
            // ones that follow, starting with the comparison procedure.
            var erpPago = new CLS_PagosERP_BAL();
            erpPago.VerifyDefaultStored();

            erpPago.VerifyStoredProcedureComparativa();

            //reporte de facturas no emitidas
            erpPago.VerifyStoredProcedurePagosSAT();

            //excepcion-0000021
            erpPago.VerifyStoredProcedurePagosERPNoEmitidos();
            //excepcion nomina -000021_1
            erpPago.VerifyStoredProcedureFacturasNoEmitidosComplementarios();

            //excepcion-0000028
            erpPago.VerifyStoredProcedureResumidoAnualPagos();

            //excepcion-000043
            erpPago.VerifyStoredProcedureERPPagosEjecutivo();

            #region STORED CONC
            // The reconciliation object verifies the full and the partial-payment procedures
            // before its own default set.
            var padoConBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagoConciliado_BAL();
            //excepcion-0000023
            padoConBAL.VerifyStoredProcedureConciliacionPagosSAT();

            padoConBAL.VerifyStoredProcedureConciliacionPagosParcialidadSAT();
            padoConBAL.verifyDefaultStoredProcedures();
            #endregion
            //Procedimiento almacenado que cuando hay Comprobantes en gMaestraSAT y no hay en las tablas de Minetra realiza el update.

            CLS_gMaestraSAT_BAL gMaestraBAL = new CLS_gMaestraSAT_BAL();
            // This procedure updates records when vouchers exist in gMaestraSAT but not in the
            // Minetra tables.
            gMaestraBAL.VerifyStoredProcedureComprobantesSAT();

        }

        /// <summary>
        /// Verifica la existencia de funciones por default.
        /// </summary>
        private void verifyDefaultFunctions()
        {
            //Funciones para los recibos de pago SAT
            var recibo_BAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_ReciboBAL();
            // Functions are verified for the receipt class and then for the master-table class,
            // both taken from the other namespace.
            recibo_BAL.VerifyDefaultFunctions();

            //Funciones para los comprobantes SAT
            var gMaestra_BAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
            gMaestra_BAL.VerifyDefaultFunctions();
        }

        /// <summary>
        /// Modifica el campo NUM_DOC en la tabla gMaestraSAT para por si
        /// se tiene que ejecutar un SQL con ese campo.
        /// </summary>
        private void AltergMaestraSATNUM_DOCs()
        {
            // Runs the script_gMaestraSAT_NUM_DOCs resource as a query on the book connection
            // string, passing 3600 as the timeout argument of ExecuteDatatable.
            try
            {
                SqlHelper.ExecuteDatatable(Properties.Resources.script_gMaestraSAT_NUM_DOCs, LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK, 3600);
            }
            catch
            {

            }
        }

        /// <summary>
        /// Modifica los valores del navegador embebido para que lo interprete
        /// en su ulima versión disponible.
        /// </summary>
        /// <returns></returns>
        private bool FixIEBrowserEmulator()
        {
            // Opens the FEATURE_BROWSER_EMULATION key under HKEY_CURRENT_USER for writing and
            // creates it when OpenSubKey returns null, so only the current user's hive is changed.
            // The value is a DWORD named after GetAssemblyName plus .exe, and the string argument
            // is converted to a number because the kind is DWord. The key is closed after writing,
            // and the method always returns true.
            var regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(@"SOFTWARE\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION", true);

            if (regKey == null)
            {
                regKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@"SOFTWARE\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION");
            }

            regKey.SetValue(GetAssemblyName() + ".exe", "9000", Microsoft.Win32.RegistryValueKind.DWord);
            regKey.Close();
            return true;
        }

        /// <summary>
        /// Crea los indices en las tablas necesarias para optimizar tiempos de respuesta.
        /// </summary>
        private void CreaIndicesATablas()
        {
            // Shows its own wait form, tolerating one already open, and creates the indexes: two
            // voucher indexes, two receipt indexes, four master-table indexes and the product
            // index. Each description update checks both that Default exists and that the form is
            // visible. The finally block closes the wait form whether or not an index step failed,
            // so the caller's form is closed too.
            try
            {
                SplashScreenManager.ShowForm(new Form(), typeof(WaitForm1), true, true, false);
                if (SplashScreenManager.Default != null)
                {
                    if (!SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.ShowWaitForm();
                    }

                    SplashScreenManager.Default.SetWaitFormDescription("Creando los índices para las tablas...");
                }

                var gComprobanteSAT_BAL = new CLS_gComproanteSAT_BAL();
                gComprobanteSAT_BAL.CreateIdgMaestraIndex();

                if (SplashScreenManager.Default != null)
                {
                    if (SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.SetWaitFormDescription("Creando indice relacion NC...");
                    }
                }
                
                // The related-CFDI index is announced on the wait form before it runs, like the
                // later indexes.
                gComprobanteSAT_BAL.CreateIndexComprobanteCFDIRelacionado();

                var gReciboSAT_BAL = new CLS_ReciboSAT_BAL();
                gReciboSAT_BAL.CreateIdComprobanteIndex();
                gReciboSAT_BAL.CreateClaveNominaIndex();

                var gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                var gProduct_BAL = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL();

                gMaestraSAT_BAL.CreateAnioMesOrigenIndex();

                if (SplashScreenManager.Default != null)
                {
                    if (SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Resumen Anual...");
                    }
                }

                gMaestraSAT_BAL.CreateResumenAnualIndex();

                if (SplashScreenManager.Default != null)
                {
                    if (SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Comprobantes Importados...");
                    }
                }

                gMaestraSAT_BAL.CreateComprobantesImportadosIndex();

                if (SplashScreenManager.Default != null)
                {
                    if (SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Comprobantes Con Pago...");
                    }
                }

                gMaestraSAT_BAL.CreateComprobantesConPagoIndex();

                if (SplashScreenManager.Default != null)
                {
                    if (SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Productos...");
                    }
                }

                // The product index is the only call here that gets an explicit connection string,
                // the book connection.
                gProduct_BAL.CreateIndexProductosNUM_DOCAndClave(LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK);
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                if (SplashScreenManager.Default != null)
                {
                    if (SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.CloseWaitForm();
                    }
                }
            }
        }
        /// <summary>
        /// Field checks for voucher details, the foreign-trade complement and payment fields, each
        /// on a new object; this runs last, just before the commit.
        /// </summary>
        private void VerifyFields()
        {
            new CLS_gComproanteSAT_BAL().VerifyDetailFields();
            new Complementos.ComercioExterior.CLS_ComercioExteriorSAT_BAL().VerifyFieldsComercioExterior();

            new CLS_ComplementosPagosSATBAL().AlterFieldsPagos();
        }
        /// <summary>
        /// Finds the task list with code InitialProcesses or starts a new one, refreshes its code,
        /// name, description and silent mode, and ensures two items. Those are the option currently
        /// set in the client configuration, when there is one, and a fixed EXE item for
        /// m_DefaultGuardataExe. The list is saved only when it has no positive Id or an item was
        /// added; otherwise its existing Id is returned.
        /// </summary>
        private int CreateOrUpdateInitialTaskList()
        {
            try
            {
                //Primero verifica que tenga el código asignado
                var taskListBal = new CLS_TaskList();
                var taskListInfoSearch = new CLS_TaskListInfo();
                taskListInfoSearch.Code = "InitialProcesses";

                List<CLS_TaskListInfo> taskLists = taskListBal.FindBy(taskListInfoSearch);
                if (taskLists != null && taskLists.Count > 0)
                {
                    // With a match the list is reloaded by Id, so ListDetail holds the stored
                    // items; without a match the object made above is kept, and the final test
                    // saves it unless its Id is already positive.
                    taskListBal = new CLS_TaskList(taskLists[0].Id);
                }

                if (taskListBal.ListDetail == null)
                {
                    taskListBal.ListDetail = new List<CLS_TaskItemInfo>();
                }
                // These four properties are overwritten on every call but do not set changed. So a
                // new name or description text reaches the database only on a call that also adds
                // an item or saves a list without a positive Id.
                taskListBal.Code = taskListInfoSearch.Code;
                taskListBal.Name = "Procesos Iniciales";
                taskListBal.Description = "Lista de procesos que serán ejecutados al inicializar Minetra.";
                taskListBal.IsSilenceMode = true;
                bool changed = false;

                var userBal = new CLS_ClientConfiguration();
                var optionTypeOrigin = userBal.GetOptionType();
                var optionType = new CLS_OptionType();
                int optionTypeIdEXE = optionType.GetId("EXE");


                // Only a positive option Id from the client configuration becomes an item. For EXE
                // options the item takes Parameters and FileFullPath; for any other type it takes
                // LongDescription and ShortDescription.
                if (optionTypeOrigin > 0)
                {
                    //MENU CONFIG
                    CLS_TaskItemInfo taskItemInfo = new CLS_TaskItemInfo();
                    // GetMenuOption gets the option Id from the client configuration; a null
                    // result makes the next lines throw, and the error is reported with the method
                    // prefix.
                    var optionPrev = new CLS_MENU_FILE();
                    CLS_MenuOptionInfo optionInfoMenu = optionPrev.GetMenuOption(optionTypeOrigin);

                    taskItemInfo = new CLS_TaskItemInfo();
                    taskItemInfo.ItemTypeId = optionInfoMenu.ItemType;
                    taskItemInfo.ItemParam = taskItemInfo.ItemTypeId == optionTypeIdEXE ? optionInfoMenu.Parameters : optionInfoMenu.LongDescription;
                    taskItemInfo.ItemDescription = taskItemInfo.ItemTypeId == optionTypeIdEXE ? optionInfoMenu.FileFullPath : optionInfoMenu.ShortDescription;
                    int optionTypeIdLISTA = optionType.GetId("LISTA");

                    // The configured option is added only when its description differs from the
                    // list name, its parameter differs from the list Id and its type is not LISTA.
                    // Failing any one test skips it, so the list never gets an item pointing back
                    // at itself. Example: an option of type LISTA short-described Procesos
                    // Iniciales fails two tests and is skipped. The Trim calls throw if either
                    // text is null.
                    if (taskItemInfo.ItemDescription.Trim() != taskListBal.Name.Trim() && taskItemInfo.ItemParam.Trim() != taskListBal.Id.ToString() &&
                        taskItemInfo.ItemTypeId != optionTypeIdLISTA)
                    {
                        // An item equal to a stored one in type, parameter and description is not
                        // added twice.
                        if (taskListBal.ListDetail.Find(x => x.ItemTypeId == taskItemInfo.ItemTypeId && x.ItemParam == taskItemInfo.ItemParam && x.ItemDescription == taskItemInfo.ItemDescription) == null)
                        {
                            taskListBal.ListDetail.Add(taskItemInfo);
                            changed = true;
                        }
                    }
                }
                //GUARDATA
                var taskItemInfoLast = new CLS_TaskItemInfo();
                taskItemInfoLast.ItemTypeId = optionTypeIdEXE;
                taskItemInfoLast.ItemParam = "&USR &PASS ANDE 1";
                taskItemInfoLast.ItemDescription = m_DefaultGuardataExe;

                if (taskListBal.ListDetail.Find(x => x.ItemTypeId == taskItemInfoLast.ItemTypeId && x.ItemParam == taskItemInfoLast.ItemParam && x.ItemDescription == taskItemInfoLast.ItemDescription) == null)
                {
                    taskListBal.ListDetail.Add(taskItemInfoLast);
                    changed = true;
                }

                // Returns the stored Id when the list already has a positive Id and nothing was
                // added; otherwise returns whatever SaveTaskList returns. Example: on the first
                // run the Id is not yet positive, so the list is saved; a later run with both
                // items present and Id 7 returns 7 without saving.
                return taskListBal.Id > 0 && !changed ? taskListBal.Id : taskListBal.SaveTaskList();
            }
            catch (Exception ex)
            {
                // Failures carry the CreateOrUpdateInitialTaskList prefix, which then stacks under
                // the prefix of the calling step.
                throw new Exception(string.Format("CreateOrUpdateInitialTaskList: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Points the client configuration at the menu option that runs the initial task list. It
        /// searches with the LISTA type, the short description Procesos Iniciales and the list Id
        /// as long description. When a match is found it saves the configuration only if
        /// OptionTypeId differs from the match's MenuId; with no match nothing changes.
        /// </summary>
        private void SetMenuOptionInClientConfig()
        {
            try
            {
                // LISTA is the option type string used for the Procesos Iniciales option in the
                // menu step.
                var optionType = new CLS_OptionType();
                int optionTypeIdLISTA = optionType.GetId("LISTA");

                var premAudoBAL = new CLS_MENU_FILE();
                CLS_MenuOptionInfo optionInfo = new CLS_MenuOptionInfo()
                {
                    ItemType = optionTypeIdLISTA,
                    ShortDescription = "Procesos Iniciales",
                    LongDescription = CreateOrUpdateInitialTaskList().ToString()
                };

                List<CLS_MenuOptionInfo> menuOption = new List<CLS_MenuOptionInfo>();
                menuOption = premAudoBAL.FindBy(optionInfo, false);
                var userBal = new CLS_ClientConfiguration();
                var config = userBal.GetConfig();

                // Only the first match is used; any further matches are ignored.
                if (menuOption != null && menuOption.Count > 0)
                {
                    if (config.OptionTypeId != menuOption[0].MenuId)
                    {
                        config.OptionTypeId = menuOption[0].MenuId;
                        userBal.Save(config);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("SetMenuOptionInClientConfig: {0}", ex.Message));
            }
        }


        /// <summary>
        /// Returns the Id of the first entry in Menus whose OptionName equals MenuConfig.OptionName
        /// and calls MenuBAL.CreateMenuItem only when there is none or Menus is null. The
        /// comparison is exact, case-sensitive string equality and ignores the parent.
        /// </summary>
        public int CreateMenuItem(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, CLS_MenuInfo MenuConfig, CLS_MenuOptionInfo OptionConfig)
        {
            if (Menus != null)
            {
                CLS_MenuInfo menu = Menus.Find(x => x.OptionName == MenuConfig.OptionName);
                if (menu != null)
                {
                    return menu.Id;
                }
            }

            return MenuBAL.CreateMenuItem(MenuConfig, OptionConfig);
        }

        /// <summary>
        /// Same caption lookup as the overload above; parent, description and program code go to
        /// MenuBAL only for a new item, and a found entry is returned even if its parent or program
        /// code differ.
        /// </summary>
        public int CreateMenuItem(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string ProgramCode)
        {
            if (Menus != null)
            {
                CLS_MenuInfo menu = Menus.Find(x => x.OptionName == Caption);
                if (menu != null)
                {
                    return menu.Id;
                }
            }

            return MenuBAL.CreateMenuItem(ParentId, Caption, Description, ProgramCode);
        }

        /// <summary>
        /// Option overload whose target is an Id, used for the REPORTE and LISTA options. Because
        /// of the caption lookup, an existing option keeps its stored target even when the Id
        /// passed now is different.
        /// </summary>
        public int CreateMenuOption(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string OptionType, int OptionId, byte[] Icon, string UrlDocumentation, string ProgramCode)
        {
            if (Menus != null)
            {
                CLS_MenuInfo menu = Menus.Find(x => x.OptionName == Caption);
                if (menu != null)
                {
                    return menu.Id;
                }
            }

            return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType, OptionId, Icon, UrlDocumentation, ProgramCode, "");
        }

        /// <summary>
        /// Option overload whose target is an executable or integrador code plus a parameter
        /// string. An existing caption keeps its stored path, parameters and icon, so changing them
        /// in verifyAuditaNETMenu does not update an already installed menu.
        /// </summary>
        public int CreateMenuOption(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string OptionType, string AssemblyPath, string Parameters, byte[] Icon, string UrlDocumentacion, string ProgramCode)
        {
            if (Menus != null)
            {
                CLS_MenuInfo menu = Menus.Find(x => x.OptionName == Caption);
                if (menu != null)
                {
                    return menu.Id;
                }
            }

            return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType, AssemblyPath, Parameters, Icon, UrlDocumentacion, ProgramCode, "");
        }

        /// <summary>
        /// Installs, each only when missing, four linked objects. They are a generic report of
        /// suppliers found in gMaestraSAT but not in eSupplier, a read-only subset over that
        /// report, a stored procedure that inserts those suppliers into eSupplier, and a button on
        /// that subset that runs the procedure. The actual header tables of gComprobanteSATENC and
        /// eSupplier are resolved at run time and spliced into both SQL texts, so an existing
        /// report or procedure keeps the table names it was first saved with.
        /// </summary>
        private void creaProcedimiento_gMaestraVSeSupplier()
        {
            var configTBL = new CLS_MAESTRA();
            var tableName = configTBL.GetHeaderTableName("gComprobanteSATENC");
            var esupplier = configTBL.GetHeaderTableName("eSupplier");

            var reportId = 0;
            var REPORT_NAME = "rpt_gMaestraVSeSupplier";

            var report_BAL = new CLS_ReportBAL();
            CLS_ReportInfo reportInfo = new CLS_ReportInfo();
            reportInfo = report_BAL.GetReport(REPORT_NAME);

            if (reportInfo == null)
            {
                // For each gMaestraSAT row with ORIGENSAT PROVEEDORES and a positive NUM_DOC, the
                // LEFT JOIN plus the IS NULL test keep it only when no eSupplier row with the same
                // RFC and a positive NUM_DOC exists. GROUP BY with MAX reduces the many vouchers
                // of one RFC to a single row, taking the largest value of each address field after
                // ISNULL turns nulls into empty strings.
                var sQueryReportInfo = "SELECT DISTINCT(GM.RFCEMISORSAT) RFCGMAESTRA, MAX(GM.RAZONSOCIALEMISORSAT) RAZONSOCIALEMISORSAT, MAX(ISNULL(GCOMP.EMISORCALLESAT, '')) EMISORCALLESAT, MAX(ISNULL(GCOMP.EMISORCOLONIASAT, '')) EMISORCOLONIASAT, MAX(ISNULL(GCOMP.EMISORNOEXTERIORSAT, '')) EMISORNOEXTERIORSAT, MAX(ISNULL(GCOMP.EMISORMUNICIPIOSAT, '')) EMISORMUNICIPIOSAT, MAX(ISNULL(GCOMP.RECEPTORCODIGOPOSTALSAT, '')) RECEPTORCODIGOPOSTALSAT, MAX(ISNULL(GCOMP.EMISORESTADOSAT, '')) EMISORESTADOSAT, MAX(ISNULL(GCOMP.EMISORPAISSAT, '')) EMISORPAISSAT FROM GMAESTRASAT GM INNER JOIN " + tableName + " GCOMP ON (GCOMP.IDGMAESTRASAT = GM.NUM_DOC) LEFT JOIN " + esupplier + " ES ON (ES.RFC = GM.RFCEMISORSAT) AND ES.NUM_DOC > 0 WHERE GM.ORIGENSAT = 'PROVEEDORES' AND ES.RFC IS NULL AND GM.NUM_DOC > 0 GROUP BY GM.RFCEMISORSAT; ";

                reportInfo = new CLS_ReportInfo();
                reportInfo.Name = REPORT_NAME;
                reportInfo.Description = "Reporte para mostrar que proveedores estando en gMaestraSAT no se encuentran en el Book eSupplier.";
                reportInfo.ReportType = CLS_ReportInfo.eReportType.GENERICO;
                reportInfo.SQLStatement = sQueryReportInfo.ToString();
                report_BAL.Save(reportInfo, null);

                // If saving does not give a positive Id, reportId stays 0 and a new subset below
                // gets 0 as its source.
                if (reportInfo.Id > 0)
                    reportId = reportInfo.Id;
            }
            else
                reportId = reportInfo.Id;

            var subsetConfigurationId = 0;
            var SUBSET_NAME = "subset_gMaestraVSeSupplier";

            var subSetBal = new CLS_SubSet();
            var subSetConfigurationInfo = subSetBal.GetSubSetConfiguration(SUBSET_NAME);

            // The subset is looked up by its code. A new one is read-only, allows neither edit nor
            // new rows, shows Excel and preview buttons but no e-mail button, and uses the report
            // as its source.
            if (subSetConfigurationInfo == null)
            {
                subSetConfigurationInfo = new CLS_SubsetInfo();
                subSetConfigurationInfo.AllowEdit = false;
                subSetConfigurationInfo.AllowNew = false;
                subSetConfigurationInfo.ReadOnly = true;
                subSetConfigurationInfo.Code = SUBSET_NAME;
                subSetConfigurationInfo.DisplayEmailButton = false;
                subSetConfigurationInfo.DisplayExcelButton = true;
                subSetConfigurationInfo.DisplayPreviewButton = true;
                subSetConfigurationInfo.SourceId = reportId;
                subSetConfigurationInfo.SourceType = CLS_SubsetInfo.eSubSetSourceType.REPORTE;
                subSetConfigurationInfo.Title = "PROVEEDORES FALTANTES";

                subsetConfigurationId = subSetBal.Save(subSetConfigurationInfo);
            }
            else
                subsetConfigurationId = subSetConfigurationInfo.Id;

            int procedureId = 0;
            const string PROCEDURE_NAME = "process_gMaestraVSeSupplier";

            var procedure_BAL = new CLS_ProceduresDbBAL();
            // The procedure is looked up by name; when it exists its Id is reused and neither its
            // text nor its parameters are touched.
            CLS_ProceduresDbInfo info = procedure_BAL.GetEntityObjectsByName(PROCEDURE_NAME);
            var parametersBAL = new CLS_ProgramParametersBAL();
            var parameters = new List<CLS_ProgramParametersInfo>();

            if (info == null)
            {
                // Reads CVE_BLOQ for ESUPPLIER and declares a cursor over the same
                // missing-supplier query through sp_executesql. For each row it opens a
                // transaction, reads FOL_ACT as the next NUM_DOC, inserts the supplier with
                // RazonSocial in both name columns and a fixed user, then sets FOL_ACT to NUM_DOC
                // plus one. Example: FOL_ACT 41 inserts NUM_DOC 41 and leaves 42. Single quotes in
                // the text values become spaces before concatenation. A failed row is rolled back
                // and the loop continues, and @RESULT ends as FINALIZADO.
                var sqlProcedure = "/* OBTENEMOS EL CONTADOR MAXIMO DE ESUPPLIER */ " +
                                   "DECLARE @CVE_BLOQ VARCHAR(10); SET @CVE_BLOQ = (SELECT CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ = 'ESUPPLIER'); " +
                                   "/* DECLARACION DE VARIABLES PARA USARLAS MAS ADELANTE */ " +
                                   "DECLARE @RFC VARCHAR(20), @RAZONSOCIAL NVARCHAR(300), @CALLE NVARCHAR(500), @COLONIA NVARCHAR(300), @NOEXTERIOR NVARCHAR(300), @MUNICIPIO NVARCHAR(300), @CODIGOPOSTAL VARCHAR(100), @ESTADO NVARCHAR(300), @PAIS NVARCHAR(300), @NUM_DOC VARCHAR(10), @SQLQUERY NVARCHAR(MAX),@SQLQUERY_SUPPLIER NVARCHAR(MAX)" +
                                   "; /* CREAMOS Y EJECUTAMOS UN QUERY DINAMICO CON LOS NOMBRES DE TABLAS ENCONTRADOS ANTERIORMENTE */ " +
                                   "SET @SQLQUERY = 'DECLARE ESUPPLIER_MISSING CURSOR FOR SELECT DISTINCT(GM.RFCEMISORSAT) RFCGMAESTRA, MAX(ISNULL(GM.RAZONSOCIALEMISORSAT, '''')) RAZONSOCIALEMISORSAT, MAX(ISNULL(GCOMP.EMISORCALLESAT, '''')) EMISORCALLESAT, MAX(ISNULL(GCOMP.EMISORCOLONIASAT, '''')) EMISORCOLONIASAT, MAX(ISNULL(GCOMP.EMISORNOEXTERIORSAT, '''')) EMISORNOEXTERIORSAT, MAX(ISNULL(GCOMP.EMISORMUNICIPIOSAT, '''')) EMISORMUNICIPIOSAT, MAX(ISNULL(GCOMP.RECEPTORCODIGOPOSTALSAT, '''')) RECEPTORCODIGOPOSTALSAT, MAX(ISNULL(GCOMP.EMISORESTADOSAT, '''')) EMISORESTADOSAT, MAX(ISNULL(GCOMP.EMISORPAISSAT, '''')) EMISORPAISSAT FROM GMAESTRASAT GM INNER JOIN " + tableName + " GCOMP ON (GCOMP.IDGMAESTRASAT = GM.NUM_DOC) LEFT JOIN " + esupplier + " ES ON (ES.RFC = GM.RFCEMISORSAT) AND ES.NUM_DOC > 0 WHERE GM.ORIGENSAT = ''PROVEEDORES'' AND ES.RFC IS NULL AND GM.NUM_DOC > 0 GROUP BY GM.RFCEMISORSAT;'; EXEC SP_EXECUTESQL @SQLQUERY; " +
                                   "/* INICIAMOS EL CURSOR*/ OPEN ESUPPLIER_MISSING; FETCH NEXT FROM ESUPPLIER_MISSING INTO @RFC, @RAZONSOCIAL, @CALLE, @COLONIA, @NOEXTERIOR, @MUNICIPIO, @CODIGOPOSTAL, @ESTADO, @PAIS; " +
                                   "WHILE @@FETCH_STATUS = 0 BEGIN BEGIN TRY BEGIN TRANSACTION; /* OBTENEMOS EL MAX DE NUM_DOC*/ SET @NUM_DOC = (SELECT FOL_ACT FROM DBCONF_BLOQ WHERE DES_BLOQ = 'ESUPPLIER' AND ESTATUS = 'A'); " +
                                   "/* INSERTAMOS EN ESUPPLIER */ SET @SQLQUERY_SUPPLIER = 'INSERT INTO " + esupplier + " (CVE_BLOQ, NUM_DOC, USUARIO, RFC, NOMBRECOMERCIAL, RAZONSOCIAL, CALLE, COLONIA, NOEXTERIOR, MUNICIPIO, CODIGOPOSTAL, ESTADO, PAIS) VALUES (' + @CVE_BLOQ + ', ' + @NUM_DOC + ', ''LORVAVEX'', ''' + REPLACE(@RFC,'''',' ') + ''', ''' + REPLACE(@RAZONSOCIAL,'''',' ') + ''', ''' + REPLACE(@RAZONSOCIAL,'''',' ') + ''', ''' + REPLACE(@CALLE,'''',' ') + ''', ''' + REPLACE(@COLONIA,'''',' ') + ''', ''' + REPLACE(@NOEXTERIOR,'''',' ') + ''', ''' + REPLACE(@MUNICIPIO,'''',' ') + ''', ''' + REPLACE(@CODIGOPOSTAL,'''',' ') + ''', ''' + REPLACE(@ESTADO,'''',' ') + ''', ''' + REPLACE(@PAIS,'''',' ') + ''');'; EXEC SP_EXECUTESQL @SQLQUERY_SUPPLIER; " +
                                   "/* ACTUALIZAMOS DBCONF_BLOQ */ UPDATE DBCONF_BLOQ SET FOL_ACT = @NUM_DOC + 1 WHERE DES_BLOQ = 'ESUPPLIER' AND ESTATUS = 'A'; " +
                                   "COMMIT TRANSACTION; END TRY BEGIN CATCH ROLLBACK TRANSACTION; END CATCH " +
                                   "FETCH NEXT FROM ESUPPLIER_MISSING INTO @RFC, @RAZONSOCIAL, @CALLE, @COLONIA, @NOEXTERIOR, @MUNICIPIO, @CODIGOPOSTAL, @ESTADO, @PAIS; END; CLOSE ESUPPLIER_MISSING; DEALLOCATE ESUPPLIER_MISSING; " +
                                   "SET @RESULT = 'FINALIZADO';";

                info = new CLS_ProceduresDbInfo();
                info.Code = "gMaestraVSeSupplier";
                info.Description = "Inserta en el Book eSupplier, proveedores faltantes que se encuentren en gMaestraSAT.";
                info.Name = PROCEDURE_NAME;
                info.StoredProcedure = sqlProcedure;
                procedureId = procedure_BAL.Save(info);

                // The parameter is saved only when the procedure got a positive Id. The single
                // output parameter @RESULT, read-only and optional, matches the variable the
                // procedure text assigns; afterwards the procedure is reloaded by Id and passed to
                // UpdateBaseStoredProcedure.
                if (procedureId > 0)
                {
                    int paraId = 0;

                    paraId = parametersBAL.Save(new CLS_ProgramParametersInfo()
                    {
                        ProcedureId = procedureId,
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

                    info = procedure_BAL.GetEntityObjects(procedureId);
                    parameters = parametersBAL.GetEntityObjectsList(paraId);

                    procedure_BAL.UpdateBaseStoredProcedure(info);
                }

            }
            else { procedureId = info.Id; }

            // The button is found by program name, section name and prompt together. Only when
            // none exists is a new one created that runs the procedure as STP, refreshes after
            // execution and belongs to the subset above. OptionTypeId holds the procedure Id as
            // text, so 15 is stored as "15".
            string ProgramName = CLS_ButtonInfo.eProgramName.DESCARGA.ToString();
            string ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.CLIENTE.ToString();
            string Prompt = "Actualizar Proveedores";

            var buttonBal = new CLS_Button();
            var buttonInfo = buttonBal.GetEntityObject(ProgramName, ProgramSectionName, Prompt);

            if (buttonInfo == null)
            {
                buttonInfo = new CLS_ButtonInfo();
                buttonInfo.ProgramName = ProgramName;
                buttonInfo.ProgramSectionName = ProgramSectionName;
                buttonInfo.Prompt = Prompt;
                buttonInfo.Description = "Proceso para sincronizar los proveedores de gMaestraSAT con el Book eSupplier";
                buttonInfo.ProcessType = CLS_ButtonInfo.eType.PROCEDIMIENTO;
                buttonInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.STP;
                buttonInfo.UpdateAfterExecution = true;
                buttonInfo.Enabled = true;
                buttonInfo.OptionTypeId = procedureId + "";
                buttonInfo.IdConfiguracion = subsetConfigurationId; ;
                buttonInfo.Id = buttonBal.Save(buttonInfo);
            }
        }
    }
}
