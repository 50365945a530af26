/*
 * Registers the AuditaNET module with the host platform and brings its databases up to date. The
 * getters report its name, description and icon, and GetDefaultBookStruct lists every book
 * structure the module needs. ExecuteAssemblyBookStructure opens the check connections, runs the
 * base structure check over that list, and then runs a fixed sequence of get-or-create and verify
 * steps for seed data, reports, subsets, integradores, procedures, indexes, menu, ribbon, task
 * list and client settings. All steps go through the connections published in
 * SqlHelper.CHKConnections. A full run ends in a commit; any exception ends in a rollback. Menu
 * options are found and linked by caption text, so those strings tie several methods together.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using DevExpress.XtraSplashScreen;
using Microsoft.Win32;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.Clases;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using CLS_Book = LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book;
using CLS_MAESTRA = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA;
using CLS_ButtonInfo = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo;
using Client = LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client;
using CLS_ProductBAL = LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL;
using CLS_CompaniaBAL = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL;
using CLS_SupplierBAL = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL;
using CLS_ProductSupplier = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductSupplier;
using CLS_EmployeeBAL = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_EmployeeBAL;
using CLS_ProductTrabajadorBAL = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL;
using GuardataBL = LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using AuditaEO = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using FuelBL = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BussinesLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Overrides the CLS_AssemblyStructure hooks for this module. The four
    /// CreateMenuItem/CreateMenuOption helpers are public and work with any menu list passed to
    /// them; everything else is private and reached only from ExecuteAssemblyBookStructure.
    /// </summary>
    public class ChkAuditaNET : CLS_AssemblyStructure
    {
        /// <summary>
        /// Used as the program code for every book structure, menu item, ribbon page and group
        /// created here. It is separate from GetAssemblyName, which returns a resource string; in
        /// this class GetAssemblyName is used only to build the registry value name in
        /// FixIEBrowserEmulator.
        /// </summary>
        public const string m_AssemblyName = "AuditaNET";
        private const string m_AssemblyDescription = "";
        /// <summary>
        /// Executable launched by nearly every EXE menu option and by the verification item of the
        /// initial task list. Exactly two options, "Importación de Comprobantes Empresa" and
        /// "Reporte Comprobantes SAT", launch Guardata.exe instead.
        /// </summary>
        private const string m_DefaultGuardataExe = "AuditaNET.exe";
        private const string m_DefaultIntegradorCode = "eIntegradorTrabajadores";

        public ChkAuditaNET()
        {
        }

        /// <summary>
        /// Returns the ProgramName resource, not m_AssemblyName, so the displayed name and the
        /// internal program code used in menus and ribbons can differ without affecting each other.
        /// </summary>
        public override string GetAssemblyName()
        {
            return Resources.ProgramName;
        }

        public override string GetAssemblyDescription()
        {
            return Resources.ProgramDescription;
        }

        public override Image GetAssemblyIcon()
        {
            return Resources.auditanetICON;
        }

        public override string GetAssemblyUrl()
        {
            return "www.product-site.example";
        }

        /// <summary>
        /// Builds the list that the base ExecuteAssemblyBookStructure checks. Each BAL is created
        /// and asked for its structure under m_AssemblyName, and each call adds exactly one entry,
        /// in call order. Adding a new book to the module means adding a line here; a book left out
        /// is not created or verified by the base check.
        /// </summary>
        public override List<CLS_BookStructure> GetDefaultBookStruct()
        {
            List<CLS_BookStructure> bookStructures = new List<CLS_BookStructure>();

            CLS_gComproanteSAT_BAL comprobanteSat = new CLS_gComproanteSAT_BAL();
            bookStructures.Add(comprobanteSat.GetBookStructure(m_AssemblyName));
            GuardataBL.CLS_gComprobanteBAL comprobante = new GuardataBL.CLS_gComprobanteBAL();
            bookStructures.Add(comprobante.GetBookStructure(m_AssemblyName));
            CLS_Bitacora_BAL bitacoraSat = new CLS_Bitacora_BAL();
            bookStructures.Add(bitacoraSat.GetBookStructure(m_AssemblyName));
            GuardataBL.CLS_BitacoraBAL bitacora = new GuardataBL.CLS_BitacoraBAL();
            bookStructures.Add(bitacora.GetBookStructure(m_AssemblyName));
            CLS_gMaestraSAT_BAL maestraSat = new CLS_gMaestraSAT_BAL();
            bookStructures.Add(maestraSat.GetBookStructure(m_AssemblyName));
            GuardataBL.CLS_gMaestraBAL maestra = new GuardataBL.CLS_gMaestraBAL();
            bookStructures.Add(maestra.GetBookStructure(m_AssemblyName));
            CLS_CompaniaBAL company = new CLS_CompaniaBAL();
            bookStructures.Add(company.GetCompanyInfoBookStructure(m_AssemblyName));
            CLS_ReciboSAT_BAL reciboSat = new CLS_ReciboSAT_BAL();
            bookStructures.Add(reciboSat.GetBookStructure(m_AssemblyName));
            GuardataBL.CLS_ReciboBAL recibo = new GuardataBL.CLS_ReciboBAL();
            bookStructures.Add(recibo.GetBookStructure(m_AssemblyName));
            GuardataBL.CLS_gTipoComprobante tipoComprobante = new GuardataBL.CLS_gTipoComprobante();
            bookStructures.Add(tipoComprobante.GetBookStructure(m_AssemblyName));
            GuardataBL.CLS_gOrigen origen = new GuardataBL.CLS_gOrigen();
            bookStructures.Add(origen.GetBookStructure(m_AssemblyName));
            CLS_GeneralConfig_BAL generalConfig = new CLS_GeneralConfig_BAL();
            bookStructures.Add(generalConfig.GetBookStructure(m_AssemblyName));
            CLS_AgrupacionesSAT_BAL agrupacionesSat = new CLS_AgrupacionesSAT_BAL();
            bookStructures.Add(agrupacionesSat.GetBookStructure(m_AssemblyName));
            GuardataBL.CLS_AgrupacionesBAL agrupaciones = new GuardataBL.CLS_AgrupacionesBAL();
            bookStructures.Add(agrupaciones.GetBookStructure(m_AssemblyName));
            CLS_GruposComprobantesSAT_BAL gruposComprobantesSat = new CLS_GruposComprobantesSAT_BAL();
            bookStructures.Add(gruposComprobantesSat.GetBookStructure(m_AssemblyName));
            GuardataBL.CLS_GruposComprobantesBAL gruposComprobantes = new GuardataBL.CLS_GruposComprobantesBAL();
            bookStructures.Add(gruposComprobantes.GetBookStructure(m_AssemblyName));
            CLS_GruposNombresSAT_BAL gruposNombresSat = new CLS_GruposNombresSAT_BAL();
            bookStructures.Add(gruposNombresSat.GetBookStructure(m_AssemblyName));
            GuardataBL.CLS_GruposNombresBAL gruposNombres = new GuardataBL.CLS_GruposNombresBAL();
            bookStructures.Add(gruposNombres.GetBookStructure(m_AssemblyName));
            Client client = new Client();
            bookStructures.Add(client.GetClientsBookStructure(m_AssemblyName));
            CLS_ProductBAL product = new CLS_ProductBAL();
            bookStructures.Add(product.GetBookStructure(m_AssemblyName));
            CLS_SupplierBAL supplier = new CLS_SupplierBAL();
            bookStructures.Add(supplier.GetBookStructure(m_AssemblyName));
            CLS_ProductSupplier productSupplier = new CLS_ProductSupplier();
            bookStructures.Add(productSupplier.GetBookStructure(m_AssemblyName));
            CLS_EmployeeBAL employee = new CLS_EmployeeBAL();
            bookStructures.Add(employee.GetEmployeeBookStructure(m_AssemblyName));
            CLS_ProductTrabajadorBAL productTrabajador = new CLS_ProductTrabajadorBAL();
            bookStructures.Add(productTrabajador.GetBookStructure(m_AssemblyName));
            CLS_RegistroComprobantesDescargados_BAL registroDescargados = new CLS_RegistroComprobantesDescargados_BAL();
            bookStructures.Add(registroDescargados.GetBookStructure(m_AssemblyName));
            CLS_ImpuestosTrasladosBAL impuestosTraslados = new CLS_ImpuestosTrasladosBAL();
            bookStructures.Add(impuestosTraslados.GetBookStructure(m_AssemblyName));
            CLS_ImpuestosRetencionesBAL impuestosRetenciones = new CLS_ImpuestosRetencionesBAL();
            bookStructures.Add(impuestosRetenciones.GetBookStructure(m_AssemblyName));
            CLS_SucursalBAL sucursal = new CLS_SucursalBAL();
            bookStructures.Add(sucursal.GetSucursalesBookStructure(m_AssemblyName));
            CLS_SerieBAL serie = new CLS_SerieBAL();
            bookStructures.Add(serie.GetSeriesBookStructure(m_AssemblyName));
            Restricciones.CLS_UserSerieBAL userSerie = new Restricciones.CLS_UserSerieBAL();
            bookStructures.Add(userSerie.GetBookStructure(m_AssemblyName));
            Restricciones.CLS_UserSucursalBAL userSucursal = new Restricciones.CLS_UserSucursalBAL();
            bookStructures.Add(userSucursal.GetBookStructure(m_AssemblyName));
            CLS_FielTemporal_BAL fielTemporal = new CLS_FielTemporal_BAL();
            bookStructures.Add(fielTemporal.GetBookStructure(m_AssemblyName));
            CLS_ComplementosPagosSATBAL complementosPagos = new CLS_ComplementosPagosSATBAL();
            bookStructures.Add(complementosPagos.GetBookStructure(m_AssemblyName));
            // This BAL contributes seven separate structures, GetBookStructure through
            // GetBookStructure7, so removing any one of these calls drops that table from the
            // install check.
            bookStructures.Add(complementosPagos.GetBookStructure2(m_AssemblyName));
            bookStructures.Add(complementosPagos.GetBookStructure3(m_AssemblyName));
            bookStructures.Add(complementosPagos.GetBookStructure4(m_AssemblyName));
            bookStructures.Add(complementosPagos.GetBookStructure5(m_AssemblyName));
            bookStructures.Add(complementosPagos.GetBookStructure6(m_AssemblyName));
            bookStructures.Add(complementosPagos.GetBookStructure7(m_AssemblyName));
            SATProcess.CLS_ResultSATProcess_BAL resultSatProcess = new SATProcess.CLS_ResultSATProcess_BAL();
            bookStructures.Add(resultSatProcess.GetBookStructure(m_AssemblyName));
            GuardataBL.CLS_QRCodeBAL qrCode = new GuardataBL.CLS_QRCodeBAL();
            bookStructures.Add(qrCode.GetBookStructure(m_AssemblyName));
            Complementos.ComercioExterior.CLS_ComercioExteriorSAT_BAL comercioExterior = new Complementos.ComercioExterior.CLS_ComercioExteriorSAT_BAL();
            bookStructures.Add(comercioExterior.GetBookStructure(m_AssemblyName));
            // The comercio exterior BAL contributes three structures through GetBookStructure,
            // GetBookStructure2 and GetBookStructure3.
            bookStructures.Add(comercioExterior.GetBookStructure2(m_AssemblyName));
            bookStructures.Add(comercioExterior.GetBookStructure3(m_AssemblyName));
            Articulo69.CLS_Articulo69BAL articulo69 = new Articulo69.CLS_Articulo69BAL();
            bookStructures.Add(articulo69.GetBookStructure(m_AssemblyName));
            Articulo69.CLS_Articulo69B_BAL articulo69B = new Articulo69.CLS_Articulo69B_BAL();
            // Runs before the structure is added, so calling GetDefaultBookStruct has a side
            // effect beyond building a list: every caller triggers ActualizacionNuevosEstatus, not
            // only the install run.
            articulo69B.ActualizacionNuevosEstatus();
            bookStructures.Add(articulo69B.GetBookStructure(m_AssemblyName));
            Articulo69.CLS_EstatusInvestigacionBAL estatusInvestigacion = new Articulo69.CLS_EstatusInvestigacionBAL();
            bookStructures.Add(estatusInvestigacion.GetBookStructure(m_AssemblyName));
            Articulo69.CLS_HistorialVerificacionArticulo69BAL historialVerificacion = new Articulo69.CLS_HistorialVerificacionArticulo69BAL();
            bookStructures.Add(historialVerificacion.GetBookStructure(m_AssemblyName));
            Articulo69.CLS_HistorialEstatusInvestigacionArticulo69BAL historialEstatus = new Articulo69.CLS_HistorialEstatusInvestigacionArticulo69BAL();
            bookStructures.Add(historialEstatus.GetBookStructure(m_AssemblyName));
            SATWSProcess.CLS_Solicitud_BAL solicitud = new SATWSProcess.CLS_Solicitud_BAL();
            bookStructures.Add(solicitud.GetBookStructure(m_AssemblyName));
            SATWSProcess.CLS_Verificacion_BAL verificacion = new SATWSProcess.CLS_Verificacion_BAL();
            bookStructures.Add(verificacion.GetBookStructure(m_AssemblyName));
            SATWSProcess.CLS_Descarga_BAL descarga = new SATWSProcess.CLS_Descarga_BAL();
            bookStructures.Add(descarga.GetBookStructure(m_AssemblyName));
            SATWSProcess.CLS_SatCfdiDiario_BAL cfdiDiario = new SATWSProcess.CLS_SatCfdiDiario_BAL();
            bookStructures.Add(cfdiDiario.GetBookStructure(m_AssemblyName));
            ERP.CLS_ConfigERP_BAL configErp = new ERP.CLS_ConfigERP_BAL();
            bookStructures.Add(configErp.GetBookStructure(m_AssemblyName));
            ERP.CLS_PagosERP_BAL pagosErp = new ERP.CLS_PagosERP_BAL();
            bookStructures.Add(pagosErp.GetBookStructure(m_AssemblyName));
            ERP.CLS_SupplierERP_BAL supplierErp = new ERP.CLS_SupplierERP_BAL();
            bookStructures.Add(supplierErp.GetBookStructure(m_AssemblyName));
            Articulo69.Digitalizador.CLS_Digitalizador_BAL digitalizador = new Articulo69.Digitalizador.CLS_Digitalizador_BAL();
            bookStructures.Add(digitalizador.GetBookStructure(m_AssemblyName));
            GuardataBL.CLS_gMaestraObservaciones_BAL observaciones = new GuardataBL.CLS_gMaestraObservaciones_BAL();
            bookStructures.Add(observaciones.GetBookStructure(m_AssemblyName));
            GuardataBL.CLS_Conf_Import_SPBAL confImport = new GuardataBL.CLS_Conf_Import_SPBAL();
            bookStructures.Add(confImport.GetBookStructure(m_AssemblyName));
            CLS_ImpuestoProductoBAL impuestoProducto = new CLS_ImpuestoProductoBAL();
            bookStructures.Add(impuestoProducto.GetBookStructure(m_AssemblyName));
            ERP.CLS_PagoConciliado_BAL pagoConciliado = new ERP.CLS_PagoConciliado_BAL();
            bookStructures.Add(pagoConciliado.GetBookStructure(m_AssemblyName));
            ERP.CLS_ExclusionesREP_BAL exclusiones = new ERP.CLS_ExclusionesREP_BAL();
            bookStructures.Add(exclusiones.GetBookStructure(m_AssemblyName));
            ERP.CLS_ProveedoresFactorajeERP_BAL proveedoresFactoraje = new ERP.CLS_ProveedoresFactorajeERP_BAL();
            bookStructures.Add(proveedoresFactoraje.GetBookStructure(m_AssemblyName));
            ContabilidadElectronica.CLS_BalanzaComprobacion_BAL balanza = new ContabilidadElectronica.CLS_BalanzaComprobacion_BAL();
            bookStructures.Add(balanza.GetBookStructure(m_AssemblyName));
            ContabilidadElectronica.CLS_CatalogoCuenta_BAL catalogoCuenta = new ContabilidadElectronica.CLS_CatalogoCuenta_BAL();
            bookStructures.Add(catalogoCuenta.GetBookStructure(m_AssemblyName));
            ERP.CLS_ConciliacionManualREP_BAL conciliacionManual = new ERP.CLS_ConciliacionManualREP_BAL();
            bookStructures.Add(conciliacionManual.GetBookStructure(m_AssemblyName));
            CalculoDiesel.CLS_ClavesDiesel_BAL clavesDiesel = new CalculoDiesel.CLS_ClavesDiesel_BAL();
            bookStructures.Add(clavesDiesel.GetBookStructure(m_AssemblyName));
            CalculoDiesel.CLS_CuotaAnualDiesel_BAL cuotaAnualDiesel = new CalculoDiesel.CLS_CuotaAnualDiesel_BAL();
            bookStructures.Add(cuotaAnualDiesel.GetBookStructure(m_AssemblyName));
            CalculoDiesel.CLS_CuotaDiesel_BAL cuotaDiesel = new CalculoDiesel.CLS_CuotaDiesel_BAL();
            bookStructures.Add(cuotaDiesel.GetBookStructure(m_AssemblyName));
            CalculoDiesel.CLS_FormaDePagoDiesel_BAL formaDePagoDiesel = new CalculoDiesel.CLS_FormaDePagoDiesel_BAL();
            bookStructures.Add(formaDePagoDiesel.GetBookStructure(m_AssemblyName));
            CLS_AddendaNumOrden_BAL addendaNumOrden = new CLS_AddendaNumOrden_BAL();
            bookStructures.Add(addendaNumOrden.GetBookStructure(m_AssemblyName));
            CLS_ValesDeDespensa_BAL valesDeDespensa = new CLS_ValesDeDespensa_BAL();
            bookStructures.Add(valesDeDespensa.GetBookStructure(m_AssemblyName));
            FuelBL.CLS_EstadoDeCuentaCombustibleBAL estadoCuentaCombustible = new FuelBL.CLS_EstadoDeCuentaCombustibleBAL();
            bookStructures.Add(estadoCuentaCombustible.GetBookStructure(m_AssemblyName));
            // From here on some BALs are created inline and used for a single call; the result is
            // the same as the named-variable style above.
            bookStructures.Add(new CLS_ACuentaTerceros_BAL().GetBookStructure(m_AssemblyName));
            bookStructures.Add(new SATProcess.CLS_FieldsImport_BAL().GetBookStructure(m_AssemblyName));
            bookStructures.Add(new CLS_TipoRelacionCFDI_BAL().GetBookStructure(m_AssemblyName));
            bookStructures.Add(new CLS_UUIDRelacionadoCFDI_BAL().GetBookStructure(m_AssemblyName));
            bookStructures.Add(new SATProcess.CLS_FailsImport_BAL("").GetBookStructure(m_AssemblyName));
            Complementos.ImpLocal.CLS_ImpuestosLocalesBAL impuestosLocales = new Complementos.ImpLocal.CLS_ImpuestosLocalesBAL();
            bookStructures.Add(impuestosLocales.GetBookStructure(m_AssemblyName));
            Complementos.ImpLocal.CLS_RetencionesLocalesBAL retencionesLocales = new Complementos.ImpLocal.CLS_RetencionesLocalesBAL();
            bookStructures.Add(retencionesLocales.GetBookStructure(m_AssemblyName));
            Complementos.ImpLocal.CLS_TrasladosLocalesBAL trasladosLocales = new Complementos.ImpLocal.CLS_TrasladosLocalesBAL();
            bookStructures.Add(trasladosLocales.GetBookStructure(m_AssemblyName));
            bookStructures.Add(new CLS_BloqueoDescargas_BAL("").GetBookStructure(m_AssemblyName));
            return bookStructures;
        }

        /// <summary>
        /// Runs the full install or upgrade of the module. It starts the check connections and
        /// transactions, publishes them to SqlHelper, runs RequiredColumns and the base structure
        /// check, then every verify step in order, and commits. It returns the base result on
        /// success and 0 when no connection was opened. Any exception closes the wait form, rolls
        /// back and is rethrown with only its message prefixed by the method name, so inner stack
        /// details are not carried.
        /// </summary>
        public override int ExecuteAssemblyBookStructure()
        {
            CLS_CHKConnections chkConnections = new CLS_CHKConnections();
            int result = 0;
            try
            {
                chkConnections.StartConnectionsAndTransactions();
                // Proceeds only if at least one public property of chkConnections is non-null
                // after starting. If all of them are null, the whole branch is skipped, nothing is
                // committed and the method falls through to return 0.
                if (!chkConnections.GetType().GetProperties().All(p => p.GetValue(chkConnections) == null))
                {
                    // Published before any step runs, so every SqlHelper call below uses these
                    // connections and their transactions. The catch block tests this static field,
                    // not the local, to decide whether to roll back.
                    SqlHelper.CHKConnections = chkConnections;
                    // Shows a DevExpress wait form owned by a new, unshown Form while the long
                    // structure checks run; later steps only update its description text.
                    SplashScreenManager.ShowForm(new Form(), typeof(WaitForm1), true, true, false);
                    SplashScreenManager.Default.SetWaitFormDescription("Verificando estructuras...");
                    // Adds the BackupFrecuency column on the Estuder connection before the base
                    // check, which works on the book structures.
                    RequiredColumns();
                    // The base class creates or verifies the books from GetDefaultBookStruct; its
                    // result is what this method returns on success, and every later step runs
                    // against those tables.
                    result = base.ExecuteAssemblyBookStructure();
                    GuardataBL.CLS_QRCodeBAL.AlterTableFieldQRCode();
                    fillDefaultDataSource();
                    verifyDefaultReport();
                    verifyDefaultSubsets();
                    verifyDefaultIntegrador();
                    verifyDefaultStoredProcedures();
                    verifyDefaultFunctions();
                    // Creates the supplier comparison report, subset, procedure and toolbar
                    // button; its procedure text names tables resolved from the books built by the
                    // base check.
                    creaProcedimiento_gMaestraVSeSupplier();
                    SATProcess.CLS_SATProcess_BAL satProcess = new SATProcess.CLS_SATProcess_BAL();
                    satProcess.CreateTablesSATProcess();
                    new CLS_gMaestraSAT_BAL().AltergMaestra();
                    new GuardataBL.CLS_gMaestraBAL().AltergMaestra();
                    new CLS_Bitacora_BAL().AltergBitacora();
                    new GuardataBL.CLS_BitacoraBAL().AltergBitacora();
                    // Earlier steps may have closed the wait form, so it is shown again if hidden
                    // before the gComprobanteENC alteration. Each later description update first
                    // checks that the form is visible.
                    if (!SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.ShowWaitForm();
                    }
                    if (SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.SetWaitFormDescription("Alterando gComprobanteENC...");
                    }
                    CLS_gComproanteSAT_BAL comprobanteSat = new CLS_gComproanteSAT_BAL();
                    comprobanteSat.AltergComprobanteENC();
                    // CreaIndicesATablas shows its own wait form and closes it in its finally
                    // block, so the visibility check a few lines below is normally false and the
                    // "Verificando el menú..." message is not displayed.
                    CreaIndicesATablas();
                    Articulo69.CLS_EstatusInvestigacionBAL estatusInvestigacion = new Articulo69.CLS_EstatusInvestigacionBAL();
                    estatusInvestigacion.InstallDefaultValues();
                    Articulo69.CLS_HistorialEstatusInvestigacionArticulo69BAL historialEstatus = new Articulo69.CLS_HistorialEstatusInvestigacionArticulo69BAL();
                    historialEstatus.InstallDefaultValues();
                    if (SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.SetWaitFormDescription("Verificando el menú...");
                    }
                    // The menu is built before the ribbon, whose item lists are menu option
                    // captions, and before SetMenuOptionInClientConfig, which searches for the
                    // "Procesos Iniciales" list option the menu step creates.
                    verifyAuditaNETMenu();
                    verifyAuditaNETRibbon();
                    InstallBackgroundImage();
                    new GuardataBL.CLS_PermissionBAL().VerifyAuditaNetPermissions();
                    FixIEBrowserEmulator();
                    SATWSProcess.CLS_Verificacion_BAL verificacion = new SATWSProcess.CLS_Verificacion_BAL();
                    verificacion.AlterFieldsBySQL();
                    // Closes the wait form before the remaining client configuration, mail
                    // template and field steps, which run without progress text.
                    if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.CloseForm();
                    }
                    SetMenuOptionInClientConfig();
                    CLS_GeneralConfig_BAL generalConfig = new CLS_GeneralConfig_BAL();
                    generalConfig.UpdateFieldVisualizarResumen(true);
                    Articulo69.CLS_Articulo69BAL articulo69 = new Articulo69.CLS_Articulo69BAL();
                    articulo69.VerifyMailTemplate();
                    Articulo69.CLS_Articulo69B_BAL articulo69B = new Articulo69.CLS_Articulo69B_BAL();
                    articulo69B.VerifyMailTemplate();
                    articulo69.GetOrCreateTemplateArticulo69();
                    articulo69B.GetOrCreateTemplateArticulo69B();
                    ERP.CLS_ExclusionesREP_BAL exclusiones = new ERP.CLS_ExclusionesREP_BAL();
                    exclusiones.AlterColumns();
                    new CLS_ComplementosPagosSATBAL().AlterTipoFactorANDTasaOCuota();
                    new CLS_ComplementosPagosSATBAL().CheckFieldsPagosPagosSAT();
                    new CLS_ComplementosPagosSATBAL().CheckFieldsDoctoRelacionadoSAT();
                    new CLS_ComplementosPagosSATBAL().CheckFieldsPagosRetencionSAT();
                    new CLS_ComplementosPagosSATBAL().CheckFieldsPagosTrasladoSAT();
                    VerifyFields();
                    // Commit happens only at the end of the complete sequence; an exception in any
                    // step above leaves the work to the rollback in the catch block.
                    chkConnections.CloseWithCommit();
                    return result;
                }
            }
            catch (Exception ex)
            {
                // Closes the wait form first so no progress window is left open when the exception
                // reaches the caller.
                if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                {
                    SplashScreenManager.CloseForm();
                }

                // Rollback runs when the static field is set, which is true once the assignment
                // above has run in this call; a failure inside StartConnectionsAndTransactions can
                // happen before that assignment.
                if (SqlHelper.CHKConnections != null)
                {
                    chkConnections.CloseWithRollBack();
                }
                throw new Exception(string.Format("ExecuteAssemblyBookStructure: {0}", ex.Message));
            }
            // Reached only when every property of chkConnections was null, so nothing was changed
            // or committed and 0 is returned.
            return result;
        }

        /// <summary>
        /// Adds BackupFrecuency to dbCONFIG99 only when sys.columns shows it missing, so repeated
        /// runs leave the table unchanged. When the column is added as INT NOT NULL DEFAULT(1),
        /// existing rows receive 1. A failure is rethrown with a "RequiredColumns:" prefix.
        /// </summary>
        private void RequiredColumns()
        {
            try
            {
                SqlHelper.ExecuteNonQuery("IF NOT EXISTS(SELECT 1 FROM sys.columns WHERE Name = N'BackupFrecuency' AND Object_ID = Object_ID(N'dbCONFIG99')) BEGIN ALTER TABLE[dbCONFIG99] ADD[BackupFrecuency] INT NOT NULL DEFAULT(1) END", CONFIG.EstuderConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("RequiredColumns: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Makes sure the default subsets exist for bitácoras, product, supplier and worker
        /// components, payment reports, SAT process results, factoraje suppliers and the diesel
        /// catalogs. Several subsets then receive extra buttons, which needs the Ids returned by
        /// their get-or-create calls.
        /// </summary>
        private void verifyDefaultSubsets()
        {
            new CLS_Bitacora_BAL().GetOrCreateBitacoraSubset(0);
            new GuardataBL.CLS_BitacoraBAL().GetOrCreateBitacoraSubset(1);
            new GuardataBL.CLS_AdditionalComponentsBAL.eProductSupplier().GetOrCreateDefaultSubset();
            new GuardataBL.CLS_AdditionalComponentsBAL.eProduct().GetOrCreateDefaultSubset();
            new GuardataBL.CLS_AdditionalComponentsBAL.eProductTrabajador().GetOrCreateDefaultSubset();
            new GuardataBL.CLS_AdditionalComponentsBAL.eTrabajador().GetOrCreateDefaultSubset();
            new CLS_EmployeeBAL().GetOrCreateDefaultSubset();
            GuardataBL.Complementos.CLS_RecepcionPagosBAL recepcionPagos = new GuardataBL.Complementos.CLS_RecepcionPagosBAL();
            // The two payment subsets differ only in the "Proveedores" or "Clientes" argument.
            // Their returned Ids are where the visual buttons are attached, so a null return would
            // stop this step with an exception when .Id is read.
            CLS_SubsetInfo proveedoresSubset = recepcionPagos.GetOrCreateSubsetGenericPagosProveedoresClientes(1, "Proveedores");
            CLS_SubsetInfo clientesSubset = recepcionPagos.GetOrCreateSubsetGenericPagosProveedoresClientes(1, "Clientes");
            recepcionPagos.AddBotonesVisualesToSubsetPagosProveedoresClientes(proveedoresSubset.Id, 1);
            recepcionPagos.AddBotonesVisualesToSubsetPagosProveedoresClientes(clientesSubset.Id, 1);
            CLS_EmployeeSAT_BAL employeeSat = new CLS_EmployeeSAT_BAL();
            // The nómina-by-worker subset is fetched or created first, and its Id is then passed
            // to addButontoSubset in the same statement.
            employeeSat.addButontoSubset(employeeSat.GetOrCreateDefaultSubsetNominaXTrabajador().Id);
            SATProcess.CLS_ResultSATProcess_BAL resultSatProcess = new SATProcess.CLS_ResultSATProcess_BAL();
            resultSatProcess.GetOrCreateDefaultSubset();
            ERP.CLS_ProveedoresFactorajeERP_BAL proveedoresFactoraje = new ERP.CLS_ProveedoresFactorajeERP_BAL();
            proveedoresFactoraje.GetOrCreateDefaultSubset();
            // The same four diesel GetOrCreateDefaultSubset calls appear again at the end of
            // verifyDefaultIntegrador, which runs right after this method.
            CalculoDiesel.CLS_ClavesDiesel_BAL clavesDiesel = new CalculoDiesel.CLS_ClavesDiesel_BAL();
            clavesDiesel.GetOrCreateDefaultSubset();
            CalculoDiesel.CLS_CuotaAnualDiesel_BAL cuotaAnualDiesel = new CalculoDiesel.CLS_CuotaAnualDiesel_BAL();
            cuotaAnualDiesel.GetOrCreateDefaultSubset();
            CalculoDiesel.CLS_CuotaDiesel_BAL cuotaDiesel = new CalculoDiesel.CLS_CuotaDiesel_BAL();
            cuotaDiesel.GetOrCreateDefaultSubset();
            CalculoDiesel.CLS_FormaDePagoDiesel_BAL formaDePagoDiesel = new CalculoDiesel.CLS_FormaDePagoDiesel_BAL();
            formaDePagoDiesel.GetOrCreateDefaultSubset();
        }

        /// <summary>
        /// Prepares the supplier and client views, subsets and integradores and attaches their
        /// buttons. Integrador Ids come from the supplier and client components, and buttons are
        /// added to those integradores. The worker integrador gets its buttons only when it exists.
        /// Product subsets and the diesel subsets close the sequence.
        /// </summary>
        private void verifyDefaultIntegrador()
        {
            CLS_Proveedores_BAL proveedores = new CLS_Proveedores_BAL();
            proveedores.getOrCreateDefaultView();
            proveedores.addButontoSubset(proveedores.createDefaultSubset().Id);
            CLS_Clientes_BAL clientes = new CLS_Clientes_BAL();
            clientes.getOrCreateDefaultView();
            clientes.addButontoSubset(clientes.createDefaultSubset().Id);
            GuardataBL.CLS_AdditionalComponentsBAL.eSupplier supplierComponent = new GuardataBL.CLS_AdditionalComponentsBAL.eSupplier();
            // Each of the four supplier button calls fetches the default integrador again through
            // the CLS_SupplierBAL type; all four expect the same Id. The client block below
            // repeats the pattern through the Client type.
            proveedores.addButon2Integrador(((CLS_SupplierBAL)supplierComponent).GetOrCreateDefaultIntegrador().Id);
            proveedores.addButon2IntegradorDetalle(((CLS_SupplierBAL)supplierComponent).GetOrCreateDefaultIntegrador().Id);
            proveedores.addProductsSupplierButon2Integrador(((CLS_SupplierBAL)supplierComponent).GetOrCreateDefaultIntegrador().Id);
            proveedores.addProductsSupplierButon2IntegradorDetalle(((CLS_SupplierBAL)supplierComponent).GetOrCreateDefaultIntegrador().Id);
            GuardataBL.CLS_AdditionalComponentsBAL.eClient clientComponent = new GuardataBL.CLS_AdditionalComponentsBAL.eClient();
            clientes.addButon2Integrador(((Client)clientComponent).GetOrCreateDefaultIntegrador().Id);
            clientes.addButon2IntegradorDetalle(((Client)clientComponent).GetOrCreateDefaultIntegrador().Id);
            clientes.addProductsClientButon2Integrador(((Client)clientComponent).GetOrCreateDefaultIntegrador().Id);
            clientes.addProductsClientButon2IntegradorDetalle(((Client)clientComponent).GetOrCreateDefaultIntegrador().Id);
            CLS_EmployeeSAT_BAL employeeSat = new CLS_EmployeeSAT_BAL();
            CLS_IntegradorConfigInfo employeeIntegrador = employeeSat.GetOrCreateDefaultIntegrador();
            // Worker buttons are skipped when no default worker integrador is returned. Inside the
            // branch, the "eSubconjuntoEmployee" subset is looked up by code, and a null result
            // would throw when .Id is read.
            if (employeeIntegrador != null)
            {
                employeeSat.AddButtonNominaToSubset(new CLS_SubSet().GetSubSetConfiguration("eSubconjuntoEmployee").Id);
                employeeSat.AddButtonEmployeeToIntegrador(employeeIntegrador.Id);
            }
            clientes.getOrCreateProductClientSubset();
            proveedores.getOrCreateProductSupplierSubset();
            CalculoDiesel.CLS_ClavesDiesel_BAL clavesDiesel = new CalculoDiesel.CLS_ClavesDiesel_BAL();
            clavesDiesel.GetOrCreateDefaultSubset();
            CalculoDiesel.CLS_CuotaAnualDiesel_BAL cuotaAnualDiesel = new CalculoDiesel.CLS_CuotaAnualDiesel_BAL();
            cuotaAnualDiesel.GetOrCreateDefaultSubset();
            CalculoDiesel.CLS_CuotaDiesel_BAL cuotaDiesel = new CalculoDiesel.CLS_CuotaDiesel_BAL();
            cuotaDiesel.GetOrCreateDefaultSubset();
            CalculoDiesel.CLS_FormaDePagoDiesel_BAL formaDePagoDiesel = new CalculoDiesel.CLS_FormaDePagoDiesel_BAL();
            formaDePagoDiesel.GetOrCreateDefaultSubset();
        }

        /// <summary>
        /// Seeds default catalog and configuration rows for origins, voucher types, SAT and company
        /// groupings, general and paper settings, ERP configuration and diesel keys and payment
        /// forms. It runs after the base check so the target tables exist and before the report and
        /// subset steps.
        /// </summary>
        private void fillDefaultDataSource()
        {
            new GuardataBL.CLS_gOrigen().FillDefaulDataBase();
            new GuardataBL.CLS_gTipoComprobante().FillDefaulDataBase();
            new CLS_AgrupacionesSAT_BAL().FillDefaulDataBase();
            new GuardataBL.CLS_AgrupacionesBAL().FillDefaulDataBase();
            CLS_GeneralConfig_BAL generalConfig = new CLS_GeneralConfig_BAL();
            generalConfig.FillDefaultDAtabase();
            Paper.CLS_ConfPaper_BAL confPaper = new Paper.CLS_ConfPaper_BAL();
            confPaper.FillDefaultDAtabase();
            ERP.CLS_ConfigERP_BAL configErp = new ERP.CLS_ConfigERP_BAL();
            configErp.FillDefaultDatabase();
            CalculoDiesel.CLS_ClavesDiesel_BAL clavesDiesel = new CalculoDiesel.CLS_ClavesDiesel_BAL();
            clavesDiesel.FillDefaultDatabase();
            CalculoDiesel.CLS_FormaDePagoDiesel_BAL formaDePagoDiesel = new CalculoDiesel.CLS_FormaDePagoDiesel_BAL();
            formaDePagoDiesel.FillDefaultDatabase();
            // Runs last in the seeding step, importing the field mapping CSV after the other
            // catalogs are filled.
            new SATProcess.CLS_FieldsImport_BAL().ImportarCSV();
        }

        /// <summary>
        /// Builds the module menu tree: root, Configuración, Operación, Reportes and Procesos, each
        /// with submenus and options. Every call first searches the fetched menu list by caption
        /// and returns an existing Id if it finds one, so reruns do not duplicate entries with
        /// known captions. Child entries are created under the Id their parent call returned. Any
        /// exception is rethrown with its message only.
        /// </summary>
        private void verifyAuditaNETMenu()
        {
            try
            {
                CLS_MenuInfo menuFilter = new CLS_MenuInfo();
                menuFilter.ParentId = 0;
                menuFilter.ProgramCode = m_AssemblyName;
                CLS_MENU menuBal = new CLS_MENU();
                // The list is fetched once and never updated here, so items created during this
                // run are not found by later lookups in the same run.
                List<CLS_MenuInfo> menus = menuBal.FindBy(menuFilter);
                new CLS_Book();
                new CLS_SubSet();
                // The worker integrador is looked up by code before the tree is built; if it is
                // not found, reading .Id for the "Trabajadores" option throws and the whole menu
                // step fails.
                CLS_IntegradorConfigInfo employeeIntegrador = new CLS_IntegradorConfigBAL().GetEntityObject("eIntegradorEmployee");

                // Root entry named after the program code; its Id is the parent of the four
                // top-level sections.
                int rootId = CreateMenuItem(menuBal, menus, 0, m_AssemblyName, "", m_AssemblyName);
                int configId = CreateMenuItem(menuBal, menus, rootId, "Configuración", "", m_AssemblyName);
                int initId = CreateMenuItem(menuBal, menus, configId, "Inicializa Sistema", "", m_AssemblyName);
                // EXE options pass a parameter string to the executable; "&USR &PASS" comes first
                // and the trailing code selects what the executable opens. The codes are used here
                // only as literal values to pass through.
                CreateMenuOption(menuBal, menus, initId, "Configuración General", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAD", CLS_Image.ConvertImageToByteArray(Resources.Configuration_Wizard, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, initId, "Datos de la Empresa", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAC", CLS_Image.ConvertImageToByteArray(Resources.Company_icon2, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, initId, "Catalogo de Clasificaciones SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCH", CLS_Image.ConvertImageToByteArray(Resources.content_tree_icon, ImageFormat.Png), "", m_AssemblyName);

                int basicId = CreateMenuItem(menuBal, menus, configId, "Configuración Básica", "", m_AssemblyName);
                // "Datos de la Empresa" also appears under "Inicializa Sistema". Because lookup is
                // by caption alone, when the caption is already in the fetched list both calls
                // return that existing Id and no second option is created under this parent.
                CreateMenuOption(menuBal, menus, basicId, "Datos de la Empresa", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAC", CLS_Image.ConvertImageToByteArray(Resources.Company_icon2, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, basicId, "Clientes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAM", CLS_Image.ConvertImageToByteArray(Resources.Group, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, basicId, "Proveedores", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAK", CLS_Image.ConvertImageToByteArray(Resources.Group, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, basicId, "Productos", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAN", CLS_Image.ConvertImageToByteArray(Resources.Order, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, basicId, "Prod-Proveedores", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAÑ", CLS_Image.ConvertImageToByteArray(Resources.Order, ImageFormat.Png), "", m_AssemblyName);
                // Uses the INTEGRADOR option type with the integrador code as path and the
                // integrador Id as the last parameter. For example, an Id of 12 gives "&USR &PASS
                // 12".
                CreateMenuOption(menuBal, menus, basicId, "Trabajadores", "", "INTEGRADOR", "eIntegradorEmployee", string.Format("&USR &PASS {0}", employeeIntegrador.Id.ToString()), CLS_Image.ConvertImageToByteArray(Resources.Group, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, basicId, "Per-Ded-Trabajador", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAO", CLS_Image.ConvertImageToByteArray(Resources.Order, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, basicId, "Configuración FIEL", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBF", CLS_Image.ConvertImageToByteArray(Resources.Company_icon2, ImageFormat.Png), "", m_AssemblyName);

                int operationId = CreateMenuItem(menuBal, menus, rootId, "Operación", "", m_AssemblyName);
                int dailyId = CreateMenuItem(menuBal, menus, operationId, "Diaria", "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, dailyId, "Importación de xml SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAA", CLS_Image.ConvertImageToByteArray(Resources.browser, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, dailyId, "Importación <2000 SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBL", CLS_Image.ConvertImageToByteArray(Resources.Globe_Download_icon, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, dailyId, "Importación de Comprobantes Empresa", "", "EXE", "Guardata.exe", "&USR &PASS GAB", CLS_Image.ConvertImageToByteArray(Resources.Globe_Download_icon, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, dailyId, "Comprobantes Importados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAB", CLS_Image.ConvertImageToByteArray(Resources.Cloud, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, dailyId, "Nóminas Importadas SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANFD 1", CLS_Image.ConvertImageToByteArray(Resources.Cloud, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, dailyId, "Comprobantes con pagos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBR 1", CLS_Image.ConvertImageToByteArray(Resources.Cloud, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, dailyId, "Auditar", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAI", CLS_Image.ConvertImageToByteArray(Resources.pic_balance, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, dailyId, "Auditar Nómina", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANEJ", CLS_Image.ConvertImageToByteArray(Resources.pic_balance, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, dailyId, "Bitácora", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAF", CLS_Image.ConvertImageToByteArray(Resources.Bitacora, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, dailyId, "Bitácora Empresa", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAJ", CLS_Image.ConvertImageToByteArray(Resources.Bitacora, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, dailyId, "Resumen de descargas", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCA", CLS_Image.ConvertImageToByteArray(Resources.Bitacora, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, dailyId, "Complementos de Pagos Emitidos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBY", CLS_Image.ConvertImageToByteArray(Resources.stamp_up, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, dailyId, "Complementos de Pagos Recibidos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBX", CLS_Image.ConvertImageToByteArray(Resources.stamp_up, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, dailyId, "Comprobantes Cancelados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCG 1", CLS_Image.ConvertImageToByteArray(Resources.Cancelled, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, dailyId, "Importación de Metadatos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCS", CLS_Image.ConvertImageToByteArray(Resources.Globe_Download_icon, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, dailyId, "Verificación Cancelados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBQ", CLS_Image.ConvertImageToByteArray(Resources.Cancelled, ImageFormat.Png), "", m_AssemblyName);

                // A third-level submenu under "Diaria"; its options carry extra numeric arguments
                // that are passed through unchanged.
                int massDownloadId = CreateMenuItem(menuBal, menus, dailyId, "Descarga Masiva WS", "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, massDownloadId, "Envio de Solicitud", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCM", CLS_Image.ConvertImageToByteArray(Resources.if_application_get_35652, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, massDownloadId, "Monitor de Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCN 1 0", CLS_Image.ConvertImageToByteArray(Resources.monitorSat, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, massDownloadId, "Descarga e Importación", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCO 1 0", CLS_Image.ConvertImageToByteArray(Resources.ImportacionDescarga, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, massDownloadId, "Descarga Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANDA 1 0 1 0", CLS_Image.ConvertImageToByteArray(Resources.DownloadSmall, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, massDownloadId, "Importación Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANDB 1 0 1 0 ", CLS_Image.ConvertImageToByteArray(Resources.Globe_Download_icon, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, massDownloadId, "Análisis de Metadatos", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCT", CLS_Image.ConvertImageToByteArray(Resources.browser, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, massDownloadId, "Fechas Analizadas", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCU", CLS_Image.ConvertImageToByteArray(Resources.Tablita, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, massDownloadId, "Historial de Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCQ", CLS_Image.ConvertImageToByteArray(Resources.HistoricalDownload, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, massDownloadId, "Paquetes Descargados", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCV", CLS_Image.ConvertImageToByteArray(Resources.Globe_Download_icon, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, massDownloadId, "Monitor Multiempresa", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCZ 1 0", CLS_Image.ConvertImageToByteArray(Resources.Multiempresa3, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, massDownloadId, "Analisis Metadatos vs Descargados", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANDJ", CLS_Image.ConvertImageToByteArray(Resources.DownloadSmall, ImageFormat.Png), "", m_AssemblyName);

                int reportsId = CreateMenuItem(menuBal, menus, rootId, "Reportes", "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, reportsId, "Resumen Anual SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAG", CLS_Image.ConvertImageToByteArray(Resources.Chart, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, reportsId, "Reporte Anual Cliente/Proveedor SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAR", CLS_Image.ConvertImageToByteArray(Resources.Reports_icon, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, reportsId, "Reporte Clientes 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAS", CLS_Image.ConvertImageToByteArray(Resources.Reports_icon, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, reportsId, "Reporte Proveedores 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAT", CLS_Image.ConvertImageToByteArray(Resources.Reports_icon, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, reportsId, "Reporte Ventas Anual", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAU", CLS_Image.ConvertImageToByteArray(Resources.Reports_icon, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, reportsId, "Reporte Compras Anual", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAV", CLS_Image.ConvertImageToByteArray(Resources.Reports_icon, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, reportsId, "Reporte Ingresos vs. Egresos", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAW", CLS_Image.ConvertImageToByteArray(Resources.Reports_icon, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, reportsId, "Reporte Ventas por Producto 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAX", CLS_Image.ConvertImageToByteArray(Resources.Reports_icon, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, reportsId, "Reporte Compras por Producto 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAY", CLS_Image.ConvertImageToByteArray(Resources.Reports_icon, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, reportsId, "Reporte Anual de Productos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBB", CLS_Image.ConvertImageToByteArray(Resources.Reports_icon, ImageFormat.Png), "", m_AssemblyName);

                int paymentsId = CreateMenuItem(menuBal, menus, reportsId, "Pagos", "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, paymentsId, "Resumen Anual de Pagos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBS 1", CLS_Image.ConvertImageToByteArray(Resources.Chart, ImageFormat.Png), "", m_AssemblyName);

                int payrollId = CreateMenuItem(menuBal, menus, reportsId, "Nómina", "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, payrollId, "Recibos de Nóminas Duplicados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBV", CLS_Image.ConvertImageToByteArray(Resources.Reports_icon, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, payrollId, "Recibos de Nóminas Excel SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBW", CLS_Image.ConvertImageToByteArray(Resources.Reports_icon, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, payrollId, "Recibos de Nóminas Importadas SAT", "Busqueda por Fecha de Pago", "EXE", m_DefaultGuardataExe, "&USR &PASS ANEW", CLS_Image.ConvertImageToByteArray(Resources.Reports_icon, ImageFormat.Png), "", m_AssemblyName);

                CreateMenuOption(menuBal, menus, reportsId, "Reporte Comprobantes SAT", "", "EXE", "Guardata.exe", "&USR &PASS GBE 1", CLS_Image.ConvertImageToByteArray(Resources.Reports_icon, ImageFormat.Png), "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, reportsId, "Reporte Empresa vs SAT Anual", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCX", CLS_Image.ConvertImageToByteArray(Resources.Reports_icon, ImageFormat.Png), "", m_AssemblyName);
                // A REPORTE option uses the int overload. Its option Id is whatever
                // CLS_Reports_BAL.GetOrCreateReportedevoluciónIVASAT returns; the same method was
                // already called in verifyDefaultReport.
                CreateMenuOption(menuBal, menus, reportsId, "Reporte Devolución IVA SAT", "", "REPORTE", CLS_Reports_BAL.GetOrCreateReportedevoluciónIVASAT(), CLS_Image.ConvertImageToByteArray(Resources.Reports_icon, ImageFormat.Png), "", m_AssemblyName);

                int processesId = CreateMenuItem(menuBal, menus, rootId, "Procesos", "", m_AssemblyName);
                CreateMenuOption(menuBal, menus, processesId, "Verificación de tablas", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAE", null, "", m_AssemblyName);
                // The LISTA option points at the initial task list, which is created or updated
                // here, and its Id becomes the option Id. SetMenuOptionInClientConfig later finds
                // this option by caption and that Id.
                CreateMenuOption(menuBal, menus, processesId, "Procesos Iniciales", "", "LISTA", CreateOrUpdateInitialTaskList(), null, "", m_AssemblyName);
                // Runs after the tree is built and rewrites older option rows to the current
                // executable and parameters.
                RepairMenu();
            }
            catch (Exception ex)
            {
                // Only the message is kept here, without a method prefix, unlike the other
                // wrappers in this class.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Updates dbDBFILE01 rows whose PARAM01 still holds the old parameter string so they
        /// launch AuditaNET.exe with the same parameters as "Nóminas Importadas SAT". The
        /// ProgramCode literal is spelled with different casing from m_AssemblyName, so whether it
        /// matches depends on the column's collation. Rows that do not match are left alone.
        /// </summary>
        private void RepairMenu()
        {
            try
            {
                StringBuilder query = new StringBuilder();
                query.AppendLine("update dbDBFILE01 set PARAM01='&USR &PASS ANFD 1', ARCHIVO01='AuditaNET.exe' where PARAM01='&USR &PASS GAW 1' and ProgramCode='Auditanet'");
                SqlHelper.ExecuteNonQuery(query.ToString(), CONFIG.EstuderConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("RepairMenu: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Builds the module ribbon page and its six groups from menu option captions. It first
        /// normalizes the page's groups and removes the two obsolete ones, then adds each group at
        /// a fixed position with its item list, and finally drops groups left without items.
        /// Exceptions are rethrown with their message only.
        /// </summary>
        private void verifyAuditaNETRibbon()
        {
            CLS_RibbonConfiguration ribbon = new CLS_RibbonConfiguration();
            try
            {
                // The whole ribbon is skipped when the license serial equals this exact literal;
                // for any other serial the page is built.
                if (CONFIG.LicenseSerial != "XXXX-XXXX-XXXX-0000")
                {
                    int pageId = ribbon.RibbonAddPage(m_AssemblyName, m_AssemblyName);
                    ribbon.RibbonFixGroupProgramCode(pageId, m_AssemblyName);
                    // Groups named "Básico" and "Configuración" are removed before the current
                    // groups are added.
                    ribbon.RibbonCleanObsoleteGroup(pageId, "Básico", m_AssemblyName);
                    ribbon.RibbonCleanObsoleteGroup(pageId, "Configuración", m_AssemblyName);

                    // The second argument is the group's position, 0 to 5 in this method. Each
                    // caption in the list must match a menu option caption exactly, including
                    // accents and the "<2000" text.
                    int groupId = ribbon.RibbonAddGroup(pageId, 0, "Importación", m_AssemblyName);
                    List<string> items = new List<string>();
                    items.Add("Importación <2000 SAT");
                    items.Add("Envio de Solicitud");
                    items.Add("Analisis Metadatos vs Descargados");
                    ribbon.RibbonAddItems(groupId, items, m_AssemblyName);
                    // The same list is given to both the add and the remove calls, so editing a
                    // caption means changing it in one place for both.
                    ribbon.RibbonRemoveMissingItems(groupId, items);

                    groupId = ribbon.RibbonAddGroup(pageId, 1, "Consultas", m_AssemblyName);
                    items = new List<string>();
                    items.Add("Comprobantes Importados SAT");
                    items.Add("Historial de Solicitudes");
                    items.Add("Auditar");
                    ribbon.RibbonAddItems(groupId, items, m_AssemblyName);
                    ribbon.RibbonRemoveMissingItems(groupId, items);

                    groupId = ribbon.RibbonAddGroup(pageId, 2, "Reportes", m_AssemblyName);
                    items = new List<string>();
                    items.Add("Resumen Anual SAT");
                    ribbon.RibbonAddItems(groupId, items, m_AssemblyName);
                    ribbon.RibbonRemoveMissingItems(groupId, items);

                    groupId = ribbon.RibbonAddGroup(pageId, 3, "Pagos", m_AssemblyName);
                    items = new List<string>();
                    items.Add("Comprobantes con pagos SAT");
                    items.Add("Resumen Anual de Pagos SAT");
                    ribbon.RibbonAddItems(groupId, items, m_AssemblyName);
                    ribbon.RibbonRemoveMissingItems(groupId, items);

                    groupId = ribbon.RibbonAddGroup(pageId, 4, "Nómina", m_AssemblyName);
                    items = new List<string>();
                    items.Add("Nóminas Importadas SAT");
                    ribbon.RibbonAddItems(groupId, items, m_AssemblyName);
                    ribbon.RibbonRemoveMissingItems(groupId, items);

                    groupId = ribbon.RibbonAddGroup(pageId, 5, "Catálogos", m_AssemblyName);
                    items = new List<string>();
                    items.Add("Clientes");
                    items.Add("Proveedores");
                    items.Add("Trabajadores");
                    ribbon.RibbonAddItems(groupId, items, m_AssemblyName);
                    ribbon.RibbonRemoveMissingItems(groupId, items);

                    // Runs after all groups are filled, so it removes only groups that ended up
                    // with no items, such as the obsolete ones.
                    ribbon.RibbonRemoveEmptyGroups(pageId);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Writes the embedded background PNG to the process's current directory if no file exists
        /// there, then registers that path in the client configuration. The path depends on
        /// Environment.CurrentDirectory, not on the executable's folder. The second File.Exists
        /// check skips registration if the write did not produce the file. The method returns true
        /// on every path that does not throw.
        /// </summary>
        private bool InstallBackgroundImage()
        {
            string fileName = "auditanetBackground.png";
            string filePath = Path.Combine(Environment.CurrentDirectory, fileName);
            if (!File.Exists(filePath))
            {
                byte[] imageBytes = CLS_Image.ConvertImageToByteArray(Resources.auditanetBackground, ImageFormat.Png);
                CLS_FileAccess.WriteFile(filePath, imageBytes);
            }
            if (File.Exists(filePath))
            {
                new CLS_ClientConfiguration().InstallBackgroundImage(filePath);
            }
            return true;
        }

        /// <summary>
        /// Makes sure the print formats, cubes and report definitions the module uses exist.
        /// Besides the SAT and company voucher formats, it asks the report, maestra, pagos
        /// conciliados, diesel and accounting BALs to get or create their reports. The maestra
        /// generic reports all receive the same field-name objects and the value 1 as their first
        /// argument.
        /// </summary>
        private void verifyDefaultReport()
        {
            new CLS_gComproanteSAT_BAL().GetOrCreateDefaultFormatPrint();
            new GuardataBL.CLS_gComprobanteBAL().GetOrCreateDefaultFormatPrint();
            CLS_ReciboSAT_BAL reciboSat = new CLS_ReciboSAT_BAL();
            reciboSat.GetOrCreateDefaultFormatPrint();
            new GuardataBL.CLS_ReciboBAL().GetOrCreateDefaultFormatPrint();
            CLS_Reports_BAL reports = new CLS_Reports_BAL();
            reports.getOrCreateReportProducts();
            reports.CreateProductsCube();
            reports.GetOrCreateResumenMensual();
            reports.GetOrCreateResumenAnual();
            reports.GetOrCreateResumenAnualPagos();
            reports.GetOrCreateResumenAnualPagos2();
            reports.GetOrCreateReporteAuditoria();
            reports.getOrCreateReportComparativoClient();
            reports.getOrCreateReportComparativoSupplier();
            reports.GetOrCreateUpdatePaymentId();
            reports.GetOrCreateReporteAuditoria2();
            reports.GetOrCreateResumenMensualCancelados();

            GuardataBL.CLS_gMaestraBAL maestra = new GuardataBL.CLS_gMaestraBAL();
            maestra.GetOrCreateGetGenericPayments(1);
            // Field-name objects are created once and shared by all generic maestra report
            // builders that follow, so a change to a field name class affects every report built
            // below.
            AuditaEO.CLS_gMaestraSATFieldNames maestraFields = new AuditaEO.CLS_gMaestraSATFieldNames();
            AuditaEO.CLS_gComprobanteSATFieldNames comprobanteFields = new AuditaEO.CLS_gComprobanteSATFieldNames();
            AuditaEO.CLS_gComprobanteDetalleSATFieldNames detalleFields = new AuditaEO.CLS_gComprobanteDetalleSATFieldNames();
            AuditaEO.CLS_RecbioSATFieldNames reciboFields = new AuditaEO.CLS_RecbioSATFieldNames();
            AuditaEO.Complementos.Pagos.CLS_PagoSATFieldsName pagoFields = new AuditaEO.Complementos.Pagos.CLS_PagoSATFieldsName();
            AuditaEO.Complementos.Pagos.CLS_DoctoRelacionadoSATFieldsName doctoFields = new AuditaEO.Complementos.Pagos.CLS_DoctoRelacionadoSATFieldsName();

            maestra.GetOrCreateGetGenericRecibosDuplicados(1, maestraFields, comprobanteFields, reciboFields);
            maestra.GetOrCreateGetGenericGetNominaExcel(1, maestraFields, comprobanteFields, reciboFields);
            maestra.GetOrCreateGenericPagosProveedoresClientes(1, "Proveedores", maestraFields, pagoFields, doctoFields);
            maestra.GetOrCreateGenericPagosProveedoresClientes(1, "Clientes", maestraFields, pagoFields, doctoFields);
            maestra.GerCreateGenericComprobantes(1, maestraFields, comprobanteFields);
            reports.GetOrCreateReporteAuditoria3();
            maestra.GetOrCreateGetReporteFacturasDetallado(1, maestraFields, comprobanteFields, detalleFields);
            maestra.GetOrCreateGetReporteFacturasResumen(1, maestraFields, comprobanteFields);
            maestra.GetOrCreateGetReporteGetVentasCliente_100(1, maestraFields, comprobanteFields);
            maestra.GetOrCreateGetReporteGetComprasProveedor_100(1, maestraFields, comprobanteFields);
            maestra.GetOrCreateGetReporteGetComprasProducto_100(1, maestraFields, comprobanteFields, detalleFields);
            maestra.GetOrCreateGetReporteGetVentasProducto_100(1, maestraFields);
            maestra.GetOrCreateGetReporteGetFacturasDuplicadas(1, maestraFields);
            maestra.GetOrCreateGetReporteVentasAnualGeneric(1, maestraFields, comprobanteFields);
            maestra.GetOrCreateGetReporteComprasAnualGeneric(1, maestraFields, comprobanteFields);
            maestra.GetOrCreateReportVentasCliente8020Generic(1, maestraFields);
            maestra.GetOrCreateReportComprasProveedores8020Generic(1, maestraFields, comprobanteFields);
            maestra.GetOrCreateReportComprasProductos8020Generic(1, maestraFields, comprobanteFields, detalleFields);
            maestra.GetOrCreateReportIngresosVsEgresosGeneric(1);
            maestra.GetOrCreateReportVentasProducto8020Generic(1, maestraFields, detalleFields);
            maestra.GetOrCreateReportProductsAnual2Generic(1, maestraFields, comprobanteFields, detalleFields);
            maestra.GetCreateClientSupplierCube(1, maestraFields);
            maestra.GetOrCreateReportDashBoardEmpresasVsSATAnual();
            maestra.GetOrCreateGenericFacturasPagosProveedoresClientes(1, "Proveedores", maestraFields, pagoFields, doctoFields);
            maestra.GetOrCreateGenericFacturasPagosProveedoresClientes(1, "Clientes", maestraFields, pagoFields, doctoFields);

            reports.GetOrCreateReporteAuditoriaFenreVik();
            reports.GetOrCreateReporteComprobantesDetalladoSAT();
            reports.GetOrCreateReporteAuditoriaNomina();
            reports.GetOrCreateReporteAuditoriaConImpuestos();
            reciboSat.GetOrCreateReportReporteNominasImportadasSAT();

            ERP.CLS_PagoConciliado_BAL pagoConciliado = new ERP.CLS_PagoConciliado_BAL();
            pagoConciliado.GetOrCreateReportPagosERPConciliados();
            pagoConciliado.GetOrCreateReportPagosERPNoEmitidos();
            pagoConciliado.GetOrCreateReportPagosERPEstatusRFC();
            pagoConciliado.GetOrCreateReportFacturasERPNoEmitidosComplementarios();

            CalculoDiesel.CLS_CuotaDiesel_BAL cuotaDiesel = new CalculoDiesel.CLS_CuotaDiesel_BAL();
            CalculoDiesel.CLS_CuotaAnualDiesel_BAL cuotaAnualDiesel = new CalculoDiesel.CLS_CuotaAnualDiesel_BAL();
            cuotaDiesel.GetOrCreateReportCalculoDiesel();
            cuotaAnualDiesel.GetOrCreateReportCalculoDieselAnual();
            // Static call; the menu step calls it again later and uses its return value as the
            // REPORTE option Id.
            CLS_Reports_BAL.GetOrCreateReportedevoluciónIVASAT();

            ContabilidadElectronica.CLS_CatalogoCuenta_BAL catalogoCuenta = new ContabilidadElectronica.CLS_CatalogoCuenta_BAL();
            catalogoCuenta.GetOrCreateReportCatalogoCuenta();
            ContabilidadElectronica.CLS_BalanzaComprobacion_BAL balanza = new ContabilidadElectronica.CLS_BalanzaComprobacion_BAL();
            balanza.GetOrCreateReportBalanzaComprobacion();
        }

        private void verifyDashboards()
        {
            new CLS_DashboardDefaultBAL();
            new CalculoDiesel.CLS_CuotaAnualDiesel_BAL();
        }

        /// <summary>
        /// Verifies the stored procedures of the SAT and company recibos, the report BAL, ERP
        /// payments, conciliated payments and gMaestraSAT. It runs after the report step and before
        /// the function step.
        /// </summary>
        private void verifyDefaultStoredProcedures()
        {
            new CLS_ReciboSAT_BAL().VerifyDefaultStored();
            new GuardataBL.CLS_ReciboBAL().VerifyDefaultStored();
            CLS_Reports_BAL reports = new CLS_Reports_BAL();
            reports.VerifyDefaultProcedures();
            ERP.CLS_PagosERP_BAL pagosErp = new ERP.CLS_PagosERP_BAL();
            pagosErp.VerifyDefaultStored();
            pagosErp.VerifyStoredProcedureComparativa();
            pagosErp.VerifyStoredProcedurePagosSAT();
            pagosErp.VerifyStoredProcedurePagosERPNoEmitidos();
            pagosErp.VerifyStoredProcedureFacturasNoEmitidosComplementarios();
            pagosErp.VerifyStoredProcedureResumidoAnualPagos();
            pagosErp.VerifyStoredProcedureERPPagosEjecutivo();
            ERP.CLS_PagoConciliado_BAL pagoConciliado = new ERP.CLS_PagoConciliado_BAL();
            pagoConciliado.VerifyStoredProcedureConciliacionPagosSAT();
            pagoConciliado.VerifyStoredProcedureConciliacionPagosParcialidadSAT();
            pagoConciliado.verifyDefaultStoredProcedures();
            CLS_gMaestraSAT_BAL maestraSat = new CLS_gMaestraSAT_BAL();
            maestraSat.VerifyStoredProcedureComprobantesSAT();
        }

        /// <summary>
        /// Verifies the default SQL functions of the company recibo and maestra BALs.
        /// </summary>
        private void verifyDefaultFunctions()
        {
            new GuardataBL.CLS_ReciboBAL().VerifyDefaultFunctions();
            new GuardataBL.CLS_gMaestraBAL().VerifyDefaultFunctions();
        }

        /// <summary>
        /// Runs the gMaestraSAT NUM_DOC script on the book connection with a 3600-second timeout;
        /// any exception is caught and discarded, so a failure leaves no trace.
        /// </summary>
        private void AltergMaestraSATNUM_DOCs()
        {
            try
            {
                SqlHelper.ExecuteDatatable(Resources.script_gMaestraSAT_NUM_DOCs, CONFIG.CONN_STRING_BOOK, 3600);
            }
            catch
            {
            }
        }

        /// <summary>
        /// Sets the WebBrowser emulation value under HKEY_CURRENT_USER for the process named after
        /// GetAssemblyName plus ".exe", creating the FEATURE_BROWSER_EMULATION key if it is
        /// missing. Writing under the current user does not need machine-wide rights. The method
        /// returns true on every path that does not throw.
        /// </summary>
        private bool FixIEBrowserEmulator()
        {
            RegistryKey key = Registry.CurrentUser.OpenSubKey("SOFTWARE\\Microsoft\\Internet Explorer\\Main\\FeatureControl\\FEATURE_BROWSER_EMULATION", true);
            if (key == null)
            {
                key = Registry.CurrentUser.CreateSubKey("SOFTWARE\\Microsoft\\Internet Explorer\\Main\\FeatureControl\\FEATURE_BROWSER_EMULATION");
            }
            // The string "9000" is stored as a 32-bit DWORD; RegistryKey converts it to a number
            // because of RegistryValueKind.DWord.
            key.SetValue(string.Format("{0}.exe", GetAssemblyName()), "9000", RegistryValueKind.DWord);
            key.Close();
            return true;
        }

        /// <summary>
        /// Creates the indexes on the SAT voucher, recibo, maestra and product tables, updating the
        /// wait form text between the slow steps. It opens its own wait form at the start and
        /// always closes it in finally, whether or not an index step throws.
        /// </summary>
        private void CreaIndicesATablas()
        {
            try
            {
                SplashScreenManager.ShowForm(new Form(), typeof(WaitForm1), true, true, false);
                // Each description update checks Default and visibility first, because the form
                // may not have appeared or may already have been closed by another step.
                if (SplashScreenManager.Default != null)
                {
                    if (!SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.ShowWaitForm();
                    }
                    SplashScreenManager.Default.SetWaitFormDescription("Creando los índices para las tablas...");
                }
                CLS_gComproanteSAT_BAL comprobanteSat = new CLS_gComproanteSAT_BAL();
                comprobanteSat.CreateIdgMaestraIndex();
                if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                {
                    SplashScreenManager.Default.SetWaitFormDescription("Creando indice relacion NC...");
                }
                comprobanteSat.CreateIndexComprobanteCFDIRelacionado();
                CLS_ReciboSAT_BAL reciboSat = new CLS_ReciboSAT_BAL();
                reciboSat.CreateIdComprobanteIndex();
                reciboSat.CreateClaveNominaIndex();
                CLS_gMaestraSAT_BAL maestraSat = new CLS_gMaestraSAT_BAL();
                CLS_ProductBAL product = new CLS_ProductBAL();
                maestraSat.CreateAnioMesOrigenIndex();
                if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                {
                    SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Resumen Anual...");
                }
                maestraSat.CreateResumenAnualIndex();
                if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                {
                    SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Comprobantes Importados...");
                }
                maestraSat.CreateComprobantesImportadosIndex();
                if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                {
                    SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Comprobantes Con Pago...");
                }
                maestraSat.CreateComprobantesConPagoIndex();
                if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                {
                    SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Productos...");
                }
                // The product index is created on the book connection string passed in explicitly.
                product.CreateIndexProductosNUM_DOCAndClave(CONFIG.CONN_STRING_BOOK);
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                // Closes the wait form even after an error, so the caller's later progress updates
                // find no visible form unless they show it again.
                if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                {
                    SplashScreenManager.Default.CloseWaitForm();
                }
            }
        }

        /// <summary>
        /// Runs the final detail, comercio exterior and payment field checks just before the commit
        /// in ExecuteAssemblyBookStructure.
        /// </summary>
        private void VerifyFields()
        {
            new CLS_gComproanteSAT_BAL().VerifyDetailFields();
            new Complementos.ComercioExterior.CLS_ComercioExteriorSAT_BAL().VerifyFieldsComercioExterior();
            new CLS_ComplementosPagosSATBAL().AlterFieldsPagos();
        }

        /// <summary>
        /// Gets the task list with code "InitialProcesses", or a new one, and sets its name,
        /// description and silent mode. It may add the client's current startup option and always
        /// makes sure the AuditaNET verification item is present. It saves only when the list is
        /// new or an item was added, and returns the list Id. It is called twice per install run,
        /// from the menu step and from SetMenuOptionInClientConfig.
        /// </summary>
        private int CreateOrUpdateInitialTaskList()
        {
            try
            {
                CLS_TaskList taskList = new CLS_TaskList();
                CLS_TaskListInfo filter = new CLS_TaskListInfo() { Code = "InitialProcesses" };
                List<CLS_TaskListInfo> existingLists = taskList.FindBy(filter);
                if (existingLists != null && existingLists.Count > 0)
                {
                    // When lists with this code exist, the first match is reloaded by Id;
                    // otherwise the new, unsaved object with Id 0 is used.
                    taskList = new CLS_TaskList(existingLists[0].Id);
                }
                if (taskList.ListDetail == null)
                {
                    taskList.ListDetail = new List<CLS_TaskItemInfo>();
                }
                taskList.Code = filter.Code;
                taskList.Name = "Procesos Iniciales";
                taskList.Description = "Lista de procesos que serán ejecutados al inicializar Minetra.";
                taskList.IsSilenceMode = true;
                bool modified = false;
                // The client's configured startup option. A value of 0 or less means there is
                // none, and no client item is considered.
                int clientOptionId = new CLS_ClientConfiguration().GetOptionType();
                CLS_OptionType optionType = new CLS_OptionType();
                int exeTypeId = optionType.GetId("EXE");
                if (clientOptionId > 0)
                {
                    CLS_MenuOptionInfo menuOption = new CLS_MENU_FILE().GetMenuOption(clientOptionId);
                    CLS_TaskItemInfo clientItem = new CLS_TaskItemInfo();
                    clientItem.ItemTypeId = menuOption.ItemType;
                    // For EXE options the item stores parameters and executable path; for any
                    // other type it stores the long and short descriptions. For the "Procesos
                    // Iniciales" LISTA option this gives the list Id and the caption.
                    clientItem.ItemParam = clientItem.ItemTypeId == exeTypeId ? menuOption.Parameters : menuOption.LongDescription;
                    clientItem.ItemDescription = clientItem.ItemTypeId == exeTypeId ? menuOption.FileFullPath : menuOption.ShortDescription;
                    int listTypeId = optionType.GetId("LISTA");
                    // After SetMenuOptionInClientConfig points the client at this list's menu
                    // option, the option's ShortDescription equals the list name, so the list is
                    // never added to itself.
                    if (clientItem.ItemDescription.Trim() != taskList.Name.Trim())
                    {
                        // The client item is added only if it does not point at this list's Id, is
                        // not a LISTA, and is not already present with the same type, parameter
                        // and description. For example, a configured EXE startup option is folded
                        // in once, and later runs find it and skip it.
                        if (clientItem.ItemParam.Trim() != taskList.Id.ToString()
                            && clientItem.ItemTypeId != listTypeId
                            && taskList.ListDetail.Find(x => x.ItemTypeId == clientItem.ItemTypeId && x.ItemParam == clientItem.ItemParam && x.ItemDescription == clientItem.ItemDescription) == null)
                        {
                            taskList.ListDetail.Add(clientItem);
                            modified = true;
                        }
                    }
                }
                // The verification item runs AuditaNET.exe with "&USR &PASS ANDE 1"; it is matched
                // on all three fields, so it is added only once.
                CLS_TaskItemInfo verificationItem = new CLS_TaskItemInfo() { ItemTypeId = exeTypeId, ItemParam = "&USR &PASS ANDE 1", ItemDescription = m_DefaultGuardataExe };
                if (taskList.ListDetail.Find(x => x.ItemTypeId == verificationItem.ItemTypeId && x.ItemParam == verificationItem.ItemParam && x.ItemDescription == verificationItem.ItemDescription) == null)
                {
                    taskList.ListDetail.Add(verificationItem);
                    modified = true;
                }
                // Saves when the list is new or changed. For example, a first run has Id 0, adds
                // the verification item and saves. A later run with nothing new returns the
                // existing Id without writing.
                return taskList.Id > 0 && !modified ? taskList.Id : taskList.SaveTaskList();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CreateOrUpdateInitialTaskList: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Points the client configuration's OptionTypeId at the "Procesos Iniciales" menu option,
        /// so the initial task list becomes the client's configured option. It runs after the menu
        /// step has created that option. Failures are rethrown with a method prefix.
        /// </summary>
        private void SetMenuOptionInClientConfig()
        {
            try
            {
                int listTypeId = new CLS_OptionType().GetId("LISTA");
                CLS_MENU_FILE menuFile = new CLS_MENU_FILE();
                // The filter's LongDescription is the task list Id. Computing it calls
                // CreateOrUpdateInitialTaskList, which reads the current client option and can
                // fold it into the list before the configuration is changed.
                CLS_MenuOptionInfo filter = new CLS_MenuOptionInfo() { ItemType = listTypeId, ShortDescription = "Procesos Iniciales", LongDescription = CreateOrUpdateInitialTaskList().ToString() };
                List<CLS_MenuOptionInfo> options = menuFile.FindBy(filter, false);
                CLS_ClientConfiguration clientConfiguration = new CLS_ClientConfiguration();
                CLS_EstuderConfigurationInfo config = clientConfiguration.GetConfig();
                // Saves only when an option was found and the configured id differs, so an
                // already-correct configuration is not rewritten; with no match nothing changes.
                if (options != null && options.Count > 0 && config.OptionTypeId != options[0].MenuId)
                {
                    config.OptionTypeId = options[0].MenuId;
                    clientConfiguration.Save(config);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("SetMenuOptionInClientConfig: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Returns the Id of the first entry in Menus whose OptionName equals the config's
        /// OptionName; otherwise creates the item from both config objects. A null list always
        /// creates.
        /// </summary>
        public int CreateMenuItem(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, CLS_MenuInfo MenuConfig, CLS_MenuOptionInfo OptionConfig)
        {
            if (Menus != null)
            {
                CLS_MenuInfo existing = Menus.Find(x => x.OptionName == MenuConfig.OptionName);
                if (existing != null)
                {
                    return existing.Id;
                }
            }
            return MenuBAL.CreateMenuItem(MenuConfig, OptionConfig);
        }

        /// <summary>
        /// Same caption lookup as the other helpers: a match anywhere in Menus, whatever its
        /// parent, returns that entry's Id, and only on no match is a new item created under
        /// ParentId.
        /// </summary>
        public int CreateMenuItem(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string ProgramCode)
        {
            if (Menus != null)
            {
                CLS_MenuInfo existing = Menus.Find(x => x.OptionName == Caption);
                if (existing != null)
                {
                    return existing.Id;
                }
            }
            return MenuBAL.CreateMenuItem(ParentId, Caption, Description, ProgramCode);
        }

        /// <summary>
        /// Option variant whose target is an Id, as used for REPORTE and LISTA options. A caption
        /// match returns the existing Id unchanged, so its target Id is not updated even if
        /// OptionId differs.
        /// </summary>
        public int CreateMenuOption(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string OptionType, int OptionId, byte[] Icon, string UrlDocumentation, string ProgramCode)
        {
            if (Menus != null)
            {
                CLS_MenuInfo existing = Menus.Find(x => x.OptionName == Caption);
                if (existing != null)
                {
                    return existing.Id;
                }
            }
            return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType, OptionId, Icon, UrlDocumentation, ProgramCode, "");
        }

        /// <summary>
        /// Option variant whose target is an executable or integrador path plus parameters. As with
        /// the others, an existing caption wins, so changed paths or parameters for an existing
        /// option are not written here.
        /// </summary>
        public int CreateMenuOption(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string OptionType, string AssemblyPath, string Parameters, byte[] Icon, string UrlDocumentacion, string ProgramCode)
        {
            if (Menus != null)
            {
                CLS_MenuInfo existing = Menus.Find(x => x.OptionName == Caption);
                if (existing != null)
                {
                    return existing.Id;
                }
            }
            return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType, AssemblyPath, Parameters, Icon, UrlDocumentacion, ProgramCode, "");
        }

        /// <summary>
        /// Creates four linked objects only when each is missing: a SQL report of suppliers in
        /// gMaestraSAT that have no supplier row, a read-only subset sourced from that report, a
        /// stored procedure that inserts those suppliers, and a SubSet toolbar button that runs the
        /// procedure against the subset. Existing objects are reused by name or code and are not
        /// updated.
        /// </summary>
        private void creaProcedimiento_gMaestraVSeSupplier()
        {
            CLS_MAESTRA maestra = new CLS_MAESTRA();
            // Physical table names are resolved from the book names and concatenated into the SQL
            // text when it is created. A report or procedure that already exists keeps the text it
            // was saved with.
            string comprobanteTable = maestra.GetHeaderTableName("gComprobanteSATENC");
            string supplierTable = maestra.GetHeaderTableName("eSupplier");

            int reportId = 0;
            string reportName = "rpt_gMaestraVSeSupplier";
            CLS_ReportBAL reportBal = new CLS_ReportBAL();
            CLS_ReportInfo report = reportBal.GetReport(reportName);
            // The report is found by name. If saving a new one leaves Id at 0, reportId stays 0
            // and the subset below is created with SourceId 0.
            if (report == null)
            {
                // Lists each RFC once from gMaestraSAT rows with origin PROVEEDORES and NUM_DOC
                // above 0 that have no supplier row with the same RFC and NUM_DOC above 0, taking
                // the MAX of name and address fields per RFC.
                string reportQuery = "SELECT DISTINCT(GM.RFCEMISORSAT) RFCGMAESTRA, MAX(GM.RAZONSOCIALEMISORSAT) RAZONSOCIALEMISORSAT, MAX(ISNULL(GCOMP.EMISORCALLESAT, '')) EMISORCALLESAT, MAX(ISNULL(GCOMP.EMISORCOLONIASAT, '')) EMISORCOLONIASAT, MAX(ISNULL(GCOMP.EMISORNOEXTERIORSAT, '')) EMISORNOEXTERIORSAT, MAX(ISNULL(GCOMP.EMISORMUNICIPIOSAT, '')) EMISORMUNICIPIOSAT, MAX(ISNULL(GCOMP.RECEPTORCODIGOPOSTALSAT, '')) RECEPTORCODIGOPOSTALSAT, MAX(ISNULL(GCOMP.EMISORESTADOSAT, '')) EMISORESTADOSAT, MAX(ISNULL(GCOMP.EMISORPAISSAT, '')) EMISORPAISSAT FROM GMAESTRASAT GM INNER JOIN " + comprobanteTable + " GCOMP ON (GCOMP.IDGMAESTRASAT = GM.NUM_DOC) LEFT JOIN " + supplierTable + " ES ON (ES.RFC = GM.RFCEMISORSAT) AND ES.NUM_DOC > 0 WHERE GM.ORIGENSAT = 'PROVEEDORES' AND ES.RFC IS NULL AND GM.NUM_DOC > 0 GROUP BY GM.RFCEMISORSAT; ";
                report = new CLS_ReportInfo();
                report.Name = reportName;
                report.Description = "Reporte para mostrar que proveedores estando en gMaestraSAT no se encuentran en el Book eSupplier.";
                report.ReportType = CLS_ReportInfo.eReportType.SQL;
                report.SQLStatement = reportQuery;
                reportBal.Save(report, null);
                if (report.Id > 0)
                {
                    reportId = report.Id;
                }
            }
            else
            {
                reportId = report.Id;
            }

            int subsetId = 0;
            string subsetCode = "subset_gMaestraVSeSupplier";
            CLS_SubSet subSetBal = new CLS_SubSet();
            CLS_SubsetInfo subset = subSetBal.GetSubSetConfiguration(subsetCode);
            // A new subset is read-only, with no edit or new rows, and shows the Excel and preview
            // buttons; its Id goes into the button's IdConfiguration.
            if (subset == null)
            {
                subset = new CLS_SubsetInfo();
                subset.AllowEdit = false;
                subset.AllowNew = false;
                subset.ReadOnly = true;
                subset.Code = subsetCode;
                subset.DisplayEmailButton = false;
                subset.DisplayExcelButton = true;
                subset.DisplayPreviewButton = true;
                subset.SourceId = reportId;
                subset.SourceType = CLS_SubsetInfo.eSubSetSourceType.Report;
                subset.Title = "PROVEEDORES FALTANTES";
                subsetId = subSetBal.Save(subset);
            }
            else
            {
                subsetId = subset.Id;
            }

            int procedureId = 0;
            string procedureName = "process_gMaestraVSeSupplier";
            CLS_ProceduresDbBAL proceduresBal = new CLS_ProceduresDbBAL();
            CLS_ProceduresDbInfo procedure = proceduresBal.GetEntityObjectsByName(procedureName);
            CLS_ProgramParametersBAL parametersBal = new CLS_ProgramParametersBAL();
            // The procedure is found by name. On creation it is saved with one output parameter,
            // @RESULT, which the body sets to 'FINALIZADO' at the end.
            if (procedure == null)
            {
                // The body reads the supplier block key, opens a cursor over the same
                // missing-supplier query, and handles each RFC in its own transaction. It reads
                // FOL_ACT as the new NUM_DOC, inserts the supplier and sets FOL_ACT to that value
                // plus one. For example, FOL_ACT 57 gives NUM_DOC 57 and leaves 58. A failing row
                // is rolled back and the cursor moves on. Quotes are doubled in the RFC and
                // replaced by spaces elsewhere, and the razón social fills both name columns.
                string procedureBody =
                    "/* OBTENEMOS EL CONTADOR MAXIMO DE ESUPPLIER */ DECLARE @CVE_BLOQ VARCHAR(10); SET @CVE_BLOQ = (SELECT CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ = 'ESUPPLIER'); /* DECLARACION DE VARIABLES PARA USARLAS MAS ADELANTE */ DECLARE @RFC VARCHAR(20), @RAZONSOCIAL NVARCHAR(300), @CALLE NVARCHAR(500), @COLONIA NVARCHAR(300), @NOEXTERIOR NVARCHAR(300), @MUNICIPIO NVARCHAR(300), @CODIGOPOSTAL VARCHAR(100), @ESTADO NVARCHAR(300), @PAIS NVARCHAR(300), @NUM_DOC VARCHAR(10), @SQLQUERY NVARCHAR(MAX),@SQLQUERY_SUPPLIER NVARCHAR(MAX); /* CREAMOS Y EJECUTAMOS UN QUERY DINAMICO CON LOS NOMBRES DE TABLAS ENCONTRADOS ANTERIORMENTE */ SET @SQLQUERY = 'DECLARE ESUPPLIER_MISSING CURSOR FOR SELECT DISTINCT(GM.RFCEMISORSAT) RFCGMAESTRA, MAX(ISNULL(GM.RAZONSOCIALEMISORSAT, '''')) RAZONSOCIALEMISORSAT, MAX(ISNULL(GCOMP.EMISORCALLESAT, '''')) EMISORCALLESAT, MAX(ISNULL(GCOMP.EMISORCOLONIASAT, '''')) EMISORCOLONIASAT, MAX(ISNULL(GCOMP.EMISORNOEXTERIORSAT, '''')) EMISORNOEXTERIORSAT, MAX(ISNULL(GCOMP.EMISORMUNICIPIOSAT, '''')) EMISORMUNICIPIOSAT, MAX(ISNULL(GCOMP.RECEPTORCODIGOPOSTALSAT, '''')) RECEPTORCODIGOPOSTALSAT, MAX(ISNULL(GCOMP.EMISORESTADOSAT, '''')) EMISORESTADOSAT, MAX(ISNULL(GCOMP.EMISORPAISSAT, '''')) EMISORPAISSAT FROM GMAESTRASAT GM INNER JOIN " + comprobanteTable + " GCOMP ON (GCOMP.IDGMAESTRASAT = GM.NUM_DOC) LEFT JOIN " + supplierTable + " ES ON (ES.RFC = GM.RFCEMISORSAT) AND ES.NUM_DOC > 0 WHERE GM.ORIGENSAT = ''PROVEEDORES'' AND ES.RFC IS NULL AND GM.NUM_DOC > 0 GROUP BY GM.RFCEMISORSAT;'; EXEC SP_EXECUTESQL @SQLQUERY; "
                    + "/* INICIAMOS EL CURSOR*/ OPEN ESUPPLIER_MISSING; FETCH NEXT FROM ESUPPLIER_MISSING INTO @RFC, @RAZONSOCIAL, @CALLE, @COLONIA, @NOEXTERIOR, @MUNICIPIO, @CODIGOPOSTAL, @ESTADO, @PAIS; WHILE @@FETCH_STATUS = 0 BEGIN BEGIN TRY BEGIN TRANSACTION; /* OBTENEMOS EL MAX DE NUM_DOC*/ SET @NUM_DOC = (SELECT FOL_ACT FROM DBCONF_BLOQ WHERE DES_BLOQ = 'ESUPPLIER' AND ESTATUS = 'A'); "
                    + "/* INSERTAMOS EN ESUPPLIER */ SET @SQLQUERY_SUPPLIER = 'INSERT INTO " + supplierTable + " (CVE_BLOQ, NUM_DOC, USUARIO, RFC, NOMBRECOMERCIAL, RAZONSOCIAL, CALLE, COLONIA, NOEXTERIOR, MUNICIPIO, CODIGOPOSTAL, ESTADO, PAIS) VALUES (' + @CVE_BLOQ + ', ' + @NUM_DOC + ', ''LORVAVEX'', ''' + REPLACE(@RFC,'''','''''') + ''', ''' + REPLACE(@RAZONSOCIAL,'''',' ') + ''', ''' + REPLACE(@RAZONSOCIAL,'''',' ') + ''', ''' + REPLACE(@CALLE,'''',' ') + ''', ''' + REPLACE(@COLONIA,'''',' ') + ''', ''' + REPLACE(@NOEXTERIOR,'''',' ') + ''', ''' + REPLACE(@MUNICIPIO,'''',' ') + ''', ''' + REPLACE(@CODIGOPOSTAL,'''',' ') + ''', ''' + REPLACE(@ESTADO,'''',' ') + ''', ''' + REPLACE(@PAIS,'''',' ') + ''');'; EXEC SP_EXECUTESQL @SQLQUERY_SUPPLIER; "
                    + "/* ACTUALIZAMOS DBCONF_BLOQ */ UPDATE DBCONF_BLOQ SET FOL_ACT = @NUM_DOC + 1 WHERE DES_BLOQ = 'ESUPPLIER' AND ESTATUS = 'A'; "
                    + "COMMIT TRANSACTION; END TRY BEGIN CATCH ROLLBACK TRANSACTION; END CATCH "
                    + "FETCH NEXT FROM ESUPPLIER_MISSING INTO @RFC, @RAZONSOCIAL, @CALLE, @COLONIA, @NOEXTERIOR, @MUNICIPIO, @CODIGOPOSTAL, @ESTADO, @PAIS; END; CLOSE ESUPPLIER_MISSING; DEALLOCATE ESUPPLIER_MISSING; "
                    + "SET @RESULT = 'FINALIZADO';";
                procedure = new CLS_ProceduresDbInfo();
                procedure.Code = "gMaestraVSeSupplier";
                procedure.Description = "Inserta en el Book eSupplier, proveedores faltantes que se encuentren en gMaestraSAT.";
                procedure.Name = procedureName;
                procedure.StoredProcedure = procedureBody;
                procedureId = proceduresBal.Save(procedure);
                if (procedureId > 0)
                {
                    // Declares @RESULT as a read-only, optional output text parameter with default
                    // "INICIARPROCESO"; it is saved only when the procedure itself was saved with
                    // a positive Id.
                    int parameterId = parametersBal.Save(new CLS_ProgramParametersInfo() { ProcedureId = procedureId, Name = "@RESULT", Description = "Mensaje de respuesta.", FieldType = "TEXTO", Comparator = "=", DefaultValue = "INICIARPROCESO", Type = "SALIDA", EnvironmentVariable = 0, Mandatory = false, Read_Only = true });
                    // The saved procedure is reloaded by Id and that stored object, not the
                    // locally built one, is passed to UpdateBaseStoredProcedure.
                    procedure = proceduresBal.GetEntityObjects(procedureId);
                    parametersBal.GetEntityObjectsList(parameterId);
                    proceduresBal.UpdateBaseStoredProcedure(procedure);
                }
            }
            else
            {
                procedureId = procedure.Id;
            }

            // The button is identified by program name, section and prompt, built from the SubSet
            // and Toolbar enum names; changing the prompt text creates a second button on the next
            // run.
            string programName = CLS_ButtonInfo.eProgramName.SubSet.ToString();
            string sectionName = CLS_ButtonInfo.eSectionProgramName.Toolbar.ToString();
            string prompt = "Actualizar Proveedores";
            CLS_Button buttonBal = new CLS_Button();
            CLS_ButtonInfo button = buttonBal.GetEntityObject(programName, sectionName, prompt);
            // A new button runs the procedure as a StoredProcedure process and refreshes after
            // execution. An existing button keeps its old procedure and subset Ids even if those
            // objects were recreated.
            if (button == null)
            {
                button = new CLS_ButtonInfo();
                button.ProgramName = programName;
                button.ProgramSectionName = sectionName;
                button.Prompt = prompt;
                button.Description = "Proceso para sincronizar los proveedores de gMaestraSAT con el Book eSupplier";
                button.ProcessType = CLS_ButtonInfo.eType.StoredProcedure;
                button.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.ProcedureDB;
                button.UpdateAfterExecution = true;
                button.Enabled = true;
                button.OptionTypeId = procedureId.ToString();
                button.IdConfiguracion = subsetId;
                button.Id = buttonBal.Save(button);
            }
        }
    }
}
