/*
 * Plugs this module into the host installer by supplying its name, description and icon, the list
 * of book structures it needs, and an install routine. ExecuteAssemblyBookStructure opens
 * connections and transactions through CLS_CHKConnections and drops two tables. It then runs the
 * base install and adds buttons, reports, menus, ribbon groups and a background image, alters the
 * article books, seeds procedures and configuration, and commits. Any exception leads to a
 * rollback attempt and a rethrow. The menu helpers near the end share one list of menus fetched
 * once in InstallHandle, and they reuse an entry with a matching caption instead of creating a
 * duplicate.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Drawing;
using System.Drawing.Imaging;

using System.IO;

using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;

using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.GeneralConfig;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Download;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Digitalizador;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Verification;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Comprobantes;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.EVRERA.Clases;

using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer
{
    /// <summary>
    /// Overrides the metadata and install hooks of CLS_AssemblyStructure. The host reads the book
    /// structures from GetDefaultBookStruct and calls ExecuteAssemblyBookStructure to apply the
    /// install.
    /// </summary>
    public class CHKBlackListsNET : CLS_AssemblyStructure
    {
        #region Constants
        /// <summary>
        /// Passed as the AssemblyPath of every "custom" menu option created in InstallHandle, so
        /// those options resolve against this module.
        /// </summary>
        public const string m_AssemblyName = "BlackListsNET";
        #endregion

        #region Overrides
        public override string GetAssemblyName()
        {
            // The name, description and icon all come from AssemblyIcons resource accessors, not
            // from the constant above.
            return AssemblyIcons.gl();
        }

        public override string GetAssemblyDescription()
        {
            return AssemblyIcons.gk();
        }

        public override Image GetAssemblyIcon()
        {
            return AssemblyIcons.t();
        }

        public override string GetAssemblyUrl()
        {
            // An empty string means the module declares no documentation URL.
            return String.Empty;
        }

        /// <summary>
        /// Builds twelve book structures in a fixed order, each for program code
        /// clsMinetraNames.eBook. The order is: the two download books, configuration, the control
        /// log, articles 69 and 69B, verification history, investigation status, company info,
        /// clients, suppliers and the digitizer book.
        /// </summary>
        public override List<CLS_BookStructure> GetDefaultBookStruct()
        {
            List<CLS_BookStructure> BookStructList = new List<CLS_BookStructure>();

            #region CHK BlackListasNET

            // CHK is set to true only on the instances used here to describe structures. The
            // install routine below creates its own CLS_DowloadBAL, CLS_Articulo69BAL and
            // CLS_Articulo69B_BAL instances without setting it.
            CLS_DowloadBAL App_Config = new CLS_DowloadBAL() { CHK = true };
            // The same download object supplies both the 69 and the 69B structure, each with an
            // empty second argument.
            BookStructList.Add(App_Config.GetBookStructure69(clsMinetraNames.eBook, String.Empty));
            BookStructList.Add(App_Config.GetBookStructure69B(clsMinetraNames.eBook, String.Empty));


            CLS_ConfiguracionLNBAL Config = new CLS_ConfiguracionLNBAL();
            BookStructList.Add(Config.GetBookStructure(clsMinetraNames.eBook));

            CLS_BitacoraControl_LN_BAL Control = new CLS_BitacoraControl_LN_BAL();
            BookStructList.Add(Control.GetBookStructure(clsMinetraNames.eBook));

            CLS_Articulo69BAL A69 = new CLS_Articulo69BAL() { CHK = true };
            BookStructList.Add(A69.GetBookStructure(clsMinetraNames.eBook));

            CLS_Articulo69B_BAL A69B = new CLS_Articulo69B_BAL() { CHK = true };
            BookStructList.Add(A69B.GetBookStructure(clsMinetraNames.eBook));

            CLS_HistorialVerificacionArticulo69BAL Historial = new CLS_HistorialVerificacionArticulo69BAL();
            BookStructList.Add(Historial.GetBookStructure(clsMinetraNames.eBook));

            CLS_EstatusInvestigacionBAL Estatus = new CLS_EstatusInvestigacionBAL();
            BookStructList.Add(Estatus.GetBookStructure(clsMinetraNames.eBook));



            CLS_CompaniaBAL CompanyInfo = new CLS_CompaniaBAL();
            BookStructList.Add(CompanyInfo.GetCompanyInfoBookStructure(clsMinetraNames.eBook));
            
            Client Clients = new Client();
            BookStructList.Add(Clients.GetClientsBookStructure(clsMinetraNames.eBook));

            CLS_SupplierBAL Suppliers = new CLS_SupplierBAL();
            BookStructList.Add(Suppliers.GetBookStructure(clsMinetraNames.eBook));

            //Comprobantes
            CLS_Digitalizador_BAL Libro_Digital = new CLS_Digitalizador_BAL();
            BookStructList.Add(Libro_Digital.GetBookStructure(clsMinetraNames.eBook));

            #endregion

            return BookStructList;
        }

        /// <summary>
        /// Returns the security id produced by the base install when every step succeeds and
        /// commits. Returns 0 when no connection property was set, and throws on any failure.
        /// </summary>
        public override int ExecuteAssemblyBookStructure()
        {
            CLS_CHKConnections fConnections = new CLS_CHKConnections();
            try
            {
                // Must run before the reflection check below, because that check inspects the
                // properties this call is expected to fill.
                fConnections.StartConnectionsAndTransactions();
                // Reads every public property of fConnections by reflection and continues only if
                // at least one is non-null. Example: if all are still null, All returns true, the
                // negation is false, the whole install is skipped and the method falls through to
                // return 0. A type with no public properties would also skip, because All over an
                // empty set is true.
                if (!fConnections.GetType().GetProperties().All(a => a.GetValue(fConnections) == null))
                {
                    #region Alters and Setups
                    
                    // Both tables are dropped before the base install runs, so everything after
                    // sees them already removed.
                    CLS_DowloadBAL objCLS_DowloadBAL = new CLS_DowloadBAL();
                    objCLS_DowloadBAL.DropTablaLN(clsMinetraNames.TableValidaciones);
                    objCLS_DowloadBAL.DropTablaLN(clsMinetraNames.OldTable);

                    // The value returned by the base install becomes this method's result on
                    // success.
                    int SecurityId = base.ExecuteAssemblyBookStructure();

                    // These five steps run in this order, after the base install. InstallHandle
                    // creates the menu options whose captions GetControlInformation later lists
                    // for the ribbon, so it runs first. The boolean from
                    // InstallOldVerificationsButton is not used.
                    InstallWorDefaultButones_verificarProv();
                    Reportes();
                    InstallHandle();
                    GetControlInformation();
                    InstallOldVerificationsButton();

                    CLS_Articulo69BAL objCLS_Articulo69BAL = new CLS_Articulo69BAL();
                    // The article books are altered only after the base install has run.
                    objCLS_Articulo69BAL.AlaterBook69();

                    CLS_Articulo69B_BAL objCLS_Articulo69BBAL = new CLS_Articulo69B_BAL();
                    objCLS_Articulo69BBAL.AlaterBook69B();

                    CLS_HistorialVerificacionArticulo69BAL objCLS_HistorialVerificacionArticulo69BAL = new CLS_HistorialVerificacionArticulo69BAL();
                    objCLS_HistorialVerificacionArticulo69BAL.AlaterBookHistorial();

                    CLS_EstatusInvestigacionBAL objCLS_EstatusInvestigacionBAL = new CLS_EstatusInvestigacionBAL();
                    objCLS_EstatusInvestigacionBAL.InstallDefaultValues();
                    
                    #region Agregar Procedimientos al Hacer el Primer Install de la version 2017.12.06
                    // Calls both article verifiers with true. The same public method can also be
                    // called outside this install.
                    ProceduresDefault();
                    #endregion

                    #region Comprobantes

                    InstallComprobantesButtons();

                    #endregion

                    #region Configuracion Data para que se llene la configuración del Cliente

                    CLS_ConfiguracionLNBAL objCLS_ConfiguracionLNBAL = new CLS_ConfiguracionLNBAL();
                    // Default client configuration is inserted as the last step before commit.
                    objCLS_ConfiguracionLNBAL.InsertDefaultConfig();                    

                    #endregion

                    #endregion

                    // Reached only if no step threw. Any exception above skips this commit and
                    // goes to the catch block.
                    fConnections.CloseWithCommit();
                    return SecurityId;
                }
            }
            catch (Exception ex)
            {

                // Rollback is attempted only when the static SqlHelper.CHKConnections is not null,
                // not fConnections itself. When it is null, the exception is rethrown with no
                // rollback call.
                if (SqlHelper.CHKConnections != null)
                {
                    fConnections.CloseWithRollBack();
                }

                // Wraps only the message, so the original exception type, stack trace and inner
                // exception are not carried over. Example: a failure with message "Timeout"
                // surfaces as "Error Timeout".
                throw new Exception(string.Format("Error {0}", ex.Message));
            }
            // Reached only when the connection check above found every property null.
            return 0;
        }
        #endregion

        /// <summary>
        /// Gets or creates the default integrator supplier and the default integrator client. Each
        /// Id is then passed to addButonIntegrador on the same verification object, supplier first
        /// and client second.
        /// </summary>
        private void InstallWorDefaultButones_verificarProv()
        {
            CLS_SupplierBAL objSuppliers = new CLS_SupplierBAL();
            
            var cls_SupplierInfoIntegrador = objSuppliers.GetOrCreateDefaultIntegrador();
            CLS_VerificationBAL objVerificationBAL = new CLS_VerificationBAL();
            objVerificationBAL.addButonIntegrador(cls_SupplierInfoIntegrador.Id);

            Client objClients = new Client();
            var cls_ClientInfoIntegrador = objClients.GetOrCreateDefaultIntegrador();
            objVerificationBAL.addButonIntegrador(cls_ClientInfoIntegrador.Id);
        }

        /// <summary>
        /// Seeds default procedures for article 69 and then for article 69B, passing true to both
        /// verifiers.
        /// </summary>
        public void ProceduresDefault()
        {
            CLS_Articulo69BAL ArticuloBAL = new CLS_Articulo69BAL();
            CLS_Articulo69B_BAL Articulo69BBAL = new CLS_Articulo69B_BAL();
            ArticuloBAL.VerifyDefaultProceduresA69(true);
            Articulo69BBAL.VerifyDefaultProceduresA69B(true);
        }

        /// <summary>
        /// Calls twelve report getters in sequence. The order is: individual and general
        /// verification results for 69 and 69B, the acknowledgement reports, invoice and payment
        /// reports for AuditaNET and Guardata, and the per-division summaries for 69 and 69B. The
        /// returned ids are not used.
        /// </summary>
        public void Reportes()
        {
            CLS_ReportsBAL objCLS_ReportsBAL = new CLS_ReportsBAL();
            int ReportIndividual = objCLS_ReportsBAL.getOrCreateReportVerificationResultIndivisual69();
            int ReportGeneral = objCLS_ReportsBAL.getOrCreateReportVerificationResultGeneral69();

            int _ReportGeneral69B = objCLS_ReportsBAL.getOrCreateReportVerificationResultGeneral69B();
            objCLS_ReportsBAL.getOrCreateReportVerificationResultIndivisual69B();


            objCLS_ReportsBAL.getOrCreateReportAcuseVerificacionArt69();
            objCLS_ReportsBAL.getOrCreateReportAcuseVerificacionArt69B();

            //facturasAudita
            objCLS_ReportsBAL.GetOrCreateReporteFacturasAuditaNET();
            objCLS_ReportsBAL.GetOrCreateReportePagosAuditaNET();
            objCLS_ReportsBAL.GetOrCreateReporteFacturasGuardata();
            objCLS_ReportsBAL.GetOrCreateReportePagosGuardata();

            objCLS_ReportsBAL.GetOrCreateReportConcentradoXDivisionArticulo69();
            objCLS_ReportsBAL.GetOrCreateReportConcentradoXDivisionArticulo69B();
        }

        /// <summary>
        /// Builds the menu tree under the program's root. It fetches menus once with ParentId 0 and
        /// ProgramCode eBook, then routes every item and option through the helpers below, which
        /// reuse an existing entry when its caption matches.
        /// </summary>
        private void InstallHandle()
        {
            try
            {
                CLS_MENU objMENU = new CLS_MENU();
                CLS_MenuInfo each = new CLS_MenuInfo()
                {
                    ParentId = 0,
                    ProgramCode = clsMinetraNames.eBook
                };
                // This list is not refreshed after each creation. Only entries returned here can
                // be reused within a single run.
                List<CLS_MenuInfo> Menus = objMENU.FindBy(each);

                CLS_Book objBook = new CLS_Book();
                objBook.GetBook("PiensaSAT-99");

                // The root item is keyed by clsMinetraNames.eBook with ParentId 0. Every other
                // menu hangs off the Id returned here. The braces below only mirror the menu tree
                // and do not change behaviour.
                int MENU_SAT = CreateMenuItem(objMENU, Menus, 0, clsMinetraNames.eBook, String.Empty, clsMinetraNames.eBook);
                {
                    int BLACKLISTNET_MENÚ = CreateMenuItem(objMENU, Menus, MENU_SAT, "BlackLists NET", String.Empty, clsMinetraNames.eBook);
                    {
                        int TEXTOSDISPONIBLES_MENÚ = CreateMenuItem(objMENU, Menus, BLACKLISTNET_MENÚ, "Textos Disponibles 69", String.Empty, clsMinetraNames.eBook);
                        {
                            // Each custom option carries m_AssemblyName, a parameter string and an
                            // icon converted to PNG bytes. The parameter string and assembly path
                            // are passed through unchanged.
                            CreateMenuOption(objMENU, Menus, TEXTOSDISPONIBLES_MENÚ, "Consulta 69", String.Empty, "custom", m_AssemblyName, "05F90FE3-A608-42B7-88EA-A6D2B8DEEC78", CLS_Image.ConvertImageToByteArray(AssemblyIcons.l(), ImageFormat.Png), String.Empty, clsMinetraNames.eBook);
                            // This caption also appears under "Verificar al Proveedor". Lookup
                            // matches on caption alone, ignoring the parent, so when the fetched
                            // list already holds an entry with this caption, both calls return
                            // that same Id and neither creates one.
                            CreateMenuOption(objMENU, Menus, TEXTOSDISPONIBLES_MENÚ, "Digitalizar artículo 69 escaneado", String.Empty, "custom", m_AssemblyName, "05F90FE3-A608-42B7-88EA-A6D2B8DEEC7C", CLS_Image.ConvertImageToByteArray(AssemblyIcons.fh(), ImageFormat.Png), String.Empty, clsMinetraNames.eBook);
                        }
                        int VERIFICARALPROVEEDOR_MENÚ = CreateMenuItem(objMENU, Menus, BLACKLISTNET_MENÚ, "Verificar al Proveedor", String.Empty, clsMinetraNames.eBook);
                        {
                            CreateMenuOption(objMENU, Menus, VERIFICARALPROVEEDOR_MENÚ, "69", String.Empty, "custom", m_AssemblyName, "CHK6001", CLS_Image.ConvertImageToByteArray(AssemblyIcons.l(), ImageFormat.Png), String.Empty, clsMinetraNames.eBook);
                            CreateMenuOption(objMENU, Menus, VERIFICARALPROVEEDOR_MENÚ, "Digitalizar artículo 69 escaneado", String.Empty, "custom", m_AssemblyName, "05F90FE3-A608-42B7-88EA-A6D2B8DEEC7C", CLS_Image.ConvertImageToByteArray(AssemblyIcons.fh(), ImageFormat.Png), String.Empty, clsMinetraNames.eBook);
                            CreateMenuOption(objMENU, Menus, VERIFICARALPROVEEDOR_MENÚ, "Historial de verificaciones", String.Empty, "custom", m_AssemblyName, "CHK7002", CLS_Image.ConvertImageToByteArray(AssemblyIcons.r(), ImageFormat.Png), String.Empty, clsMinetraNames.eBook);
                            CreateMenuOption(objMENU, Menus, VERIFICARALPROVEEDOR_MENÚ, "Reportes", String.Empty, "custom", m_AssemblyName, "CHK7003", CLS_Image.ConvertImageToByteArray(AssemblyIcons.r(), ImageFormat.Png), String.Empty, clsMinetraNames.eBook);
                        }
                    }

                    // The second branch under the root holds the AuditaNET submenus and a "Notas
                    // de Débito" item with no options.
                    int AUDITORÍADECOMPROBANTES_MENÚ = CreateMenuItem(objMENU, Menus, MENU_SAT, "Auditoría de Comprobantes", String.Empty, clsMinetraNames.eBook);
                    {
                        int Menu_AuditaNET = CreateMenuItem(objMENU, Menus, AUDITORÍADECOMPROBANTES_MENÚ, "AuditaNET", String.Empty, clsMinetraNames.eBook);
                        {
                            int Menu_Audita = CreateMenuItem(objMENU, Menus, Menu_AuditaNET, "Comprobantes Audita", String.Empty, clsMinetraNames.eBook);
                            {
                                CreateMenuOption(objMENU, Menus, Menu_Audita, "Comprobantes", String.Empty, "custom", m_AssemblyName, "CHK9002", CLS_Image.ConvertImageToByteArray(AssemblyIcons.u(), ImageFormat.Png), String.Empty, clsMinetraNames.eBook);
                                CreateMenuOption(objMENU, Menus, Menu_Audita, "Clientes", String.Empty, "custom", m_AssemblyName, "CHK9003", CLS_Image.ConvertImageToByteArray(AssemblyIcons.ge(), ImageFormat.Png), String.Empty, clsMinetraNames.eBook);
                                CreateMenuOption(objMENU, Menus, Menu_Audita, "Proveedores", String.Empty, "custom", m_AssemblyName, "CHK9004", CLS_Image.ConvertImageToByteArray(AssemblyIcons.b(), ImageFormat.Png), String.Empty, clsMinetraNames.eBook);
                            }
                            
                            // The GuardataNET, Auditoria and Auditores submenus are siblings of
                            // "Comprobantes Audita" under AuditaNET. Each gets its own custom
                            // options.
                            var intMenu_GuardataNET = CreateMenuItem(objMENU, Menus, Menu_AuditaNET, "Compras GuardataNET", String.Empty, clsMinetraNames.eBook);
                            CreateMenuOption(objMENU, Menus, intMenu_GuardataNET, "Empresa", String.Empty, "custom", m_AssemblyName, "CHK9005", CLS_Image.ConvertImageToByteArray(AssemblyIcons.d(), ImageFormat.Png), String.Empty, clsMinetraNames.eBook);
                            CreateMenuOption(objMENU, Menus, intMenu_GuardataNET, "Facturas", String.Empty, "custom", m_AssemblyName, "CHK9006", CLS_Image.ConvertImageToByteArray(AssemblyIcons.c(), ImageFormat.Png), String.Empty, clsMinetraNames.eBook);
                            
                            var intMenu_AuditoriaNET = CreateMenuItem(objMENU, Menus, Menu_AuditaNET, "Compras Auditoria", String.Empty, clsMinetraNames.eBook);
                            CreateMenuOption(objMENU, Menus, intMenu_AuditoriaNET, "Facturas Auditoria", String.Empty, "custom", m_AssemblyName, "CHK9007", CLS_Image.ConvertImageToByteArray(AssemblyIcons.n(), ImageFormat.Png), String.Empty, clsMinetraNames.eBook);
                            CreateMenuOption(objMENU, Menus, intMenu_AuditoriaNET, "Pagos", String.Empty, "custom", m_AssemblyName, "CHK9008", CLS_Image.ConvertImageToByteArray(AssemblyIcons.w(), ImageFormat.Png), String.Empty, clsMinetraNames.eBook);
                            
                            var intMenu_Auditores = CreateMenuItem(objMENU, Menus, Menu_AuditaNET, "Auditores", String.Empty, clsMinetraNames.eBook);
                            CreateMenuOption(objMENU, Menus, intMenu_Auditores, "Empresas", String.Empty, "custom", m_AssemblyName, "CHK9009", CLS_Image.ConvertImageToByteArray(AssemblyIcons.e(), ImageFormat.Png), String.Empty, clsMinetraNames.eBook);
                            CreateMenuOption(objMENU, Menus, intMenu_Auditores, "Personas", String.Empty, "custom", m_AssemblyName, "CHK9010", CLS_Image.ConvertImageToByteArray(AssemblyIcons.f(), ImageFormat.Png), String.Empty, clsMinetraNames.eBook);
                        }
                        
                        CreateMenuItem(objMENU, Menus, AUDITORÍADECOMPROBANTES_MENÚ, "Notas de Débito", String.Empty, clsMinetraNames.eBook);
                    }

                    // The third branch under the root groups credit and debit notes. Only the
                    // "Débitos" submenu receives options.
                    var intMenu_Notas = CreateMenuItem(objMENU, Menus, MENU_SAT, "Notas", String.Empty, clsMinetraNames.eBook);
                    {
                        CreateMenuItem(objMENU, Menus, intMenu_Notas, "Notas de Crédito", String.Empty, clsMinetraNames.eBook);
                        var intMenu_NotasDebito = CreateMenuItem(objMENU, Menus, intMenu_Notas, "Débitos", String.Empty, clsMinetraNames.eBook);
                        CreateMenuOption(objMENU, Menus, intMenu_NotasDebito, "Captura de Notas de Débito", String.Empty, "custom", m_AssemblyName, "CHK9011", CLS_Image.ConvertImageToByteArray(AssemblyIcons.j(), ImageFormat.Png), String.Empty, clsMinetraNames.eBook);
                        CreateMenuOption(objMENU, Menus, intMenu_NotasDebito, "Facturas por Nota de Débito", String.Empty, "custom", m_AssemblyName, "CHK9012", CLS_Image.ConvertImageToByteArray(AssemblyIcons.k(), ImageFormat.Png), String.Empty, clsMinetraNames.eBook);
                    }

                    var intMENU_Generales = CreateMenuItem(objMENU, Menus, MENU_SAT, "Generales", String.Empty, clsMinetraNames.eBook);
                    // The configuration option is created with a null icon, unlike every other
                    // option here.
                    CreateMenuOption(objMENU, Menus, intMENU_Generales, "Configuración", String.Empty, "custom", m_AssemblyName, "CHK10001", null, String.Empty, clsMinetraNames.eBook);
                }
            }
            catch (Exception ex)
            {
                // Rethrows with the message only, so the original stack trace and type are lost
                // before the install-level catch adds its own prefix.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Lays out the ribbon page for this program and places two groups at positions 0 and 1.
        /// Each group gets the buttons named in a caption list, and any item not in that list is
        /// then removed from the group. Empty groups are removed last, so a group left with nothing
        /// after those removals is dropped too.
        /// </summary>
        private void GetControlInformation()
        {
            try
            {
                CLS_RibbonConfiguration objCls_RibbonConfiguration = new CLS_RibbonConfiguration();

                // The returned page id anchors every group added below. RibbonFixGroupProgramCode
                // is applied to that page before any group is added.
                int RibbonPage = objCls_RibbonConfiguration.RibbonAddPage(clsMinetraNames.eBook, clsMinetraNames.eBook);
                objCls_RibbonConfiguration.RibbonFixGroupProgramCode(RibbonPage, clsMinetraNames.eBook);

                int Group_Consultas = objCls_RibbonConfiguration.RibbonAddGroup(RibbonPage, 0, "Catalogo Textos Disponibles", clsMinetraNames.eBook);
                List<string> ButtonsT = new List<string>() { "Consulta 69", "Digitalizar artículo 69 escaneado" };
                // Items are identified by caption strings that match menu option captions created
                // in InstallHandle.
                objCls_RibbonConfiguration.RibbonAddItems(Group_Consultas, ButtonsT, clsMinetraNames.eBook);
                //Remueve los items que no estan visibles.
                objCls_RibbonConfiguration.RibbonRemoveMissingItems(Group_Consultas, ButtonsT);
                
                //****** PESTANA VERIFICACION ****//
                Group_Consultas = objCls_RibbonConfiguration.RibbonAddGroup(RibbonPage, 1, "Pestaña Verificación", clsMinetraNames.eBook);
                // The local Group_Consultas is reused for the second group, so the two removal
                // calls each act on the group created just before them.
                List<string> ButtonsVerificacion = new List<string>() { "Reportes", "Historial de verificaciones" };
                objCls_RibbonConfiguration.RibbonAddItems(Group_Consultas, ButtonsVerificacion, clsMinetraNames.eBook);
                //Remueve los items que no estan visibles.
                objCls_RibbonConfiguration.RibbonRemoveMissingItems(Group_Consultas, ButtonsVerificacion);

                //Remueve los grupos que no tengan items
                objCls_RibbonConfiguration.RibbonRemoveEmptyGroups(RibbonPage);
            }
            catch (Exception ex)
            {
                // Message-only rethrow, as in InstallHandle.
                throw new Exception(ex.Message);
            }
        }
        
        /// <summary>
        /// Handles the AuditaNET and Guardata invoice modules the same way. For each one it gets or
        /// creates the invoices-by-payments subset, then adds the visual buttons only when a subset
        /// came back non-null.
        /// </summary>
        private void InstallComprobantesButtons()
        {
            ComprobantesBAL objComprobantesBAL = new ComprobantesBAL();

            CLS_SubsetInfo objCLS_SubsetInfoAudita = objComprobantesBAL.GetCreateSubsetFacturasByPagos(CLS_Enums_Info.InvoicesModule.AuditaNET);
            if (objCLS_SubsetInfoAudita != null)
            {
                objComprobantesBAL.AddBotonesVisualesToSubsetFacturas(objCLS_SubsetInfoAudita.Id, CLS_Enums_Info.InvoicesModule.AuditaNET);
            }

            CLS_SubsetInfo objCLS_SubsetInfoGuardata = objComprobantesBAL.GetCreateSubsetFacturasByPagos(CLS_Enums_Info.InvoicesModule.Guardata);
            if (objCLS_SubsetInfoGuardata != null)
            {
                objComprobantesBAL.AddBotonesVisualesToSubsetFacturas(objCLS_SubsetInfoGuardata.Id, CLS_Enums_Info.InvoicesModule.Guardata);
            }
        }

        #region Funciones genericas        

        /// <summary>
        /// All four helpers follow one rule. They search Menus for an entry whose OptionName equals
        /// the caption (exact, case-sensitive string equality, parent ignored) and return its Id.
        /// Otherwise, or when Menus is null, they delegate creation to CLS_MENU. Example: with an
        /// entry "Reportes" of Id 57 in Menus, a call with caption "Reportes" returns 57 and never
        /// reaches MenuBAL.
        /// </summary>
        public int CreateMenuItem(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, CLS_MenuInfo MenuConfig, CLS_MenuOptionInfo OptionConfig)
        {
            if (Menus != null)
            {
                // This overload reads the caption from MenuConfig.OptionName and passes both
                // config objects through to the creator.
                CLS_MenuInfo MenuExist = Menus.Find(a => a.OptionName == MenuConfig.OptionName);
                if (MenuExist != null)
                {
                    return MenuExist.Id;
                }
            }
            return MenuBAL.CreateMenuItem(MenuConfig, OptionConfig);
        }

        /// <summary>
        /// This overload creates an item from plain values: parent id, caption, description and
        /// program code.
        /// </summary>
        public int CreateMenuItem(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string ProgramCode)
        {
            if (Menus != null)
            {
                CLS_MenuInfo MenuExist = Menus.Find(a => a.OptionName == Caption);
                if (MenuExist != null)
                {
                    return MenuExist.Id;
                }
            }
            return MenuBAL.CreateMenuItem(ParentId, Caption, Description, ProgramCode);
        }

        /// <summary>
        /// This option overload identifies its target by an integer OptionId rather than by an
        /// assembly path and parameters.
        /// </summary>
        public int CreateMenuOption(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string OptionType, int OptionId, byte[] Icon, string UrlDocumentation, string ProgramCode)
        {
            if (Menus != null)
            {
                CLS_MenuInfo MenuExist = Menus.Find(a => a.OptionName == Caption);
                if (MenuExist != null)
                {
                    return MenuExist.Id;
                }
            }
            return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType, OptionId, Icon, UrlDocumentation, ProgramCode);

        }

        /// <summary>
        /// This is the overload InstallHandle uses. It sends the assembly path and parameter string
        /// to CLS_MENU when no caption matches.
        /// </summary>
        public int CreateMenuOption(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string OptionType, string AssemblyPath, string Parameters, byte[] Icon, string UrlDocumentacion, string ProgramCode)
        {
            if (Menus != null)
            {
                CLS_MenuInfo MenuExist = Menus.Find(a => a.OptionName == Caption);
                if (MenuExist != null)
                {
                    return MenuExist.Id;
                }
            }
            return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType, AssemblyPath, Parameters, Icon, UrlDocumentacion, ProgramCode);
        }

        /// <summary>
        /// Writes the PNG from AssemblyIcons.g() as "ghh.png" in the process's current directory
        /// when no such file exists there, and never overwrites one that does. If the file is
        /// present afterwards, it is installed as the client background image. Always returns true.
        /// </summary>
        private bool InstallOldVerificationsButton()
        {
            string imageOldVerificationName = "ghh.png";
            string pathSampleImage = System.IO.Path.Combine(Environment.CurrentDirectory, imageOldVerificationName);

            if (!File.Exists(pathSampleImage))
            {
                byte[] fileImage = CLS_Image.ConvertImageToByteArray(AssemblyIcons.g(), ImageFormat.Png);
                CLS_FileAccess.WriteFile(pathSampleImage, fileImage);
            }


            // Checked again because the write above may not have produced the file. The background
            // image is installed only when the file really exists.
            if (File.Exists(pathSampleImage))
            {
                CLS_ClientConfiguration objCls_ClientConfiguration = new CLS_ClientConfiguration();
                objCls_ClientConfiguration.InstallBackgroundImage(pathSampleImage);
            }

            return true;
        }
        #endregion
    }
}
