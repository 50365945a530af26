/*
 * Registers this satellite with the host eBook framework and brings its database and user
 * interface up to date. GetDefaultBookStruct hands back the book structures, each tagged with the
 * m_AssemblyName program code. ExecuteAssemblyBookStructure first runs the base implementation.
 * Then, behind a DevExpress wait form, it seeds catalogs, reports, subsets, integradores, stored
 * procedures and functions, alters tables and builds indexes. Last it installs the menu, ribbon,
 * background image, permissions and a per-user browser emulation registry value. The private steps
 * share no instance fields; they are linked by the program code, by menu captions that the ribbon
 * reuses, and by the initial task list Id that both a menu option and the client configuration
 * point to.
 */
using LORVAVEX.MINETRA.CoreFoundation.Estuder;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.Satelites.Facturak.Business;
using LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.EVRERA.GLOBAL.PageControl;
using System;
using System.Collections.Generic;
using System.Drawing;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The public overrides are the framework hooks: identity (name, description, icon, web
    /// address), the book structure list, and the install or upgrade routine. The public
    /// CreateMenuItem and CreateMenuOption helpers make menu creation repeatable by returning an
    /// existing entry that has the same caption.
    /// </summary>
    public class ChkAuditaNET : LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure
    {
        /// <summary>
        /// Program code stamped on every book structure, menu entry, ribbon page, group and item
        /// created here. The menu snapshot in verifyAuditaNETMenu filters on it. With a different
        /// value, rows saved under the old code would not be found and the whole menu would be
        /// created again. Because this is a public const, assemblies that reference it compile its
        /// value into themselves.
        /// </summary>
        public const string m_AssemblyName = "AuditaNET";
        private const string m_AssemblyDescription = "";
        /// <summary>
        /// Executable launched by most EXE menu options and by the default entry of the initial
        /// process task list. Some options name Guardata.exe literally instead, so changing this
        /// constant leaves those options as they are.
        /// </summary>
        const string m_DefaultGuardataExe = "AuditaNET.exe";

        const string m_DefaultIntegradorCode = "eIntegradorTrabajadores";
        public ChkAuditaNET()
        {

        }
        /// <summary>
        /// The value returned here, with ".exe" appended, is also the registry value name written
        /// by FixIEBrowserEmulator. For example, a resource value of AuditaNET gives AuditaNET.exe.
        /// </summary>
        public override string GetAssemblyName()
        {
            return Properties.Resources.ProgramName;
        }
        public override string GetAssemblyDescription()
        {
            return Properties.Resources.ProgramDescription;
        }
        public override Image GetAssemblyIcon()
        {
            return Properties.Resources.auditanetICON;
        }
        /// <summary>
        /// Returns a fixed web address string; nothing else in this class reads it.
        /// </summary>
        public override string GetAssemblyUrl()
        {
            return "www.audit-suite.example";
        }
        /// <summary>
        /// Builds a new list on every call. It creates a fresh BAL object per book and asks it for
        /// its structure under m_AssemblyName, so the list order is exactly the order of the Add
        /// calls below. The BAL objects are used only for this and are not kept. Any exception from
        /// a BAL propagates out, and no partial list is returned.
        /// </summary>
        public override List<CLS_BookStructure> GetDefaultBookStruct()
        {
            List<CLS_BookStructure> books = new List<CLS_BookStructure>();

            CLS_gComproanteSAT_BAL bookComprobSAT = new CLS_gComproanteSAT_BAL();
            books.Add(bookComprobSAT.GetBookStructure(m_AssemblyName));

            CLS_ComprobanteBAL book_facturak = new CLS_ComprobanteBAL();
            books.Add(book_facturak.GetBookStructure(m_AssemblyName));

            CLS_Bitacora_BAL bookBitacSAT = new CLS_Bitacora_BAL();
            books.Add(bookBitacSAT.GetBookStructure(m_AssemblyName));

            CLS_BitacoraBAL book_facturak_bit = new CLS_BitacoraBAL();
            books.Add(book_facturak_bit.GetBookStructure(m_AssemblyName));

            CLS_gMaestraSAT_BAL bookgMaestraSAT = new CLS_gMaestraSAT_BAL();
            books.Add(bookgMaestraSAT.GetBookStructure(m_AssemblyName));

            Facturak.Business.CLS_gMaestraBAL book_facturak_Gmaestra = new CLS_gMaestraBAL();
            books.Add(book_facturak_Gmaestra.GetBookStructure(m_AssemblyName));

            CLS_CompaniaBAL bookCompañía = new CLS_CompaniaBAL();
            // A few classes expose differently named structure methods (company info, clients,
            // employees, sucursales, series). Each still yields one CLS_BookStructure for
            // m_AssemblyName and goes into the same list.
            books.Add(bookCompañía.GetCompanyInfoBookStructure(m_AssemblyName));
            
            CLS_ReciboSAT_BAL book_auditanet_recibo = new CLS_ReciboSAT_BAL();
            books.Add(book_auditanet_recibo.GetBookStructure(m_AssemblyName));

            Facturak.Business.CLS_ReciboBAL book_facturak_recibo = new Facturak.Business.CLS_ReciboBAL();
            books.Add(book_facturak_recibo.GetBookStructure(m_AssemblyName));

            Facturak.Business.CLS_gTipoComprobante book_facturak_TipoComrpobante = new Facturak.Business.CLS_gTipoComprobante();
            books.Add(book_facturak_TipoComrpobante.GetBookStructure(m_AssemblyName));

            Facturak.Business.CLS_gOrigen book_facturak_Origen = new CLS_gOrigen();
            books.Add(book_facturak_Origen.GetBookStructure(m_AssemblyName));
            
            CLS_GeneralConfig_BAL bookGeneralConfig_SAT = new CLS_GeneralConfig_BAL();
            books.Add(bookGeneralConfig_SAT.GetBookStructure(m_AssemblyName));

            CLS_AgrupacionesSAT_BAL book_agrupaciones_SAT = new CLS_AgrupacionesSAT_BAL();
            books.Add(book_agrupaciones_SAT.GetBookStructure(m_AssemblyName));

            Facturak.Business.CLS_AgrupacionesBAL book_agrupaciones = new Facturak.Business.CLS_AgrupacionesBAL();
            books.Add(book_agrupaciones.GetBookStructure(m_AssemblyName));
            
            CLS_GruposComprobantesSAT_BAL book_GruposComprobantesSAT = new CLS_GruposComprobantesSAT_BAL();
            books.Add(book_GruposComprobantesSAT.GetBookStructure(m_AssemblyName));

            Facturak.Business.CLS_GruposComprobantesBAL book_GruposComprobantes = new Facturak.Business.CLS_GruposComprobantesBAL();
            books.Add(book_GruposComprobantes.GetBookStructure(m_AssemblyName));
            
            CLS_GruposNombresSAT_BAL book_CLS_GruposNombresSAT = new CLS_GruposNombresSAT_BAL();
            books.Add(book_CLS_GruposNombresSAT.GetBookStructure(m_AssemblyName));

            Facturak.Business.CLS_GruposNombresBAL book_GruposNombres = new Facturak.Business.CLS_GruposNombresBAL();
            books.Add(book_GruposNombres.GetBookStructure(m_AssemblyName));

            // Client has no CLS_ prefix and is resolved through the using directives. Its
            // GetClientsBookStructure contributes the client catalog structure in sequence with
            // the product, supplier and employee books that follow.
            Client book_Client = new Client();
            books.Add(book_Client.GetClientsBookStructure(m_AssemblyName));

            CLS_ProductBAL book_Productos = new CLS_ProductBAL();
            books.Add(book_Productos.GetBookStructure(m_AssemblyName));

            CLS_SupplierBAL book_Suppliers = new CLS_SupplierBAL();
            books.Add(book_Suppliers.GetBookStructure(m_AssemblyName));

            CLS_ProductSupplier book_ProductSuppliers = new CLS_ProductSupplier();
            books.Add(book_ProductSuppliers.GetBookStructure(m_AssemblyName));

            CLS_EmployeeBAL book_Employees = new CLS_EmployeeBAL();
            books.Add(book_Employees.GetEmployeeBookStructure(m_AssemblyName));
           
            CLS_ProductTrabajadorBAL book_ProductTrabajadores = new CLS_ProductTrabajadorBAL();
            books.Add(book_ProductTrabajadores.GetBookStructure(m_AssemblyName));

            CLS_RegistroComprobantesDescargados_BAL book_RegComprobanesDesc = new CLS_RegistroComprobantesDescargados_BAL();
            books.Add(book_RegComprobanesDesc.GetBookStructure(m_AssemblyName));

            CLS_ImpuestosTrasladosBAL book_ImpTraslados = new CLS_ImpuestosTrasladosBAL();
            books.Add(book_ImpTraslados.GetBookStructure(m_AssemblyName));

            CLS_ImpuestosRetencionesBAL book_ImpRetenciones = new CLS_ImpuestosRetencionesBAL();
            books.Add(book_ImpRetenciones.GetBookStructure(m_AssemblyName));

            CLS_SucursalBAL book_sucursales = new CLS_SucursalBAL();
            books.Add(book_sucursales.GetSucursalesBookStructure(m_AssemblyName));

            CLS_SerieBAL book_serie = new CLS_SerieBAL();
            books.Add(book_serie.GetSeriesBookStructure(m_AssemblyName));

            // The Restricciones classes are resolved relative to this namespace. They add
            // user-to-serie and user-to-sucursal structures right after the serie and sucursal
            // books.
            Restricciones.CLS_UserSerieBAL book_userserie = new Restricciones.CLS_UserSerieBAL();
            books.Add(book_userserie.GetBookStructure(m_AssemblyName));

            Restricciones.CLS_UserSucursalBAL book_usersucursal = new Restricciones.CLS_UserSucursalBAL();
            books.Add(book_usersucursal.GetBookStructure(m_AssemblyName));

            CLS_FielTemporal_BAL book_fieltemp = new CLS_FielTemporal_BAL();
            books.Add(book_fieltemp.GetBookStructure(m_AssemblyName));
            //------------------------------complementos
            CLS_ComplementosPagosSATBAL book_informacionPago = new CLS_ComplementosPagosSATBAL();
            // One BAL instance supplies six separate structures, GetBookStructure through
            // GetBookStructure6, and each becomes its own list entry. Adding a seventh
            // payment-complement structure means adding another call here.
            books.Add(book_informacionPago.GetBookStructure(m_AssemblyName));
            books.Add(book_informacionPago.GetBookStructure2(m_AssemblyName));
            books.Add(book_informacionPago.GetBookStructure3(m_AssemblyName));
            books.Add(book_informacionPago.GetBookStructure4(m_AssemblyName));
            books.Add(book_informacionPago.GetBookStructure5(m_AssemblyName));
            books.Add(book_informacionPago.GetBookStructure6(m_AssemblyName));
            //-------------------------------------resultados de procesos externos
            SATProcess.CLS_ResultSATProcess_BAL book_resultSAT = new SATProcess.CLS_ResultSATProcess_BAL();
            books.Add(book_resultSAT.GetBookStructure(m_AssemblyName));
            //------------------------------------------QR code
            Facturak.BusinessLayer.CLS_QRCodeBAL book_qrcode = new Facturak.BusinessLayer.CLS_QRCodeBAL();
            books.Add(book_qrcode.GetBookStructure(m_AssemblyName));

            //------------------------------------------------------CCE
            Complementos.ComercioExterior.CLS_ComercioExteriorSAT_BAL book_CCE = new Complementos.ComercioExterior.CLS_ComercioExteriorSAT_BAL();
            // Same pattern as the payment complements: one comercio exterior BAL supplies three
            // consecutive list entries.
            books.Add(book_CCE.GetBookStructure(m_AssemblyName));
            books.Add(book_CCE.GetBookStructure2(m_AssemblyName));
            books.Add(book_CCE.GetBookStructure3(m_AssemblyName));

            //-------------------------------Articulo69
            Articulo69.CLS_Articulo69BAL book_vart69 = new Articulo69.CLS_Articulo69BAL();
            // The Articulo69 group adds four independent structures, each from its own BAL
            // instance. The status structure's default rows are installed later in
            // ExecuteAssemblyBookStructure through InstallDefaultValues.
            books.Add(book_vart69.GetBookStructure(m_AssemblyName));
            Articulo69.CLS_Articulo69B_BAL book_vart69B = new Articulo69.CLS_Articulo69B_BAL();
            books.Add(book_vart69B.GetBookStructure(m_AssemblyName));
            Articulo69.CLS_EstatusInvestigacionBAL book_vart69Estatus = new Articulo69.CLS_EstatusInvestigacionBAL();
            books.Add(book_vart69Estatus.GetBookStructure(m_AssemblyName));
            Articulo69.CLS_HistorialVerificacionArticulo69BAL book_vart69HisVert69 = new Articulo69.CLS_HistorialVerificacionArticulo69BAL();
            books.Add(book_vart69HisVert69.GetBookStructure(m_AssemblyName));

            //------------------------------------------------WebServices SAT
            SATWSProcess.CLS_Solicitud_BAL book_satws_solicitud = new SATWSProcess.CLS_Solicitud_BAL();
            // The web-service download flow contributes four structures: solicitud, verificación,
            // descarga and daily CFDI. The verificación class later has its fields altered by SQL
            // near the end of ExecuteAssemblyBookStructure.
            books.Add(book_satws_solicitud.GetBookStructure(m_AssemblyName));
            SATWSProcess.CLS_Verificacion_BAL book_satws_verificacion = new SATWSProcess.CLS_Verificacion_BAL();
            books.Add(book_satws_verificacion.GetBookStructure(m_AssemblyName));
            SATWSProcess.CLS_Descarga_BAL book_satws_descargas = new SATWSProcess.CLS_Descarga_BAL();
            books.Add(book_satws_descargas.GetBookStructure(m_AssemblyName));
            SATWSProcess.CLS_SatCfdiDiario_BAL book_satwS_diario = new SATWSProcess.CLS_SatCfdiDiario_BAL();
            books.Add(book_satwS_diario.GetBookStructure(m_AssemblyName));

            //---------------------------------ERP
            CLS_ConfigERP_BAL book_ERPconfig = new CLS_ConfigERP_BAL();
            // The ERP configuration and ERP payments structures are listed here. Their default
            // data and stored procedures are filled by fillDefaultDataSource and
            // verifyDefaultStoredProcedures.
            books.Add(book_ERPconfig.GetBookStructure(m_AssemblyName));
            CLS_PagosERP_BAL book_ERP_Pagos = new CLS_PagosERP_BAL();
            books.Add(book_ERP_Pagos.GetBookStructure(m_AssemblyName));

            //--------------------------------Digitalizador
            Articulo69.Digitalizador.CLS_Digitalizador_BAL book_digit = new Articulo69.Digitalizador.CLS_Digitalizador_BAL();
            books.Add(book_digit.GetBookStructure(m_AssemblyName));
            //--------Observaciones
            Facturak.Business.CLS_gMaestraObservaciones_BAL book_gmaestra_observ = new Facturak.Business.CLS_gMaestraObservaciones_BAL();
            books.Add(book_gmaestra_observ.GetBookStructure(m_AssemblyName));

            //-------------------------------SP
            Facturak.Business.CLS_Conf_Import_SPBAL book_Conf_SP = new Facturak.Business.CLS_Conf_Import_SPBAL();
            books.Add(book_Conf_SP.GetBookStructure(m_AssemblyName));

            // The caller receives a list it alone holds; each call returns a new instance.
            return books;
        }

        /// <summary>
        /// Runs the base implementation first and returns its result unchanged; every later step
        /// only adds side effects. The steps run strictly in the order written and there is no
        /// surrounding try block. An exception from any step therefore ends the method at that
        /// point, and the remaining steps are skipped. Most steps are get-or-create, verify or fill
        /// calls, which lets the routine run again on an installed database.
        /// </summary>
        public override int ExecuteAssemblyBookStructure()
        {
            int result = base.ExecuteAssemblyBookStructure();

            // Opens the wait form type with a new, never-shown Form as parent. Under the
            // DevExpress ShowForm signature, the booleans are fade in, fade out and whether to
            // throw if a form is already open. The last is false, which matters because
            // CreaIndicesATablas calls ShowForm again while this form may still be up.
            DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(new System.Windows.Forms.Form(), typeof(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Forms.WaitForm1), true, true, false);

            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Verificando estructuras...");

            #region Error Alter QRCode
            // A static call, so no book instance is needed; the QR code table field is altered
            // before any default data or reports are created.
            CLS_QRCodeBAL.AlterTableFieldQRCode();
            #endregion

            // Order of the setup phase: catalog default rows, then print formats and reports,
            // subsets, integradores, stored procedures and finally functions.
            fillDefaultDataSource();
            verifyDefaultReport();
            verifyDefaultSubsets();
            verifyDefaultIntegrador();
            verifyDefaultStoredProcedures();
            verifyDefaultFunctions();

            // SAT process tables are created only after the reports, procedures and functions.
            // Then both the SAT and the Facturak variants of gMaestra and bitácora get their table
            // alterations, one after the other.
            SATProcess.CLS_SATProcess_BAL bookgSATWSPRocess = new SATProcess.CLS_SATProcess_BAL();
            bookgSATWSPRocess.CreateTablesSATProcess();


            CLS_gMaestraSAT_BAL book = new CLS_gMaestraSAT_BAL();
            book.AltergMaestra();

            Facturak.Business.CLS_gMaestraBAL book2 = new CLS_gMaestraBAL();
            book2.AltergMaestra();

            CLS_Bitacora_BAL bookBitacora = new CLS_Bitacora_BAL();
            bookBitacora.AltergBitacora();

            CLS_BitacoraBAL book_facturak_bit = new CLS_BitacoraBAL();
            book_facturak_bit.AltergBitacora();

            // The wait form is shown again if it has been hidden. The caption is then set only if
            // it is visible, which keeps SetWaitFormDescription from running when ShowWaitForm did
            // not bring it up.
            if (!DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                DevExpress.XtraSplashScreen.SplashScreenManager.Default.ShowWaitForm();

            if (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Alterando gComprobanteENC...");

            CLS_gComproanteSAT_BAL book_comprobSAT = new CLS_gComproanteSAT_BAL();
            book_comprobSAT.AltergComprobanteENC();


            // CreaIndicesATablas opens its own wait form and closes it in its finally block, so
            // the form can be hidden afterwards. That is why the caption update before the menu
            // step checks IsSplashFormVisible again.
            CreaIndicesATablas();

            // Installs the default investigation status rows once the indexes exist; the
            // Articulo69 status structure itself was listed in GetDefaultBookStruct.
            Articulo69.CLS_EstatusInvestigacionBAL book_vart69Estatus = new Articulo69.CLS_EstatusInvestigacionBAL();
            book_vart69Estatus.InstallDefaultValues();

            if (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Verificando el menú...");

            // The menu must come before the ribbon, whose group items are given by the menu
            // captions. It must also come before SetMenuOptionInClientConfig, which looks for the
            // Procesos Iniciales list option created here.
            verifyAuditaNETMenu();
            verifyAuditaNETRibbon();
            InstallBackgroundImage();

            // Permissions are verified after the menu exists. Then come the registry emulation
            // value and the SQL field alterations of the verificación book; the boolean results of
            // FixIEBrowserEmulator and InstallBackgroundImage are not read.
            Facturak.BusinessLayer.CLS_PermissionBAL book_perm = new Facturak.BusinessLayer.CLS_PermissionBAL();
            book_perm.VerifyAuditaNetPermissions();
            FixIEBrowserEmulator();
            SATWSProcess.CLS_Verificacion_BAL bookgVer2 = new SATWSProcess.CLS_Verificacion_BAL();
            bookgVer2.AlterFieldsBySQL();

            // CloseForm is called only when a splash manager exists and its form is visible, so
            // the method runs whether or not CreaIndicesATablas left a form open.
            if (DevExpress.XtraSplashScreen.SplashScreenManager.Default!=null)
            if (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                DevExpress.XtraSplashScreen.SplashScreenManager.CloseForm();

            // Runs after the splash is closed. Through it, CreateOrUpdateInitialTaskList runs a
            // second time in the same pass, and by then it finds the list that verifyAuditaNETMenu
            // saved.
            SetMenuOptionInClientConfig();

            return result;
        }

        /// <summary>
        /// Gets or creates the default subsets of several books. Where buttons are attached, the
        /// subset is obtained first in the same statement or just before, so its Id exists when the
        /// button call receives it.
        /// </summary>
        private void verifyDefaultSubsets()
        {
            CLS_Bitacora_BAL bitBAL = new CLS_Bitacora_BAL();
            bitBAL.GetOrCreateBitacoraSubset(1);

            Facturak.Business.CLS_AdditionalComponentsBAL.eProductSupplier pxp = new Facturak.Business.CLS_AdditionalComponentsBAL.eProductSupplier();
            pxp.GetOrCreateDefaultSubset();

            Facturak.Business.CLS_AdditionalComponentsBAL.eProduct product = new Facturak.Business.CLS_AdditionalComponentsBAL.eProduct();
            product.GetOrCreateDefaultSubset();

            Facturak.Business.CLS_AdditionalComponentsBAL.eProductTrabajador pxt = new Facturak.Business.CLS_AdditionalComponentsBAL.eProductTrabajador();
            pxt.GetOrCreateDefaultSubset();

            Facturak.Business.CLS_AdditionalComponentsBAL.eTrabajador employee = new Facturak.Business.CLS_AdditionalComponentsBAL.eTrabajador();
            employee.GetOrCreateDefaultSubset();

            CLS_EmployeeBAL employeeBAL = new CLS_EmployeeBAL();
            employeeBAL.GetOrCreateDefaultSubset();

            Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL cpcOdos = new Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL();
            // The first call gets or creates the suppliers subset and the second the clients
            // subset, both with the leading 1 forwarded as is. Visual buttons are then added to
            // each subset by Id, so both get calls must succeed before the button calls run.
            var subset2086 = cpcOdos.GetOrCreateSubsetGenericPagosProveedoresClientes(1, eTipoCadena.Proveedores);
            var subset2076 = cpcOdos.GetOrCreateSubsetGenericPagosProveedoresClientes(1, eTipoCadena.Clientes);
            cpcOdos.AddBotonesVisualesToSubsetPagosProveedoresClientes(subset2086.Id, 1);
            cpcOdos.AddBotonesVisualesToSubsetPagosProveedoresClientes(subset2076.Id, 1);

            CLS_EmployeeSAT_BAL employeeSAT_BAL = new CLS_EmployeeSAT_BAL();
            // The nómina-per-worker subset is obtained inline and only its Id is passed to
            // addButontoSubset; a null result would throw a NullReferenceException here.
            employeeSAT_BAL.addButontoSubset(employeeSAT_BAL.GetOrCreateDefaultSubsetNominaXTrabajador().Id);

            SATProcess.CLS_ResultSATProcess_BAL satReS_bal = new SATProcess.CLS_ResultSATProcess_BAL();
            satReS_bal.GetOrCreateDefaultSubset();
        }
        /// <summary>
        /// For suppliers and clients it ensures a default view, creates a subset with its button,
        /// and adds four buttons to the default integrador (plain, detail, products, products
        /// detail). The employee integrador is then handled when available, and the product-client
        /// and product-supplier subsets come last.
        /// </summary>
        private void verifyDefaultIntegrador()
        {
            CLS_Proveedores_BAL proveeBAL = new CLS_Proveedores_BAL();
            proveeBAL.getOrCreateDefaultView();
            // Only the Id of the subset returned by createDefaultSubset is used, to attach the
            // button; the subset object itself is dropped.
            proveeBAL.addButontoSubset(proveeBAL.createDefaultSubset().Id);

            CLS_Clientes_BAL clientesBAL = new CLS_Clientes_BAL();
            clientesBAL.getOrCreateDefaultView();
            clientesBAL.addButontoSubset(clientesBAL.createDefaultSubset().Id);

            CLS_AdditionalComponentsBAL.eSupplier supplierBAL = new CLS_AdditionalComponentsBAL.eSupplier();
            // GetOrCreateDefaultIntegrador is called once per button, four times in total, and
            // each call's Id goes to one add call. The supplier integrador comes from the
            // eSupplier component while the buttons are added through the proveedores BAL.
            proveeBAL.addButon2Integrador(supplierBAL.GetOrCreateDefaultIntegrador().Id);
            proveeBAL.addButon2IntegradorDetalle(supplierBAL.GetOrCreateDefaultIntegrador().Id);
            proveeBAL.addProductsSupplierButon2Integrador(supplierBAL.GetOrCreateDefaultIntegrador().Id);
            proveeBAL.addProductsSupplierButon2IntegradorDetalle(supplierBAL.GetOrCreateDefaultIntegrador().Id);

            CLS_AdditionalComponentsBAL.eClient clientBAL = new CLS_AdditionalComponentsBAL.eClient();
            // Mirrors the supplier block: the client integrador is got or created through eClient,
            // and the clientes BAL adds its four buttons to that integrador Id.
            clientesBAL.addButon2Integrador(clientBAL.GetOrCreateDefaultIntegrador().Id);
            clientesBAL.addButon2IntegradorDetalle(clientBAL.GetOrCreateDefaultIntegrador().Id);
            clientesBAL.addProductsClientButon2Integrador(clientBAL.GetOrCreateDefaultIntegrador().Id);
            clientesBAL.addProductsClientButon2IntegradorDetalle(clientBAL.GetOrCreateDefaultIntegrador().Id);


            CLS_EmployeeSAT_BAL employeeBAL = new CLS_EmployeeSAT_BAL();
            CLS_IntegradorConfigInfo integradorInfo = employeeBAL.GetOrCreateDefaultIntegrador();
            // The nómina subset button and the employee integrador button are added only when
            // GetOrCreateDefaultIntegrador returned an object; with null, both are skipped and no
            // error is raised.
            if (integradorInfo != null)
            {
                CLS_SubSet subsets = new CLS_SubSet();
                // The employee subset is looked up by its subset type; its Id is read directly, so
                // a missing configuration would throw here.
                employeeBAL.AddButtonNominaToSubset(subsets.GetSubSetConfiguration(CLS_SubSet.SubSetTypesEnum.eSubconjuntoEmployee).Id);
                employeeBAL.AddButtonEmployeeToIntegrador(integradorInfo.Id);
            }

            clientesBAL.getOrCreateProductClientSubset();
            proveeBAL.getOrCreateProductSupplierSubset();
        }

        /// <summary>
        /// Fills default rows for origen, tipo de comprobante, the SAT and Facturak agrupaciones,
        /// general configuration, paper configuration and ERP configuration. This runs first in the
        /// setup phase, before reports and subsets are created.
        /// </summary>
        private void fillDefaultDataSource()
        {
            CLS_gOrigen orig = new CLS_gOrigen();
            orig.FillDefaulDataBase();
            LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_gTipoComprobante tipo = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_gTipoComprobante();
            tipo.FillDefaulDataBase();

            CLS_AgrupacionesSAT_BAL agruSAT = new CLS_AgrupacionesSAT_BAL();
            agruSAT.FillDefaulDataBase();
            Facturak.Business.CLS_AgrupacionesBAL agru = new Facturak.Business.CLS_AgrupacionesBAL();
            agru.FillDefaulDataBase();

            CLS_GeneralConfig_BAL general = new CLS_GeneralConfig_BAL();
            general.FillDefaultDAtabase();

            Paper.CLS_ConfPaper_BAL book_print_conf = new Paper.CLS_ConfPaper_BAL();
            book_print_conf.FillDefaultDAtabase();

            CLS_ConfigERP_BAL book_ERPconfig = new CLS_ConfigERP_BAL();
            book_ERPconfig.FillDefaultDatabase();
        }


        /// <summary>
        /// Builds the menu tree under a root item named after m_AssemblyName. Each created or found
        /// entry's Id becomes the parent of the next level, so children are attached to an existing
        /// parent when it already exists.
        /// </summary>
        private void verifyAuditaNETMenu()
        {
            try
            {
                //Menus
                CLS_MenuInfo OptionMenu = new CLS_MenuInfo();
                // Lookup criteria for the existing-menu snapshot are parent 0 and this program
                // code. The snapshot is taken once and never refreshed here, so items created
                // during this run are invisible to the later caption checks of the same run.
                OptionMenu.ParentId = 0;
                OptionMenu.ProgramCode = m_AssemblyName;
                CLS_MENU menuBAL = new CLS_MENU();
                var Menus = menuBAL.FindBy(OptionMenu);

                CLS_Book book = new CLS_Book();

                CLS_SubSet subsets = new CLS_SubSet();

                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL tmpModel = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL();
                // Fetches the employee integrador by code. Its Id is read when building the
                // Trabajadores option, so a null result throws there and the catch rethrows it as
                // a new Exception carrying the same message.
                CLS_IntegradorConfigInfo IntegradorEmployee = tmpModel.GetEntityObject("eIntegradorEmployee");

                // The root is created with parent 0. If the snapshot already holds an entry
                // captioned with the program code, that entry's Id is reused as the root.
                int optionMenu = CreateMenuItem(menuBAL, Menus, 0, m_AssemblyName, "", m_AssemblyName);
                int optionConfigurar = CreateMenuItem(menuBAL, Menus, optionMenu, "Configuración", "", m_AssemblyName);
                int optionConfigurarInicializar = CreateMenuItem(menuBAL, Menus, optionConfigurar, "Inicializa Sistema", "", m_AssemblyName);
                // EXE options launch m_DefaultGuardataExe with a parameter string that starts with
                // the &USR and &PASS tokens, followed by a code passed through unchanged. The icon
                // is converted to PNG bytes before the caption check, so this conversion runs on
                // every call even when the option exists and the bytes go unused.
                int optionConfigWizard = CreateMenuOption(menuBAL, Menus, optionConfigurarInicializar, "Configuración General", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAD", CLS_Image.ConvertImageToByteArray(Properties.Resources.Configuration_Wizard, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionConfigDatosEmpre = CreateMenuOption(menuBAL, Menus, optionConfigurarInicializar, "Datos de la Empresa", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAC", CLS_Image.ConvertImageToByteArray(Properties.Resources.Company_icon2, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionConfigCatSAT = CreateMenuOption(menuBAL, Menus, optionConfigurarInicializar, "Catalogo de Clasificaciones SAT", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANCH", CLS_Image.ConvertImageToByteArray(Properties.Resources.content_tree_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);

                int optionConfigurarBasica = CreateMenuItem(menuBAL, Menus, optionConfigurar, "Configuración Básica", "", m_AssemblyName);
                // Same caption as the option under Inicializa Sistema. Lookup matches caption
                // alone, so when the snapshot already holds an entry with this caption, its Id is
                // returned and nothing is created under Configuración Básica.
                int optionConfigDatosEmpreBasica = CreateMenuOption(menuBAL, Menus, optionConfigurarBasica, "Datos de la Empresa", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAC", CLS_Image.ConvertImageToByteArray(Properties.Resources.Company_icon2, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);

                int optionConfiCatClientes = CreateMenuOption(menuBAL, Menus, optionConfigurarBasica, "Clientes", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAM", CLS_Image.ConvertImageToByteArray(Properties.Resources.Group, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionConfiCatalogProveedores = CreateMenuOption(menuBAL, Menus, optionConfigurarBasica, "Proveedores", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAK", CLS_Image.ConvertImageToByteArray(Properties.Resources.Group, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);

                int optionConfiCatalogProductos = CreateMenuOption(menuBAL, Menus, optionConfigurarBasica, "Productos", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAN", CLS_Image.ConvertImageToByteArray(Properties.Resources.Order, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionConfiCatalogProdProvee = CreateMenuOption(menuBAL, Menus, optionConfigurarBasica, "Prod-Proveedores", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAÑ", CLS_Image.ConvertImageToByteArray(Properties.Resources.Order, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                // The only INTEGRADOR option: the path is the integrador code and the parameters
                // carry the employee integrador Id after the user and password tokens. An Id of
                // 12, for example, yields "&USR &PASS 12".
                int optionConfiCatEmpleados = CreateMenuOption(menuBAL, Menus, optionConfigurarBasica, "Trabajadores", "", "INTEGRADOR", "eIntegradorEmployee", string.Format("&USR &PASS {0}", IntegradorEmployee.Id.ToString()), CLS_Image.ConvertImageToByteArray(Properties.Resources.Group, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionConfiCatEmpleDeduc = CreateMenuOption(menuBAL, Menus, optionConfigurarBasica, "Per-Ded-Trabajador", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAO", CLS_Image.ConvertImageToByteArray(Properties.Resources.Order, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);

                int optionConfigWeb = CreateMenuOption(menuBAL, Menus, optionConfigurarBasica, "Configuración FIEL", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANBF", CLS_Image.ConvertImageToByteArray(Properties.Resources.Company_icon2, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);

                // The Operación branch holds the Diaria submenu: SAT XML imports, imported-voucher
                // grids, auditing, bitácoras, payment complements and cancelled vouchers.
                int optionOperacion = CreateMenuItem(menuBAL, Menus, optionMenu, "Operación", "", m_AssemblyName);

                int optionOperacionDiaria = CreateMenuItem(menuBAL, Menus, optionOperacion, "Diaria", "", m_AssemblyName);

                int optionOperaciongDownload = CreateMenuOption(menuBAL, Menus, optionOperacionDiaria, "Importación de xml SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAA", CLS_Image.ConvertImageToByteArray(Properties.Resources.browser, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionOperacionDownDXML_500 = CreateMenuOption(menuBAL, Menus, optionOperacionDiaria, "Importación +500 SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBL", CLS_Image.ConvertImageToByteArray(Properties.Resources.Globe_Download_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                // This option and a few others name Guardata.exe literally instead of
                // m_DefaultGuardataExe, so a change to that constant does not reach them.
                int optionOperacionDownDXMLFW = CreateMenuOption(menuBAL, Menus, optionOperacionDiaria, "Importación de Comprobantes Empresa", "", "EXE", "Guardata.exe", "&USR &PASS GAB", CLS_Image.ConvertImageToByteArray(Properties.Resources.Globe_Download_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionVerGrid = CreateMenuOption(menuBAL, Menus, optionOperacionDiaria, "Comprobantes Importados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAB", CLS_Image.ConvertImageToByteArray(Properties.Resources.Cloud, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionVerGridNomina = CreateMenuOption(menuBAL, Menus, optionOperacionDiaria, "Nóminas Importadas SAT", "", "EXE", "Guardata.exe", "&USR &PASS GAW 1", CLS_Image.ConvertImageToByteArray(Properties.Resources.Cloud, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionVerGridPagos = CreateMenuOption(menuBAL, Menus, optionOperacionDiaria, "Comprobantes con pagos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBR 1", CLS_Image.ConvertImageToByteArray(Properties.Resources.Cloud, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionVerGridAudita = CreateMenuOption(menuBAL, Menus, optionOperacionDiaria, "Auditar", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAI", CLS_Image.ConvertImageToByteArray(Properties.Resources.pic_balance, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);

                int optionVerBitacora = CreateMenuOption(menuBAL, Menus, optionOperacionDiaria, "Bitácora", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAF", CLS_Image.ConvertImageToByteArray(Properties.Resources.Bitacora, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionVerBitacoraEmpr = CreateMenuOption(menuBAL, Menus, optionOperacionDiaria, "Bitácora Empresa", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAJ", CLS_Image.ConvertImageToByteArray(Properties.Resources.Bitacora, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionVerResumenDescargas = CreateMenuOption(menuBAL, Menus, optionOperacionDiaria, "Resumen de descargas", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCA", CLS_Image.ConvertImageToByteArray(Properties.Resources.Bitacora, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);

                int optionCompPagoEmitidos = CreateMenuOption(menuBAL, Menus, optionOperacionDiaria, "Complementos de Pagos Emitidos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBY", CLS_Image.ConvertImageToByteArray(Properties.Resources.stamp_up, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionCompPagoRecibidos = CreateMenuOption(menuBAL, Menus, optionOperacionDiaria, "Complementos de Pagos Recibidos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBX", CLS_Image.ConvertImageToByteArray(Properties.Resources.stamp_up, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionComprobCanSat = CreateMenuOption(menuBAL, Menus, optionOperacionDiaria, "Comprobantes Cancelados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCG 1", CLS_Image.ConvertImageToByteArray(Properties.Resources.Cancelled, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);

                //-----------WebServices SAT
                int optionMetadataSat = CreateMenuOption(menuBAL, Menus, optionOperacionDiaria, "Importación de Metadatos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCS", CLS_Image.ConvertImageToByteArray(Properties.Resources.Globe_Download_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionVerifCancelSat = CreateMenuOption(menuBAL, Menus, optionOperacionDiaria, "Verificación Cancelados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBQ", CLS_Image.ConvertImageToByteArray(Properties.Resources.Cancelled, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);

                // Descarga Masiva WS is a submenu item, not an option; its Id parents the
                // web-service options below. Several of their parameter strings carry extra
                // numeric arguments after the code, passed through exactly as written, including a
                // trailing space in one verbatim string.
                int optionWebServicesSAT = CreateMenuItem(menuBAL, Menus, optionOperacionDiaria, "Descarga Masiva WS", "", m_AssemblyName);
                int optionDownloadOnlyMetadataSAT = CreateMenuOption(menuBAL, Menus, optionWebServicesSAT, "Envio de Solicitud", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCM", CLS_Image.ConvertImageToByteArray(Properties.Resources.if_application_get_35652, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionDownloadTrackerSAT = CreateMenuOption(menuBAL, Menus, optionWebServicesSAT, "Monitor de Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCN 1 0", CLS_Image.ConvertImageToByteArray(Properties.Resources.monitorSat, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionDownloadFileSAT = CreateMenuOption(menuBAL, Menus, optionWebServicesSAT, "Descarga e Importación", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCO 1 0", CLS_Image.ConvertImageToByteArray(Properties.Resources.ImportacionDescarga, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionDownloadSolicitudesSAT = CreateMenuOption(menuBAL, Menus, optionWebServicesSAT, "Descarga Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANDA 1 0 1 0", CLS_Image.ConvertImageToByteArray(Properties.Resources.DownloadSmall, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionImportSolicitudesMD = CreateMenuOption(menuBAL, Menus, optionWebServicesSAT, "Importación Solicitudes", "", "EXE", m_DefaultGuardataExe, @"&USR &PASS ANDB 1 0 1 0 ", CLS_Image.ConvertImageToByteArray(Properties.Resources.Globe_Download_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionAnaliseMetadata = CreateMenuOption(menuBAL, Menus, optionWebServicesSAT, "Análisis de Metadatos", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCT", CLS_Image.ConvertImageToByteArray(Properties.Resources.browser, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionCalendarioDeDescargasMD = CreateMenuOption(menuBAL, Menus, optionWebServicesSAT, "Fechas Analizadas", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCU", CLS_Image.ConvertImageToByteArray(Properties.Resources.Tablita, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionHistorialDeDescargasMD = CreateMenuOption(menuBAL, Menus, optionWebServicesSAT, "Historial de Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCQ", CLS_Image.ConvertImageToByteArray(Properties.Resources.HistoricalDownload, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionPaquetessDescargadosMD = CreateMenuOption(menuBAL, Menus, optionWebServicesSAT, "Paquetes Descargados", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCV", CLS_Image.ConvertImageToByteArray(Properties.Resources.Globe_Download_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionDownloadWSTrackerMlt = CreateMenuOption(menuBAL, Menus, optionWebServicesSAT, "Monitor Multiempresa", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCZ 1 0", CLS_Image.ConvertImageToByteArray(Properties.Resources.Multiempresa3, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionAnaliseMetadataVsDownloadedData = CreateMenuOption(menuBAL, Menus, optionWebServicesSAT, "Analisis Metadatos vs Descargados", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANDJ", CLS_Image.ConvertImageToByteArray(Properties.Resources.DownloadSmall, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);


                // The Reportes branch holds the annual and 80-20 reports, Pagos and Nómina
                // submenus, and comparative reports, each launching the default executable except
                // the literal Guardata.exe one.
                int optionReportes = CreateMenuItem(menuBAL, Menus, optionMenu, "Reportes", "", m_AssemblyName);
                int optionReporteResSat = CreateMenuOption(menuBAL, Menus, optionReportes, "Resumen Anual SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAG", CLS_Image.ConvertImageToByteArray(Properties.Resources.Chart, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionReporteReSat = CreateMenuOption(menuBAL, Menus, optionReportes, "Reporte Anual Cliente/Proveedor SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAR", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionReporteVC8020t = CreateMenuOption(menuBAL, Menus, optionReportes, "Reporte Clientes 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAS", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionReporteVP8020t = CreateMenuOption(menuBAL, Menus, optionReportes, "Reporte Proveedores 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAT", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionReporteVTotAn = CreateMenuOption(menuBAL, Menus, optionReportes, "Reporte Ventas Anual", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAU", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionReporteCTotAn = CreateMenuOption(menuBAL, Menus, optionReportes, "Reporte Compras Anual", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAV", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionReporteVSE = CreateMenuOption(menuBAL, Menus, optionReportes, "Reporte Ingresos vs. Egresos", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAW", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionReporteVP8020 = CreateMenuOption(menuBAL, Menus, optionReportes, "Reporte Ventas por Producto 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAX", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionReporteCP8020 = CreateMenuOption(menuBAL, Menus, optionReportes, "Reporte Compras por Producto 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAY", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionReporteProdAnualSAT = CreateMenuOption(menuBAL, Menus, optionReportes, "Reporte Anual de Productos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBB", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);

                //..........pagos
                int optionPagos = CreateMenuItem(menuBAL, Menus, optionReportes, "Pagos", "", m_AssemblyName);
                int optionResPagosSAT = CreateMenuOption(menuBAL, Menus, optionPagos, "Resumen Anual de Pagos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBS 1", CLS_Image.ConvertImageToByteArray(Properties.Resources.Chart, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                //-------NOMINAS
                int optionNominaSAT = CreateMenuItem(menuBAL, Menus, optionReportes, "Nómina", "", m_AssemblyName);
                int optionReporteNominasDupli = CreateMenuOption(menuBAL, Menus, optionNominaSAT, "Recibos de Nóminas Duplicados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBV", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int optionReporteNominasEX = CreateMenuOption(menuBAL, Menus, optionNominaSAT, "Recibos de Nóminas Excel SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBW", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);

                int optionReporteCompSat = CreateMenuOption(menuBAL, Menus, optionReportes, "Reporte Comprobantes SAT", "", "EXE", @"Guardata.exe", "&USR &PASS GBE 1", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);

                int optionCumpCruzadoEmprVsSAT = CreateMenuOption(menuBAL, Menus, optionReportes, "Reporte Empresa vs SAT Anual", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCX", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);



                // The Procesos branch holds table verification, which has no icon, and the
                // initial-processes list option.
                int optionProcess = CreateMenuItem(menuBAL, Menus, optionMenu, "Procesos", "", m_AssemblyName);
                int optionTablasViews = CreateMenuOption(menuBAL, Menus, optionProcess, "Verificación de tablas", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAE", null, "", m_AssemblyName);

                // Uses the overload with an integer OptionId. CreateOrUpdateInitialTaskList runs
                // as an argument before the caption check, so the task list is created or updated
                // on every call even when this option already exists. The list Id it returns is
                // what the new LISTA option points to.
                int optionProccesesIni = CreateMenuOption(menuBAL, Menus, optionProcess, "Procesos Iniciales", "", "LISTA", CreateOrUpdateInitialTaskList(), null, "", m_AssemblyName);




            }
            catch (Exception er)
            {

                throw new Exception(er.Message);
            }

        }

        /// <summary>
        /// Configures the ribbon page for this program: it removes the named obsolete groups, adds
        /// six groups at positions 0 to 5 with their items, and finally removes empty groups.
        /// </summary>
        private void verifyAuditaNETRibbon()
        {
            try
            {
                // The whole ribbon setup is skipped when the configured license serial equals this
                // fixed string; the menu built earlier is installed in either case.
                if (PROCNASA.GLOBAL.CONFIG.LicenseSerial != "XXXX-XXXX-XXXX-0000")
                {
                    CLS_RibbonConfiguration ribbonConfiguration = new CLS_RibbonConfiguration();
                    // The page Id returned here is used by every later group call, and the group
                    // program codes on this page are fixed before any group is added or removed.
                    int RibbonPageId = ribbonConfiguration.RibbonAddPage(m_AssemblyName, m_AssemblyName);
                    ribbonConfiguration.RibbonFixGroupProgramCode(RibbonPageId, m_AssemblyName);

                    // Groups named Básico and Configuración are removed under this page before the
                    // current groups are added.
                    ribbonConfiguration.RibbonCleanObsoleteGroup(RibbonPageId, "Básico", m_AssemblyName);
                    ribbonConfiguration.RibbonCleanObsoleteGroup(RibbonPageId, "Configuración", m_AssemblyName);

                    // Each item string must match a menu caption created in verifyAuditaNETMenu,
                    // such as Auditar or Clientes. The same list is passed to RibbonAddItems and
                    // then to RibbonRemoveMissingItems, so the list written here decides the
                    // group's items.
                    int RibbonGroupID = ribbonConfiguration.RibbonAddGroup(RibbonPageId, 0, "Importación", m_AssemblyName);
                    List<string> FormularioItems = new List<string>();
                    FormularioItems.Add("Importación +500 SAT");
                    FormularioItems.Add("Envio de Solicitud");
                    FormularioItems.Add("Analisis Metadatos vs Descargados");
                    ribbonConfiguration.RibbonAddItems(RibbonGroupID, FormularioItems, m_AssemblyName);
                    ribbonConfiguration.RibbonRemoveMissingItems(RibbonGroupID, FormularioItems);

                    // RibbonGroupID and FormularioItems are reassigned for each group, so every
                    // group gets a fresh list; reusing the old list would carry the previous
                    // group's captions over.
                    RibbonGroupID = ribbonConfiguration.RibbonAddGroup(RibbonPageId, 1, "Consultas", m_AssemblyName);
                    FormularioItems = new List<string>();
                    FormularioItems.Add("Comprobantes Importados SAT");
                    FormularioItems.Add("Historial de Solicitudes");
                    FormularioItems.Add("Auditar");
                    ribbonConfiguration.RibbonAddItems(RibbonGroupID, FormularioItems, m_AssemblyName);
                    ribbonConfiguration.RibbonRemoveMissingItems(RibbonGroupID, FormularioItems);

                    RibbonGroupID = ribbonConfiguration.RibbonAddGroup(RibbonPageId, 2, "Reportes", m_AssemblyName);
                    FormularioItems = new List<string>();
                    FormularioItems.Add("Resumen Anual SAT");
                    ribbonConfiguration.RibbonAddItems(RibbonGroupID, FormularioItems, m_AssemblyName);
                    ribbonConfiguration.RibbonRemoveMissingItems(RibbonGroupID, FormularioItems);

                    RibbonGroupID = ribbonConfiguration.RibbonAddGroup(RibbonPageId, 3, "Pagos", m_AssemblyName);
                    FormularioItems = new List<string>();
                    FormularioItems.Add("Comprobantes con pagos SAT");
                    FormularioItems.Add("Resumen Anual de Pagos SAT");
                    ribbonConfiguration.RibbonAddItems(RibbonGroupID, FormularioItems, m_AssemblyName);
                    ribbonConfiguration.RibbonRemoveMissingItems(RibbonGroupID, FormularioItems);

                    RibbonGroupID = ribbonConfiguration.RibbonAddGroup(RibbonPageId, 4, "Nómina", m_AssemblyName);
                    FormularioItems = new List<string>();
                    FormularioItems.Add("Nóminas Importadas SAT");
                    ribbonConfiguration.RibbonAddItems(RibbonGroupID, FormularioItems, m_AssemblyName);
                    ribbonConfiguration.RibbonRemoveMissingItems(RibbonGroupID, FormularioItems);

                    RibbonGroupID = ribbonConfiguration.RibbonAddGroup(RibbonPageId, 5, "Catálogos", m_AssemblyName);
                    FormularioItems = new List<string>();
                    FormularioItems.Add("Clientes");
                    FormularioItems.Add("Proveedores");
                    FormularioItems.Add("Trabajadores");
                    ribbonConfiguration.RibbonAddItems(RibbonGroupID, FormularioItems, m_AssemblyName);
                    ribbonConfiguration.RibbonRemoveMissingItems(RibbonGroupID, FormularioItems);

                    // Runs only after all six groups are filled, so only groups left without items
                    // are affected.
                    ribbonConfiguration.RibbonRemoveEmptyGroups(RibbonPageId);
                }
            }
            catch (Exception er)
            {

                throw new Exception(er.Message);
            }
        }

        /// <summary>
        /// Extracts the embedded background to the process's current working directory, which is
        /// not necessarily the executable's folder. The file is written only when none by that name
        /// exists there; an existing file, even a different image, is kept.
        /// </summary>
        private bool InstallBackgroundImage()
        {
            const string BACKGROUND_FILE_NAME = "auditanetBackground.png";
            string backgroundFilePath = System.IO.Path.Combine(Environment.CurrentDirectory, BACKGROUND_FILE_NAME);

            if (!System.IO.File.Exists(backgroundFilePath))
            {
                byte[] data = CLS_Image.ConvertImageToByteArray(Properties.Resources.auditanetBackground, System.Drawing.Imaging.ImageFormat.Png);
                PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(backgroundFilePath, data);
            }

            // The second existence test makes registration depend on the file actually being
            // present, so if the write left no file, the client configuration is not given the
            // path. The method returns true in either case.
            if (System.IO.File.Exists(backgroundFilePath))
            {
                var clientConfig = new CLS_ClientConfiguration();
                clientConfig.InstallBackgroundImage(backgroundFilePath);
            }

            return true;
        }
        /// <summary>
        /// Gets or creates the default print formats of the SAT and Facturak voucher and recibo
        /// books, then the report definitions, cubes and generic reports for this program.
        /// </summary>
        private void verifyDefaultReport()
        {
            CLS_gComproanteSAT_BAL book = new CLS_gComproanteSAT_BAL();
            book.GetOrCreateDefaultFormatPrint();

            LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_ComprobanteBAL book2 = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_ComprobanteBAL();
            book2.GetOrCreateDefaultFormatPrint();

            CLS_ReciboSAT_BAL book3 = new CLS_ReciboSAT_BAL();
            book3.GetOrCreateDefaultFormatPrint();

            Facturak.Business.CLS_ReciboBAL book4 = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_ReciboBAL();
            book4.GetOrCreateDefaultFormatPrint();

            // The products report is got or created before the products cube is built, followed by
            // the monthly, annual, payment, audit and comparative client or supplier reports.
            CLS_Reports_BAL reportsBAL = new CLS_Reports_BAL();
            reportsBAL.getOrCreateReportProducts();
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

            // pago_generico builds many generic reports, not just payment ones. The leading 1
            // passed to each of its calls is forwarded unchanged.
            Facturak.Business.CLS_gMaestraBAL pago_generico = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_gMaestraBAL();
            pago_generico.GetOrCreateGetGenericPayments(1);

            // The field-name objects are created once and shared by all the generic report
            // builders below, so each builder receives the same instances.
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_gMaestraSATFieldNames natg_names = new EntityObjects.CLS_gMaestraSATFieldNames();
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_gComprobanteSATFieldNames cfdi_names = new EntityObjects.CLS_gComprobanteSATFieldNames();
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_gComprobanteDetalleSATFieldNames cfdiT_names = new EntityObjects.CLS_gComprobanteDetalleSATFieldNames();
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_RecbioSATFieldNames trabaja_names = new EntityObjects.CLS_RecbioSATFieldNames();

            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_PagoSATFieldsName pago_names = new EntityObjects.Complementos.Pagos.CLS_PagoSATFieldsName();
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_DoctoRelacionadoSATFieldsName docpagorel = new EntityObjects.Complementos.Pagos.CLS_DoctoRelacionadoSATFieldsName();

            pago_generico.GetOrCreateGetGenericRecibosDuplicados(1, natg_names, cfdi_names, trabaja_names);
            pago_generico.GetOrCreateGetGenericGetNominaExcel(1, natg_names, cfdi_names, trabaja_names);

            //complemente de pagos sat
            pago_generico.GetOrCreateGenericPagosProveedoresClientes(1, eTipoCadena.Proveedores, natg_names, pago_names, docpagorel);
            // The payment complement reports are created by two separate calls, suppliers first
            // and then clients, with the same field-name objects.
            pago_generico.GetOrCreateGenericPagosProveedoresClientes(1, eTipoCadena.Clientes, natg_names, pago_names, docpagorel);


            pago_generico.GerCreateGenericComprobantes(1);
            // Runs right after the generic comprobantes report is created, which is followed by
            // the detailed and summary invoice, top-100, duplicate, annual and 80-20 report
            // builders.
            reportsBAL.GetOrCreateReporteAuditoria3();


            pago_generico.GetOrCreateGetReporteFacturasDetallado(1, natg_names, cfdi_names, cfdiT_names);
            pago_generico.GetOrCreateGetReporteFacturasResumen(1, natg_names, cfdi_names);
            pago_generico.GetOrCreateGetReporteGetVentasCliente_100(1, natg_names, cfdi_names);
            pago_generico.GetOrCreateGetReporteGetComprasProveedor_100(1, natg_names, cfdi_names);
            pago_generico.GetOrCreateGetReporteGetComprasProducto_100(1, natg_names, cfdi_names, cfdiT_names);
            pago_generico.GetOrCreateGetReporteGetVentasProducto_100(1, natg_names);
            pago_generico.GetOrCreateGetReporteGetFacturasDuplicadas(1, natg_names);

            pago_generico.GetOrCreateGetReporteVentasAnualGeneric(1, natg_names, cfdi_names);
            pago_generico.GetOrCreateGetReporteComprasAnualGeneric(1, natg_names, cfdi_names);

            pago_generico.GetOrCreateReportVentasCliente8020Generic(1, natg_names);
            pago_generico.GetOrCreateReportComprasProveedores8020Generic(1, natg_names, cfdi_names);
            pago_generico.GetOrCreateReportComprasProductos8020Generic(1, natg_names, cfdi_names, cfdiT_names);

            pago_generico.GetOrCreateReportIngresosVsEgresosGeneric(1);

            pago_generico.GetOrCreateReportVentasProducto8020Generic(1, natg_names, cfdiT_names);
            pago_generico.GetOrCreateReportProductsAnual2Generic(1, natg_names, cfdi_names, cfdiT_names);

            // The client or supplier cube receives only the gMaestra field names; the company
            // versus SAT dashboard after it takes no arguments.
            pago_generico.GetCreateClientSupplierCube(1, natg_names);

            pago_generico.GetOrCreateReportDashBoardEmpresasVsSATAnual();

            //---------------------FACTURAS
            pago_generico.GetOrCreateGenericFacturasPagosProveedoresClientes(1, eTipoCadena.Proveedores, natg_names, pago_names, docpagorel);
            // Like the payment complement reports, the invoice-with-payment reports come as a
            // supplier call followed by a client call.
            pago_generico.GetOrCreateGenericFacturasPagosProveedoresClientes(1, eTipoCadena.Clientes, natg_names, pago_names, docpagorel);

            // The last two report definitions are created through CLS_Reports_BAL, after all the
            // generic reports.
            reportsBAL.GetOrCreateReporteAuditoriaFenreVik();
            reportsBAL.GetOrCreateReporteComprobantesDetalladoSAT();
        }
        private void verifyDashboards()
        {
            CLS_DashboardDefaultBAL defaultDashboards = new CLS_DashboardDefaultBAL();

        }

        /// <summary>
        /// Each BAL verifies its own stored procedures: the SAT recibo, the Facturak recibo, the
        /// reports, and ERP payments, in that order.
        /// </summary>
        private void verifyDefaultStoredProcedures()
        {
            CLS_ReciboSAT_BAL book = new CLS_ReciboSAT_BAL();
            book.VerifyDefaultStored();
            LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_ReciboBAL recibodefa = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_ReciboBAL();
            recibodefa.VerifyDefaultStored();

            CLS_Reports_BAL report_BAL = new CLS_Reports_BAL();
            report_BAL.VerifyDefaultProcedures();

            CLS_PagosERP_BAL book_crear_pagosp = new CLS_PagosERP_BAL();
            book_crear_pagosp.VerifyDefaultStored();

        }

        /// <summary>
        /// Runs after the stored procedures, verifying the functions of the Facturak recibo and
        /// gMaestra books.
        /// </summary>
        private void verifyDefaultFunctions()
        {
            Facturak.Business.CLS_ReciboBAL book = new Facturak.Business.CLS_ReciboBAL();
            book.VerifyDefaultFunctions();

            Facturak.Business.CLS_gMaestraBAL book2 = new Facturak.Business.CLS_gMaestraBAL();
            book2.VerifyDefaultFunctions();
        }

        private void AltergMaestraSATNUM_DOCs()
        {
            try
            {
                SqlHelper.ExecuteDatatable(Properties.Resources.script_gMaestraSAT_NUM_DOCs, CONFIG.CONN_STRING_BOOK, 3600);
            }
            catch (Exception)
            { }
        }
        /// <summary>
        /// Writes a DWORD of 9000 named after GetAssemblyName() plus ".exe" under the current
        /// user's FEATURE_BROWSER_EMULATION key. When OpenSubKey returns null, the key is created
        /// instead. The value is written again on every run and the key is closed afterwards; the
        /// method returns true whenever no exception is thrown.
        /// </summary>
        private bool FixIEBrowserEmulator()
        {
            var app_name = GetAssemblyName() + ".exe";
            var key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(@"SOFTWARE\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION", true);

            if (key == null)
            {
                key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@"SOFTWARE\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION");
            }

            key.SetValue(app_name, 9000, Microsoft.Win32.RegistryValueKind.DWord);

            key.Close();

            return true;
        }

        /// <summary>
        /// Creates table indexes under its own wait form, updating the caption before the longer
        /// steps. Each caption call is guarded by a null manager check and a visibility check, and
        /// the finally block closes the wait form whether the indexes succeed or fail.
        /// </summary>
        private void CreaIndicesATablas()
        {
            try
            {
                // Called while ExecuteAssemblyBookStructure may already have a form open; the
                // final false argument keeps ShowForm from throwing in that case. If the form is
                // hidden, it is shown again before the first caption is set.
                DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(new System.Windows.Forms.Form(), typeof(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Forms.WaitForm1), true, true, false);
                if (DevExpress.XtraSplashScreen.SplashScreenManager.Default!=null)
                {
                    if (!DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                        DevExpress.XtraSplashScreen.SplashScreenManager.Default.ShowWaitForm();
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Creando los índices para las tablas...");
                }
                // The gMaestra index on the SAT voucher book comes first, then the related-CFDI
                // index on the same instance.
                CLS_gComproanteSAT_BAL book1 = new CLS_gComproanteSAT_BAL();
                book1.CreateIdgMaestraIndex();
                if (DevExpress.XtraSplashScreen.SplashScreenManager.Default!=null)
                    if (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                        DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Creando indice relacion NC...");
                book1.CreateIndexComprobanteCFDIRelacionado();

                // The SAT recibo book gets its comprobante Id index and its nómina key index.
                CLS_ReciboSAT_BAL book2 = new CLS_ReciboSAT_BAL();
                book2.CreateIdComprobanteIndex();
                book2.CreateClaveNominaIndex();


                CLS_gMaestraSAT_BAL book4 = new CLS_gMaestraSAT_BAL();
                CLS_ProductBAL book5BAL = new CLS_ProductBAL();

                // The gMaestra SAT indexes are created in sequence: year-month-origin, annual
                // summary, imported vouchers, and vouchers with payment.
                book4.CreateAnioMesOrigenIndex();
                if (DevExpress.XtraSplashScreen.SplashScreenManager.Default!=null)
                    if (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                        DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Resumen Anual...");
                book4.CreateResumenAnualIndex();
                if (DevExpress.XtraSplashScreen.SplashScreenManager.Default!=null)
                    if (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                        DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Comprobantes Importados...");
                book4.CreateComprobantesImportadosIndex();
                if (DevExpress.XtraSplashScreen.SplashScreenManager.Default!=null)
                    if (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                        DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Comprobantes Con Pago...");
                book4.CreateComprobantesConPagoIndex();
                if (DevExpress.XtraSplashScreen.SplashScreenManager.Default!=null)
                    if (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                        DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Productos...");
                // The product index is the only call here that receives the book connection string
                // explicitly.
                book5BAL.CreateIndexProductosNUM_DOCAndClave(CONFIG.CONN_STRING_BOOK);
            }
            catch (Exception er)
            {
                throw er;
            }
            finally
            {
                // The wait form is closed only if a manager exists and it is visible. Later
                // captions in ExecuteAssemblyBookStructure therefore check visibility before
                // writing.
                if (DevExpress.XtraSplashScreen.SplashScreenManager.Default!=null)
                    if (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                        DevExpress.XtraSplashScreen.SplashScreenManager.Default.CloseWaitForm();
            }

        }
        /// <summary>
        /// Finds the task list coded InitialProcesses, or starts a new one. It adds the option
        /// configured in the client configuration and a default EXE entry when they are missing,
        /// and returns the list Id. The list is saved only when it has no positive Id or an item
        /// was added. This method is called from both verifyAuditaNETMenu and
        /// SetMenuOptionInClientConfig.
        /// </summary>
        private int CreateOrUpdateInitialTaskList()
        {
            try
            {
                CLS_TaskList BAL = new CLS_TaskList();

                CLS_TaskListInfo TaskListSearchInfo = new CLS_TaskListInfo();
                // The code is the lookup key; if FindBy returns several lists, the first is
                // reloaded through its Id and the others are ignored.
                TaskListSearchInfo.Code = "InitialProcesses";

                List<CLS_TaskListInfo> tmpList = BAL.FindBy(TaskListSearchInfo);
                if (tmpList != null && tmpList.Count > 0)
                    BAL = new CLS_TaskList(tmpList[0].Id);

                // Gives Find and Add a list to work on when a new or loaded task list has no
                // details.
                if (BAL.ListDetail == null)
                    BAL.ListDetail = new List<CLS_TaskItemInfo>();

                // Name, description and silent mode are set on every call. For a list that already
                // exists, they are written only when an item is added, because otherwise the
                // method returns without saving.
                BAL.Code = TaskListSearchInfo.Code;
                BAL.Name = "Procesos Iniciales";
                BAL.Description = "Lista de procesos que serán ejecutados al inicializar Minetra.";
                BAL.IsSilenceMode = true;

                // bError is set to true whenever an item is added to ListDetail, which forces
                // SaveTaskList at the end.
                bool bError = false;

                CLS_ClientConfiguration configBAL = new CLS_ClientConfiguration();
                // A positive opt means the client configuration names a menu option, which is
                // loaded and turned into a candidate task item; zero or a negative value skips
                // this block.
                int opt = configBAL.GetOptionType();

                CLS_OptionType optionbBAL = new CLS_OptionType();
                int optionTypeEXE = optionbBAL.GetId(CLS_OptionType.OptionTypesEnum.EXE);
                CLS_TaskItemInfo ItemInfo;
                if (opt > 0)
                {
                    ItemInfo = new CLS_TaskItemInfo();

                    CLS_MENU_FILE optionBAL = new CLS_MENU_FILE();
                    CLS_MenuOptionInfo OptionInfo = optionBAL.GetMenuOption(opt);

                    ItemInfo = new CLS_TaskItemInfo();
                    ItemInfo.ItemTypeId = OptionInfo.ItemType;
                    // For EXE options the task stores the option's parameters and file path. For
                    // other types it stores the long and short descriptions; for example, a LISTA
                    // option whose long description holds a list Id would carry that Id as its
                    // parameter.
                    ItemInfo.ItemParam = ItemInfo.ItemTypeId == optionTypeEXE ? OptionInfo.Parameters : OptionInfo.LongDescription;
                    ItemInfo.ItemDescription = ItemInfo.ItemTypeId == optionTypeEXE ? OptionInfo.FileFullPath : OptionInfo.ShortDescription;

                    int taskLitsType = optionbBAL.GetId(CLS_OptionType.OptionTypesEnum.LISTA);
                    // The candidate is skipped if its description equals this list's name, if its
                    // parameter equals this list's Id, or if it is itself a LISTA item. This keeps
                    // the list from containing an entry that refers to itself, such as the list
                    // option stored by SetMenuOptionInClientConfig.
                    if ((ItemInfo.ItemDescription.Trim() != BAL.Name.Trim() && ItemInfo.ItemParam.Trim() != BAL.Id.ToString()) && ItemInfo.ItemTypeId != taskLitsType)
                    {
                        // Duplicates are detected by the exact type, parameter and description
                        // triple; an item differing in any one of the three is added as new.
                        if (BAL.ListDetail.Find(x => x.ItemTypeId == ItemInfo.ItemTypeId && x.ItemParam == ItemInfo.ItemParam && x.ItemDescription == ItemInfo.ItemDescription) == null)
                        {
                            BAL.ListDetail.Add(ItemInfo);
                            bError = true;
                        }
                    }
                }

                // The default entry, the default executable with its fixed parameter string, is
                // checked for on every call, so it is always present in the saved list.
                ItemInfo = new CLS_TaskItemInfo()
                {
                    ItemTypeId = optionTypeEXE,
                    ItemParam = "&USR &PASS ANDE 1",
                    ItemDescription = m_DefaultGuardataExe
                };

                if (BAL.ListDetail.Find(x => x.ItemTypeId == ItemInfo.ItemTypeId && x.ItemParam == ItemInfo.ItemParam && x.ItemDescription == ItemInfo.ItemDescription) == null)
                {
                    BAL.ListDetail.Add(ItemInfo);
                    bError = true;
                }
                // Worked case: on a first run no list is found, items are added and SaveTaskList
                // produces the Id. On a later run the existing list has Id 7 and both items are
                // present, so 7 is returned without saving.
                return (BAL.Id > 0 && !bError) ? BAL.Id : BAL.SaveTaskList();

            }
            catch (Exception er)
            {


                throw new Exception(string.Format("CreateOrUpdateInitialTaskList: {0}", er.Message));
            }
        }
        /// <summary>
        /// Points the client configuration at the menu option that opens the initial processes
        /// list. It matches the option by LISTA type, the caption Procesos Iniciales and the list
        /// Id as its long description; for example, list Id 7 gives "7".
        /// </summary>
        private void SetMenuOptionInClientConfig()
        {
            try
            {
                CLS_OptionType optionbBAL = new CLS_OptionType();
                int taskLitsType = optionbBAL.GetId(CLS_OptionType.OptionTypesEnum.LISTA);

                CLS_MENU_FILE optionBAL = new CLS_MENU_FILE();

                CLS_MenuOptionInfo OptionInfo = new CLS_MenuOptionInfo();
                OptionInfo.ItemType = taskLitsType;
                OptionInfo.ShortDescription = "Procesos Iniciales";
                // CreateOrUpdateInitialTaskList runs again here. The Id it returns must match the
                // one that verifyAuditaNETMenu stored in the option, or no option is found.
                OptionInfo.LongDescription = CreateOrUpdateInitialTaskList().ToString();

                List<CLS_MenuOptionInfo> menu = new List<CLS_MenuOptionInfo>();
                menu = optionBAL.FindBy(OptionInfo, false);

                CLS_ClientConfiguration configBAL = new CLS_ClientConfiguration();
                CLS_EstuderConfigurationInfo configInfo = configBAL.GetConfig();
                // With no match the configuration is left unchanged. With one, the first match's
                // MenuId is copied into OptionTypeId and saved only when it differs, so repeated
                // runs do not resave it.
                if (menu != null && menu.Count > 0)
                {
                    if (configInfo.OptionTypeId != menu[0].MenuId)
                    {
                        configInfo.OptionTypeId = menu[0].MenuId;
                        configBAL.Save(configInfo);
                    }
                }
            }
            catch (Exception er)
            {

                throw new Exception(string.Format("SetMenuOptionInClientConfig: {0}", er.Message));
            }
        }



        /// <summary>
        /// Returns the Id of the first snapshot entry whose option name equals
        /// MenuConfig.OptionName; otherwise the BAL creates the item with the given menu and option
        /// configuration.
        /// </summary>
        public int CreateMenuItem(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, CLS_MenuInfo MenuConfig, CLS_MenuOptionInfo OptionConfig)
        {
            if (Menus != null)
            {
                CLS_MenuInfo Exist = Menus.Find(x => x.OptionName == MenuConfig.OptionName);
                if (Exist != null)
                    return Exist.Id;
            }

            return MenuBAL.CreateMenuItem(MenuConfig, OptionConfig);
        }
        /// <summary>
        /// With a null snapshot, an item is always created. Otherwise the first caption match is
        /// returned and ParentId, Description and ProgramCode are ignored, so an existing entry is
        /// never moved or updated.
        /// </summary>
        public int CreateMenuItem(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string ProgramCode)
        {
            if (Menus != null)
            {
                CLS_MenuInfo Exist = Menus.Find(x => x.OptionName == Caption);
                if (Exist != null)
                    return Exist.Id;
            }

            return MenuBAL.CreateMenuItem(ParentId, Caption, Description, ProgramCode);
        }
        /// <summary>
        /// Caption-only lookup, as in CreateMenuItem. Changing the option type, the OptionId or the
        /// icon of an option that already exists has no effect, because its Id is returned before
        /// CreateMenuOption is reached.
        /// </summary>
        public int CreateMenuOption(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string OptionType, int OptionId, System.Byte[] Icon, string UrlDocumentation, string ProgramCode)
        {
            if (Menus != null)
            {
                CLS_MenuInfo Exist = Menus.Find(x => x.OptionName == Caption);
                if (Exist != null)
                    return Exist.Id;
            }

            return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType, OptionId, Icon, UrlDocumentation, ProgramCode);
        }
        /// <summary>
        /// The path and parameter overload behaves the same way. Editing the parameter string of an
        /// existing caption in code does not update the stored option; only a caption missing from
        /// the snapshot reaches the BAL and is created with these values.
        /// </summary>
        public int CreateMenuOption(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string OptionType, string AssemblyPath, string Parameters, System.Byte[] Icon, string UrlDocumentacion, string ProgramCode)
        {
            if (Menus != null)
            {
                CLS_MenuInfo Exist = Menus.Find(x => x.OptionName == Caption);
                if (Exist != null)
                    return Exist.Id;
            }

            return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType, AssemblyPath, Parameters, Icon, UrlDocumentacion, ProgramCode);
        }
    }
}
