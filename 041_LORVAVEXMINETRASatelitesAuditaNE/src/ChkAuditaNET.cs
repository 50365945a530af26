/*
 * Registers the assembly's book structures and, when its verification entry point runs, brings the
 * database and workstation into the shape the program needs. ChkAuditaNET overrides the base
 * assembly-structure hooks. GetDefaultBookStruct returns the list of book definitions.
 * ExecuteAssemblyBookStructure opens connections, runs the base verification and then a long fixed
 * sequence of get-or-create steps for catalogs, reports, subsets, integradores, stored procedures,
 * dashboards, indexes, menu, ribbon, permissions, registry values and templates. Those steps share
 * the connections object published on SqlHelper and end in one commit, or in a rollback if any
 * step throws. Order matters: menu options look up report, dashboard and subset ids that earlier
 * steps create.
 */
using System;
using System.Collections.Generic;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Dynamic;
using Ionic.Zip;
using System.Linq;
using System.Windows.Forms;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using nsConfigFiles;
using LORVAVEX.EVRERA.Clases;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CatalogosCFDI;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Complementos.ImpLocal;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Clases;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ContabilidadElectronica;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BussinesLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Restricciones;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.Digitalizador;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos;
using LORVAVEX.LIBS.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CatalogosCFDI;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Funciones;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects;
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Plugs into the base CLS_AssemblyStructure: the overrides supply name, description, icon and
    /// book list, and ExecuteAssemblyBookStructure adds the program-specific setup around the base
    /// verification. The class holds no instance fields besides constants, and every helper creates
    /// its own BAL objects. Reordering helpers is therefore constrained only by the database rows
    /// one step creates and a later step reads, not by shared in-memory state.
    /// </summary>
    public class ChkAuditaNET: CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure
    {
        /// <summary>
        /// Program code passed to every book structure, menu item, menu option and ribbon call made
        /// here, and public so other code can compare against it. The root menu search filters by
        /// this value, and rows created by earlier runs carry whatever value was in effect then.
        /// </summary>
        public const string m_AssemblyName = "AuditaNET";
        private const string m_AssemblyDescription = "";
        /// <summary>
        /// Executable launched by nearly all EXE-type menu options and by the closing item of the
        /// initial task list. One option in verifyAuditaNETMenu names a different executable as a
        /// literal instead.
        /// </summary>
        private const string m_DefaultGuardataExe = "AuditaNET.exe";
        private const string m_DefaultIntegradorCode = "eIntegradorTrabajadores";
                
        public ChkAuditaNET()
        {
        }

        /// <summary>
        /// Returns the ProgramName resource rather than m_AssemblyName. The browser-emulation
        /// registry method appends ".exe" to this value to form its registry value name, so that
        /// setting applies only if the resource matches the executable's file name.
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
            return "www.auditanet.example";
        }

        /// <summary>
        /// Builds the book definitions handed to the base class, one structure call per BAL, each
        /// tagged with m_AssemblyName. Most books come in pairs: a class from this assembly and a
        /// similarly named class from Guardata.Core. A few BALs contribute several books through
        /// numbered GetBookStructureN methods. The list keeps insertion order, and any constructor
        /// or structure call that throws aborts the whole list.
        /// </summary>
        public override List<CLS_BookStructure> GetDefaultBookStruct()
        {
            List<CLS_BookStructure> rowBooks = new List<CLS_BookStructure>();

            // This assembly's comprobante book comes first, then the Guardata.Core counterpart.
            // The same pairing repeats below for bitácora, gMaestra, recibo, agrupaciones, grupos
            // de comprobantes and grupos de nombres.
            CLS_gComproanteSAT_BAL oGComproanteSAT_BAL = new CLS_gComproanteSAT_BAL();
            rowBooks.Add(oGComproanteSAT_BAL.GetBookStructure(m_AssemblyName));

            Guardata.Core.BusinessLayer.CLS_gComprobanteBAL oGComproanteBAL = new Guardata.Core.BusinessLayer.CLS_gComprobanteBAL();
            rowBooks.Add(oGComproanteBAL.GetBookStructure(m_AssemblyName));            

            CLS_Bitacora_BAL oBitacora_BAL = new CLS_Bitacora_BAL();
            rowBooks.Add(oBitacora_BAL.GetBookStructure(m_AssemblyName));

            Guardata.Core.BusinessLayer.CLS_BitacoraBAL oBitacoraBAL = new Guardata.Core.BusinessLayer.CLS_BitacoraBAL();
            rowBooks.Add(oBitacoraBAL.GetBookStructure(m_AssemblyName));            

            CLS_gMaestraSAT_BAL oGMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
            rowBooks.Add(oGMaestraSAT_BAL.GetBookStructure(m_AssemblyName));

            Guardata.Core.BusinessLayer.CLS_gMaestraBAL oGMaestraBAL = new Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
            rowBooks.Add(oGMaestraBAL.GetBookStructure(m_AssemblyName));

            // CLS_CompaniaBAL and several later BALs (clients, employees, sucursales, series)
            // expose differently named structure methods rather than GetBookStructure. Each still
            // returns one CLS_BookStructure for the list.
            CLS_CompaniaBAL oCLS_CompaniaBAL = new CLS_CompaniaBAL();
            rowBooks.Add(oCLS_CompaniaBAL.GetCompanyInfoBookStructure(m_AssemblyName));

            CLS_ReciboSAT_BAL oReciboBAL = new CLS_ReciboSAT_BAL();
            rowBooks.Add(oReciboBAL.GetBookStructure(m_AssemblyName));

            Guardata.Core.BusinessLayer.CLS_ReciboBAL oNominaSATBAL = new Guardata.Core.BusinessLayer.CLS_ReciboBAL();
            rowBooks.Add(oNominaSATBAL.GetBookStructure(m_AssemblyName));
            
            // Books for tipo de comprobante and origen. fillDefaultDataSource later calls
            // FillDefaulDataBase on these same two classes.
            Guardata.Core.BusinessLayer.CLS_gTipoComprobante oTipoComprobanteBAL = new Guardata.Core.BusinessLayer.CLS_gTipoComprobante();
            rowBooks.Add(oTipoComprobanteBAL.GetBookStructure(m_AssemblyName));

            Guardata.Core.BusinessLayer.CLS_gOrigen oCorigenBAL = new Guardata.Core.BusinessLayer.CLS_gOrigen();
            rowBooks.Add(oCorigenBAL.GetBookStructure(m_AssemblyName));

            CLS_GeneralConfig_BAL oGeneralConfigBAL = new CLS_GeneralConfig_BAL();
            rowBooks.Add(oGeneralConfigBAL.GetBookStructure(m_AssemblyName));

            CLS_AgrupacionesSAT_BAL oAgrupacionesSAT_BAL = new CLS_AgrupacionesSAT_BAL();
            rowBooks.Add(oAgrupacionesSAT_BAL.GetBookStructure(m_AssemblyName));

            Guardata.Core.BusinessLayer.CLS_AgrupacionesBAL oAgrupaccionesBAL = new Guardata.Core.BusinessLayer.CLS_AgrupacionesBAL();
            rowBooks.Add(oAgrupaccionesBAL.GetBookStructure(m_AssemblyName));

            CLS_GruposComprobantesSAT_BAL oGruposComprobantesSAT_BAL = new CLS_GruposComprobantesSAT_BAL();
            rowBooks.Add(oGruposComprobantesSAT_BAL.GetBookStructure(m_AssemblyName));

            Guardata.Core.BusinessLayer.CLS_GruposComprobantesBAL oGruposComprobantesBAL = new Guardata.Core.BusinessLayer.CLS_GruposComprobantesBAL();
            rowBooks.Add(oGruposComprobantesBAL.GetBookStructure(m_AssemblyName));

            CLS_GruposNombresSAT_BAL oGruposNombresSAT_BAL = new CLS_GruposNombresSAT_BAL();
            rowBooks.Add(oGruposNombresSAT_BAL.GetBookStructure(m_AssemblyName));

            Guardata.Core.BusinessLayer.CLS_GruposNombresBAL oGruposNombresBAL = new Guardata.Core.BusinessLayer.CLS_GruposNombresBAL();
            rowBooks.Add(oGruposNombresBAL.GetBookStructure(m_AssemblyName));

            Client oClient2Structure = new Client();
            rowBooks.Add(oClient2Structure.GetClientsBookStructure(m_AssemblyName));

            CLS_ProductBAL oProductBALBook = new CLS_ProductBAL();
            rowBooks.Add(oProductBALBook.GetBookStructure(m_AssemblyName));

            CLS_SupplierBAL oSupplierBAL2Book = new CLS_SupplierBAL();
            rowBooks.Add(oSupplierBAL2Book.GetBookStructure(m_AssemblyName));

            /*Pestaña de Relación productos por proveedores */
            CLS_ProductSupplier cLS_ProductSupplier = new CLS_ProductSupplier();
            rowBooks.Add(cLS_ProductSupplier.GetBookStructure(m_AssemblyName));

            CLS_EmployeeBAL oEmployeeBAL2Book = new CLS_EmployeeBAL();
            rowBooks.Add(oEmployeeBAL2Book.GetEmployeeBookStructure(m_AssemblyName));

            CLS_ProductTrabajadorBAL oProductTrabajadorBALBook = new CLS_ProductTrabajadorBAL();
            rowBooks.Add(oProductTrabajadorBALBook.GetBookStructure(m_AssemblyName));

            CLS_RegistroComprobantesDescargados_BAL oRegistroComprobantesDescargadosBAL = new CLS_RegistroComprobantesDescargados_BAL();
            rowBooks.Add(oRegistroComprobantesDescargadosBAL.GetBookStructure(m_AssemblyName));

            CLS_ImpuestosTrasladosBAL oImpuestosTrasladosBAL = new CLS_ImpuestosTrasladosBAL();
            rowBooks.Add(oImpuestosTrasladosBAL.GetBookStructure(m_AssemblyName));

            CLS_ImpuestosRetencionesBAL oImpuestosRetencionesBAL = new CLS_ImpuestosRetencionesBAL();
            rowBooks.Add(oImpuestosRetencionesBAL.GetBookStructure(m_AssemblyName));

            CLS_SucursalBAL oSucursalBAL = new CLS_SucursalBAL();
            rowBooks.Add(oSucursalBAL.GetSucursalesBookStructure(m_AssemblyName));

            CLS_SerieBAL oSerieBAL = new CLS_SerieBAL();
            rowBooks.Add(oSerieBAL.GetSeriesBookStructure(m_AssemblyName));

            CLS_UserSerieBAL oUserSerieBAL = new CLS_UserSerieBAL();
            rowBooks.Add(oUserSerieBAL.GetBookStructure(m_AssemblyName));

            CLS_UserSucursalBAL oUserSucursalBAL = new CLS_UserSucursalBAL();
            rowBooks.Add(oUserSucursalBAL.GetBookStructure(m_AssemblyName));

            CLS_FielTemporal_BAL _cFielTemporal_BAL = new CLS_FielTemporal_BAL();
            rowBooks.Add(_cFielTemporal_BAL.GetBookStructure(m_AssemblyName));

            // One BAL yields seven books through GetBookStructure to GetBookStructure7. Nothing
            // iterates over those methods, so an eighth book would need its own Add call here.
            CLS_ComplementosPagosSATBAL oComplementosPagosSATBAL = new CLS_ComplementosPagosSATBAL();
            rowBooks.Add(oComplementosPagosSATBAL.GetBookStructure(m_AssemblyName));
            rowBooks.Add(oComplementosPagosSATBAL.GetBookStructure2(m_AssemblyName));
            rowBooks.Add(oComplementosPagosSATBAL.GetBookStructure3(m_AssemblyName));
            rowBooks.Add(oComplementosPagosSATBAL.GetBookStructure4(m_AssemblyName));
            rowBooks.Add(oComplementosPagosSATBAL.GetBookStructure5(m_AssemblyName));
            rowBooks.Add(oComplementosPagosSATBAL.GetBookStructure6(m_AssemblyName));
            rowBooks.Add(oComplementosPagosSATBAL.GetBookStructure7(m_AssemblyName));

            CLS_ResultSATProcess_BAL oResultSATProcess_BAL = new CLS_ResultSATProcess_BAL();
            rowBooks.Add(oResultSATProcess_BAL.GetBookStructure(m_AssemblyName));

            Guardata.Core.BusinessLayer.CLS_QRCodeBAL oQrCodeBAL = new Guardata.Core.BusinessLayer.CLS_QRCodeBAL();
            rowBooks.Add(oQrCodeBAL.GetBookStructure(m_AssemblyName));

            // Comercio exterior contributes three books in the same way.
            CLS_ComercioExteriorSAT_BAL oComercioExteriorBAL = new CLS_ComercioExteriorSAT_BAL();
            rowBooks.Add(oComercioExteriorBAL.GetBookStructure(m_AssemblyName));
            rowBooks.Add(oComercioExteriorBAL.GetBookStructure2(m_AssemblyName));
            rowBooks.Add(oComercioExteriorBAL.GetBookStructure3(m_AssemblyName));

            CLS_Articulo69BAL _cArticulo69 = new CLS_Articulo69BAL();
            rowBooks.Add(_cArticulo69.GetBookStructure(m_AssemblyName));

            // ActualizacionNuevosEstatus is invoked before the structure is requested. Merely
            // building the book list therefore also runs this update each time
            // GetDefaultBookStruct is called, not only during ExecuteAssemblyBookStructure.
            CLS_Articulo69B_BAL _cArticulo69B = new CLS_Articulo69B_BAL();
            _cArticulo69B.ActualizacionNuevosEstatus();
            rowBooks.Add(_cArticulo69B.GetBookStructure(m_AssemblyName));
           
            CLS_EstatusInvestigacionBAL _cEstatusInvestigacionBAL = new CLS_EstatusInvestigacionBAL();
            rowBooks.Add(_cEstatusInvestigacionBAL.GetBookStructure(m_AssemblyName));

            CLS_HistorialVerificacionArticulo69BAL _cHistorialVerificacionArticulo69BAL = new CLS_HistorialVerificacionArticulo69BAL();
            rowBooks.Add(_cHistorialVerificacionArticulo69BAL.GetBookStructure(m_AssemblyName));
            
            CLS_HistorialEstatusInvestigacionArticulo69BAL _cHistorialEstatusInvestigacionArticulo69BAL = new CLS_HistorialEstatusInvestigacionArticulo69BAL();
            rowBooks.Add(_cHistorialEstatusInvestigacionArticulo69BAL.GetBookStructure(m_AssemblyName));

            // Solicitud, verificación, descarga and daily CFDI books are added next to each other,
            // followed by the ERP group.
            CLS_Solicitud_BAL oCLS_Solicitud_BAL = new CLS_Solicitud_BAL();
            rowBooks.Add(oCLS_Solicitud_BAL.GetBookStructure(m_AssemblyName));
            
            CLS_Verificacion_BAL oCLS_Verificacion_BAL = new CLS_Verificacion_BAL();
            rowBooks.Add(oCLS_Verificacion_BAL.GetBookStructure(m_AssemblyName));

            CLS_Descarga_BAL oCLS_Descarga_BAL = new CLS_Descarga_BAL();
            rowBooks.Add(oCLS_Descarga_BAL.GetBookStructure(m_AssemblyName));

            CLS_SatCfdiDiario_BAL oCLS_SatCfdiDiario_BAL = new CLS_SatCfdiDiario_BAL();
            rowBooks.Add(oCLS_SatCfdiDiario_BAL.GetBookStructure(m_AssemblyName));

            //ERP
            CLS_ConfigERP_BAL oCLS_ConfigERP_BAL = new CLS_ConfigERP_BAL();
            rowBooks.Add(oCLS_ConfigERP_BAL.GetBookStructure(m_AssemblyName));

            CLS_PagosERP_BAL oCLS_PagosERP_BAL = new CLS_PagosERP_BAL();
            rowBooks.Add(oCLS_PagosERP_BAL.GetBookStructure(m_AssemblyName));//Pagos Empresa

            CLS_SupplierERP_BAL oCLS_SupplierERP_BAL = new CLS_SupplierERP_BAL();
            rowBooks.Add(oCLS_SupplierERP_BAL.GetBookStructure(m_AssemblyName));

            CLS_Digitalizador_BAL oCLS_Digitalizador_BAL = new CLS_Digitalizador_BAL();
            rowBooks.Add(oCLS_Digitalizador_BAL.GetBookStructure(m_AssemblyName));
            
            Guardata.Core.BusinessLayer.CLS_gMaestraObservaciones_BAL oCLS_gMaestraObservaciones_BAL = new Guardata.Core.BusinessLayer.CLS_gMaestraObservaciones_BAL();
            rowBooks.Add(oCLS_gMaestraObservaciones_BAL.GetBookStructure(m_AssemblyName));

            Guardata.Core.BusinessLayer.CLS_Conf_Import_SPBAL oCLS_Conf_Import_SPBAL = new Guardata.Core.BusinessLayer.CLS_Conf_Import_SPBAL();
            rowBooks.Add(oCLS_Conf_Import_SPBAL.GetBookStructure(m_AssemblyName));

            CLS_ImpuestoProductoBAL oCLS_ImpuestoProducto_BAL = new CLS_ImpuestoProductoBAL();
            rowBooks.Add(oCLS_ImpuestoProducto_BAL.GetBookStructure(m_AssemblyName));

            CLS_PagoConciliado_BAL oPagoConciliadoBAL = new CLS_PagoConciliado_BAL();
            rowBooks.Add(oPagoConciliadoBAL.GetBookStructure(m_AssemblyName));

            CLS_ExclusionesREP_BAL oExclusionesREPBAL = new CLS_ExclusionesREP_BAL();
            rowBooks.Add(oExclusionesREPBAL.GetBookStructure(m_AssemblyName));

            CLS_ProveedoresFactorajeERP_BAL oCLS_ProveedoresFactorajeERP_BAL = new CLS_ProveedoresFactorajeERP_BAL();
            rowBooks.Add(oCLS_ProveedoresFactorajeERP_BAL.GetBookStructure(m_AssemblyName));

            /*Contabilidad electrónica*/
            CLS_BalanzaComprobacion_BAL _cBalanzaComprobacion_BAL = new CLS_BalanzaComprobacion_BAL();
            rowBooks.Add(_cBalanzaComprobacion_BAL.GetBookStructure(m_AssemblyName));

            CLS_CatalogoCuenta_BAL _cCatalogoCuentas_BAL = new CLS_CatalogoCuenta_BAL();
            rowBooks.Add(_cCatalogoCuentas_BAL.GetBookStructure(m_AssemblyName));

            CLS_ConciliacionManualREP_BAL oConciliacionManualREPBAL = new CLS_ConciliacionManualREP_BAL();
            rowBooks.Add(oConciliacionManualREPBAL.GetBookStructure(m_AssemblyName));

            /*Cálculo de Diesel*/
            CLS_ClavesDiesel_BAL _cClavesDiesel_BAL = new CLS_ClavesDiesel_BAL();
            rowBooks.Add(_cClavesDiesel_BAL.GetBookStructure(m_AssemblyName));

            CLS_CuotaAnualDiesel_BAL _cCuotaAnualDiesel_BAL = new CLS_CuotaAnualDiesel_BAL();
            rowBooks.Add(_cCuotaAnualDiesel_BAL.GetBookStructure(m_AssemblyName));

            CLS_CuotaDiesel_BAL _cCuotaDiesel_BAL = new CLS_CuotaDiesel_BAL();
            rowBooks.Add(_cCuotaDiesel_BAL.GetBookStructure(m_AssemblyName));

            CLS_FormaDePagoDiesel_BAL _cFormaDePagoDiesel_BAL = new CLS_FormaDePagoDiesel_BAL();
            rowBooks.Add(_cFormaDePagoDiesel_BAL.GetBookStructure(m_AssemblyName));                        

            CLS_AddendaNumOrden_BAL oNumOrdenBAL = new CLS_AddendaNumOrden_BAL();
            rowBooks.Add(oNumOrdenBAL.GetBookStructure(m_AssemblyName));

            CLS_ValesDeDespensa_BAL oValesDeDespensaBAL = new CLS_ValesDeDespensa_BAL();
            rowBooks.Add(oValesDeDespensaBAL.GetBookStructure(m_AssemblyName));
            
            /*Estado de cuenta de combustible*/            
            CLS_EstadoDeCuentaCombustibleBAL oEstadoDeCuentaCombustibleBAL = new CLS_EstadoDeCuentaCombustibleBAL();
            rowBooks.Add(oEstadoDeCuentaCombustibleBAL.GetBookStructure(m_AssemblyName));

            //A Cuenta de Terceros
            rowBooks.Add((new CLS_ACuentaTerceros_BAL()).GetBookStructure(m_AssemblyName));

            //Book de SATProcess
            rowBooks.Add((new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_FieldsImport_BAL()).GetBookStructure(m_AssemblyName));

            //CFDRelacionados
            CLS_TipoRelacionCFDI_BAL _cTipoRelacionCFDI_BAL = new CLS_TipoRelacionCFDI_BAL();
            rowBooks.Add(_cTipoRelacionCFDI_BAL.GetBookStructure(m_AssemblyName));

            CLS_UUIDRelacionadoCFDI_BAL _cUUIDRelacionadoCFDI_BAL = new CLS_UUIDRelacionadoCFDI_BAL();
            rowBooks.Add(_cUUIDRelacionadoCFDI_BAL.GetBookStructure(m_AssemblyName));

            //Importacion de RFC's Fallidos
            CLS_FailsImport_BAL _cFailsImport_BAL = new CLS_FailsImport_BAL("");
            rowBooks.Add(_cFailsImport_BAL.GetBookStructure(m_AssemblyName));

            //Impuestos Locales
            CLS_ImpuestosLocalesBAL _cImpuestosLocales_BAL = new CLS_ImpuestosLocalesBAL();
            rowBooks.Add(_cImpuestosLocales_BAL.GetBookStructure(m_AssemblyName));
            //Retenciones Locales
            CLS_RetencionesLocalesBAL _cRetencionesLocales_BAL = new CLS_RetencionesLocalesBAL();
            rowBooks.Add(_cRetencionesLocales_BAL.GetBookStructure(m_AssemblyName));
            //Traslados Locales
            CLS_TrasladosLocalesBAL _cTrasladosLocales_BAL = new CLS_TrasladosLocalesBAL();
            rowBooks.Add(_cTrasladosLocales_BAL.GetBookStructure(m_AssemblyName));
            //Bloqueo de descargas masivas
            CLS_BloqueoDescargas_BAL _cBloqueoDescargasMasivas_BAL = new CLS_BloqueoDescargas_BAL("");
            rowBooks.Add(_cBloqueoDescargasMasivas_BAL.GetBookStructure(m_AssemblyName));
            //Catalogo de clave prod y serv CFDI
            CLS_CFDIClaveProdServBAL _cCFDIClaveProdServBAL = new CLS_CFDIClaveProdServBAL();
            rowBooks.Add(_cCFDIClaveProdServBAL.GetBookStructure(m_AssemblyName));

            //Catalogo de Uso de CFDI
            CLS_CFDIUsoCfdiBAL _cCFDIUsoCfdiBAL = new CLS_CFDIUsoCfdiBAL();
            rowBooks.Add(_cCFDIUsoCfdiBAL.GetBookStructure(m_AssemblyName));
            
            // Book de descargas del visor
            CLS_VisorPortalSATBAL _cVisorPortalSATBAL = new CLS_VisorPortalSATBAL();
            rowBooks.Add(_cVisorPortalSATBAL.GetBookStructure(m_AssemblyName));

            // Book de metadatos fechas
            CLS_MetadatosSAT_BAL _cMetadatosSAT_BAL = new CLS_MetadatosSAT_BAL("");
            rowBooks.Add(_cMetadatosSAT_BAL.GetBookStructure(m_AssemblyName));

            // Tabla de descargas por UUIDs
            CLS_PHPMetadatos_BAL _cPHPMetadatos_BAL = new CLS_PHPMetadatos_BAL("");
            rowBooks.Add(_cPHPMetadatos_BAL.GetBookStructure(m_AssemblyName));               

            return rowBooks;
        }

        /// <summary>
        /// Entry point for the structure check. It opens connections and transactions, publishes
        /// them on SqlHelper, shows a wait form, runs the steps in a fixed order and commits once
        /// at the end. If every public property of the connections object reads null, none of the
        /// steps run and 0 is returned, with nothing committed or rolled back. On any exception the
        /// wait form is closed, the transaction is rolled back and a new exception carrying only
        /// the prefixed message is thrown.
        /// </summary>
        public override int ExecuteAssemblyBookStructure()
        {
            CLS_CHKConnections myCHKConnections = new CLS_CHKConnections();
            // Stays 0 unless the base verification runs; it is the value returned on the skip
            // path.
            int result = 0;

            try
            {
                // Must come before the property test below, which inspects the connections object
                // after this call.
                myCHKConnections.StartConnectionsAndTransactions();

                // Reflection test over every public property: the steps run when at least one
                // property holds a non-null value. A value-type property boxes to a non-null
                // object, so such a property alone would make the test pass; only reference-type
                // properties can all be null. For example, with two reference properties both null
                // the condition is false, and execution falls through to the final return with
                // result 0.
                if (!myCHKConnections.GetType().GetProperties().All(p => p.GetValue(myCHKConnections) == null))
                {
                    // Publishes the connections statically for the SqlHelper calls that follow.
                    // The catch block tests this same static before rolling back.
                    SqlHelper.CHKConnections = myCHKConnections;
                    // Mostrar la barra de progreso
                    SplashScreenManager.ShowForm(new Form(), typeof(WaitForm1), true, true, false);
                    SplashScreenManager.Default.SetWaitFormDescription("Verificando estructuras...");
                    
                    // Adds the BackupFrecuency column before the base verification and every later
                    // step, so anything that reads dbCONFIG99 during the run finds the column.
                    RequiredColumns();
                    // The base class's own verification supplies the value returned on success;
                    // the remaining steps run after it.
                    result = base.ExecuteAssemblyBookStructure();


                    // Static call on the QR code class, placed after the base verification.
                    Guardata.Core.BusinessLayer.CLS_QRCodeBAL.AlterTableFieldQRCode();

                    // Default catalog rows are filled before reports, subsets and integradores are
                    // created. All of these run before the menu, whose options look up the ids of
                    // reports, dashboards and subsets.
                    fillDefaultDataSource();
                    Ayudas();
                    verifyDefaultReport();
                    verifyDefaultSubsets();
                    verifyDefaultIntegrador();
                    verifyDefaultStoredProcedures();
                    verifyDefaultFunctions();
                    // Dashboards are created before verifyAuditaNETMenu, whose dashboard options
                    // resolve ids by code through CLS_DashboardBAL.GetId.
                    verifyDashboards();
                    //Agregar Procedimiento
                    creaProcedimiento_gMaestraVSeSupplier();
                    DataBaseFixes();
                    CLS_SATProcess_BAL _cSatprocess = new CLS_SATProcess_BAL();
                    // SAT process tables are created after the base verification and before the
                    // gMaestra and bitácora alters below.
                    _cSatprocess.CreateTablesSATProcess();

                    //Creamos la tabla de Metadatos permisiva
                    CLS_dbMetadatos_DAL _cdbMetadatos_DAL = new CLS_dbMetadatos_DAL("");
                    _cdbMetadatos_DAL.CreateTable();

                    //Alters para gMaestraSAT  
                    CLS_gMaestraSAT_BAL G1 = new CLS_gMaestraSAT_BAL();
                    // The alters run after the table-creating steps: first gMaestra on both this
                    // assembly's side and the Guardata.Core side, then both bitácoras.
                    G1.AltergMaestra();
                    //Mantenimientos gMaestra
                    Guardata.Core.BusinessLayer.CLS_gMaestraBAL G2 = new Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
                    G2.AltergMaestra();
                    //Alters para Bitacoras
                    CLS_Bitacora_BAL b1 = new CLS_Bitacora_BAL();
                    b1.AltergBitacora();
                    Guardata.Core.BusinessLayer.CLS_BitacoraBAL b2 = new Guardata.Core.BusinessLayer.CLS_BitacoraBAL();
                    b2.AltergBitacora();

                    // Shows the wait form again if a prior step hid it. The description update
                    // that follows runs only when the form is visible.
                    if (!DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.ShowWaitForm();
                    }
                    if (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Alterando gComprobanteENC...");
                    }
                    CLS_gComproanteSAT_BAL _cgComprobanteSAT_BAL = new CLS_gComproanteSAT_BAL();
                    // The gComprobanteENC alter runs before the stored procedures are verified a
                    // second time and before the indexes are created.
                    _cgComprobanteSAT_BAL.AltergComprobanteENC();

                    //Contabilidad
                    verifyDefaultStoredProcedures();

                    //Crea indice para las tablas
                    CreaIndicesATablas();                    

                    if (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Verificando el menú...");
                    }
                    // Menu before ribbon: the ribbon groups list captions identical to option
                    // captions the menu step creates.
                    verifyAuditaNETMenu();
                    verifyAuditaNETRibbon();
                    // Writes and installs the background image; its boolean result is not used.
                    InstallBackgroundImage();
                    
                    Guardata.Core.BusinessLayer.CLS_PermissionBAL oPermissionBAL = new Guardata.Core.BusinessLayer.CLS_PermissionBAL();
                    // The permission check runs after the menu and ribbon steps.
                    oPermissionBAL.VerifyAuditaNetPermissions();
                    
                    // Unlike AddJSONReadRegistryKey, this registry write has no try block. A
                    // failure here reaches the catch below and rolls back every database step
                    // already done in this run.
                    FixIEBrowserEmulator();

                    // Failures come back as false and are ignored here, so the run continues.
                    AddJSONReadRegistryKey();

                    CLS_Verificacion_BAL _cVerificacion_BAL = new CLS_Verificacion_BAL();
                    _cVerificacion_BAL.AlterFieldsBySQL();

                    /***********Cerrar mensaje de progreso***********/
                    if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.CloseForm();
                    }

                    // Runs after verifyAuditaNETMenu has created the Procesos Iniciales option
                    // that this method searches for.
                    SetMenuOptionInClientConfig();

                    /***************************Establecemos el valor para mostrar el resumen mensual en linea***************************/
                    CLS_GeneralConfig_BAL oBAL = new CLS_GeneralConfig_BAL();
                    // Sets the resumen display flag to true on every run, replacing whatever value
                    // the configuration held.
                    oBAL.UpdateFieldVisualizarResumen(true);

                    CLS_Articulo69BAL _cArticulo69BAL = new CLS_Articulo69BAL();
                    // Mail templates are verified for both article 69 BALs before their templates
                    // are fetched or created. The same two instances serve both calls.
                    _cArticulo69BAL.VerifyMailTemplate();

                    CLS_Articulo69B_BAL _cArticulo69B_BAL = new CLS_Articulo69B_BAL();
                    _cArticulo69B_BAL.VerifyMailTemplate();

                    _cArticulo69BAL.GetOrCreateTemplateArticulo69();
                    _cArticulo69B_BAL.GetOrCreateTemplateArticulo69B();

                    //Exclusiones
                    CLS_ExclusionesREP_BAL _cExclusionesREP_BAL = new CLS_ExclusionesREP_BAL();
                    _cExclusionesREP_BAL.AlterColumns();

                    /*Alters para tipofactor*/                  
                    CLS_ComplementosPagosSATBAL oPagoBAL = new CLS_ComplementosPagosSATBAL();
                    // Payment complement column checks: tipo factor and tasa o cuota first, then
                    // the pagos, documento relacionado, retención and traslado checks on the same
                    // instance.
                    oPagoBAL.AlterTipoFactorANDTasaOCuota();

                    oPagoBAL.CheckFieldsPagosPagosSAT();

                    /*Tipos de relación Doc/PagosPagos*/
                    oPagoBAL.CheckFieldsDoctoRelacionadoSAT();
                    oPagoBAL.CheckFieldsPagosRetencionSAT();
                    oPagoBAL.CheckFieldsPagosTrasladoSAT();

                    //importacion de datos de EXCEL
                    new CLS_CFDIUsoCfdiBAL().ImportFromExcel();

                    VerifyFields();
                   
                    // The only commit. It happens after the last step, so any exception before it
                    // takes the rollback path instead.
                    myCHKConnections.CloseWithCommit();
                    return result;
                }
            }
            catch (Exception ex)
            {
                // Closes the wait form if an exception interrupted a step while the form was
                // showing.
                if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                {
                    SplashScreenManager.CloseForm();
                }

                /*Hacemos rollback en caso de error*/
                if (SqlHelper.CHKConnections != null)
                {
                    // The test reads the static SqlHelper.CHKConnections, while the rollback is
                    // applied to the local connections object.
                    myCHKConnections.CloseWithRollBack();
                }
                // Only the message survives, prefixed with the method name; the caught exception
                // is not attached as InnerException. A failure in RequiredColumns, for example,
                // surfaces as "ExecuteAssemblyBookStructure: RequiredColumns: ..." followed by the
                // SQL error text.
                throw new Exception(string.Format("ExecuteAssemblyBookStructure: {0}", ex.Message));
            }

            // Reached only on the skip path, when every public property of the connections object
            // was null; the success path returns inside the try.
            return result;
        }

        /// <summary>
        /// Single data-layer call for process buttons, run after
        /// creaProcedimiento_gMaestraVSeSupplier. It has no exception handling, so failures go to
        /// the caller's rollback.
        /// </summary>
        public void DataBaseFixes()
        {
            CLS_Fixes_DAL justfixes = new CLS_Fixes_DAL();
            justfixes.fixProcessButtons();            
        }

        /// <summary>
        /// Single call into CLS_Funciones, run right after fillDefaultDataSource.
        /// </summary>
        public void Ayudas()
        {
            CLS_Funciones cfuncion = new CLS_Funciones();

            cfuncion.AyudaOrigenFiltradoSinNomina();            
        }

        /// <summary>
        /// Idempotent column add: the IF NOT EXISTS test against sys.columns makes repeated runs a
        /// no-op once BackupFrecuency exists. Because the column is NOT NULL with DEFAULT(1), SQL
        /// Server fills existing dbCONFIG99 rows with 1 when the column is added. The statement
        /// runs on CONFIG.EstuderConnectionString, while other helpers here use
        /// CONFIG.CONN_STRING_BOOK or the BALs' own connections.
        /// </summary>
        private void RequiredColumns()
        {
            try
            {
                SqlHelper.ExecuteNonQuery("IF NOT EXISTS(SELECT 1 FROM sys.columns WHERE Name = N'BackupFrecuency' AND Object_ID = Object_ID(N'dbCONFIG99')) BEGIN ALTER TABLE[dbCONFIG99] ADD[BackupFrecuency] INT NOT NULL DEFAULT(1) END", CONFIG.EstuderConnectionString);
            }
            catch (Exception ex)
            {
                // Prefixes this method's name; ExecuteAssemblyBookStructure adds its own prefix on
                // top.
                throw new Exception(string.Format("RequiredColumns: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Get-or-create calls for default subsets. The two bitácora BALs receive different integer
        /// arguments, and every subset is obtained before any button is attached to it.
        /// </summary>
        private void verifyDefaultSubsets()
        {
            CLS_Bitacora_BAL cBitacoraBAO = new CLS_Bitacora_BAL();
            cBitacoraBAO.GetOrCreateBitacoraSubset(0);

            Guardata.Core.BusinessLayer.CLS_BitacoraBAL cBitacoraBAT = new Guardata.Core.BusinessLayer.CLS_BitacoraBAL();
            cBitacoraBAT.GetOrCreateBitacoraSubset(1);

            //Products Supplier
            Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eProductSupplier productSupplierAdditionalBAL = new Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eProductSupplier();
            productSupplierAdditionalBAL.GetOrCreateDefaultSubset();

            //Products
            Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eProduct productAdditionalBAL = new Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eProduct();
            productAdditionalBAL.GetOrCreateDefaultSubset();

            // Product Trabajador
            Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eProductTrabajador productTrabajadorAdditionalBAL = new Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eProductTrabajador();
            productTrabajadorAdditionalBAL.GetOrCreateDefaultSubset();

            // Trabajador
            Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eTrabajador trabajadorAdditionalBAL = new Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eTrabajador();
            trabajadorAdditionalBAL.GetOrCreateDefaultSubset();

            //Default Employee
            CLS_EmployeeBAL eBALemployee = new CLS_EmployeeBAL();
            eBALemployee.GetOrCreateDefaultSubset();

            Complementos.CLS_RecepcionPagosBAL recepcionPagosBAL = new Complementos.CLS_RecepcionPagosBAL();
            // Both payment subsets are fetched or created first, and their Ids are then used to
            // attach the visual buttons. A null return would throw NullReferenceException on .Id.
            CLS_SubsetInfo subSetInfoPagosProveedores = recepcionPagosBAL.GetOrCreateSubsetGenericPagosProveedoresClientes(1, "Proveedores");
            CLS_SubsetInfo subSetInfoPagosClientes = recepcionPagosBAL.GetOrCreateSubsetGenericPagosProveedoresClientes(1, "Clientes");


            recepcionPagosBAL.AddBotonesVisualesToSubsetPagosProveedoresClientes(subSetInfoPagosProveedores.Id, 1);
            recepcionPagosBAL.AddBotonesVisualesToSubsetPagosProveedoresClientes(subSetInfoPagosClientes.Id, 1);

            CLS_EmployeeSAT_BAL eEmployeeSAT_BAL = new CLS_EmployeeSAT_BAL();
            // Fetches or creates the per-worker payroll subset and attaches a button to it in one
            // expression.
            eEmployeeSAT_BAL.addButontoSubset(eEmployeeSAT_BAL.GetOrCreateDefaultSubsetNominaXTrabajador().Id);

            CLS_ResultSATProcess_BAL temp = new CLS_ResultSATProcess_BAL();
            temp.GetOrCreateDefaultSubset();

            CLS_ProveedoresFactorajeERP_BAL oFactoraje = new CLS_ProveedoresFactorajeERP_BAL();
            oFactoraje.GetOrCreateDefaultSubset();

            //Diesel
            CLS_ClavesDiesel_BAL clavesDieselSubSetBAL = new CLS_ClavesDiesel_BAL();
            clavesDieselSubSetBAL.GetOrCreateDefaultSubset();

            CLS_CuotaAnualDiesel_BAL cuotaDieselSubSetBAL = new CLS_CuotaAnualDiesel_BAL();
            cuotaDieselSubSetBAL.GetOrCreateDefaultSubset();

            CLS_CuotaDiesel_BAL cuotaDieselSubSetBAL2 = new CLS_CuotaDiesel_BAL();
            cuotaDieselSubSetBAL2.GetOrCreateDefaultSubset();

            CLS_FormaDePagoDiesel_BAL formaDePagoDieselSubSetBAL = new CLS_FormaDePagoDiesel_BAL();
            formaDePagoDieselSubSetBAL.GetOrCreateDefaultSubset();

            //Tipo Relacion de CFDI
            CLS_SubsetDefault_BAL oSub = new CLS_SubsetDefault_BAL();
            // Tipo relación subsets for clients and suppliers. verifyAuditaNETMenu later looks up
            // subsets by code for its Tipo Relacion report options.
            oSub.GetOrCreateSubsetTipoRelacionSAT("clientes");
            oSub.GetOrCreateSubsetTipoRelacionSAT("proveedores"); 
        }

        /// <summary>
        /// Sets up the supplier and client views, subsets and integrador buttons. For each of the
        /// two, the view is requested before the subset, and the new subset's Id feeds the button
        /// call.
        /// </summary>
        private void verifyDefaultIntegrador()
        {
            CLS_Proveedores_BAL cProveedorBal = new CLS_Proveedores_BAL();
            cProveedorBal.getOrCreateDefaultView();
            cProveedorBal.addButontoSubset(cProveedorBal.createDefaultSubset().Id);

            CLS_Clientes_BAL cClientBAL = new CLS_Clientes_BAL();
            cClientBAL.getOrCreateDefaultView();
            cClientBAL.addButontoSubset(cClientBAL.createDefaultSubset().Id);

            Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eSupplier eSupplier = new Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eSupplier();
            // GetOrCreateDefaultIntegrador is called again for each button instead of being kept
            // in a variable, so every button call resolves the integrador anew.
            cProveedorBal.addButon2Integrador(eSupplier.GetOrCreateDefaultIntegrador().Id);
            cProveedorBal.addButon2IntegradorDetalle(eSupplier.GetOrCreateDefaultIntegrador().Id);

            cProveedorBal.addProductsSupplierButon2Integrador(eSupplier.GetOrCreateDefaultIntegrador().Id);
            cProveedorBal.addProductsSupplierButon2IntegradorDetalle(eSupplier.GetOrCreateDefaultIntegrador().Id);

            Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eClient eCliente = new Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eClient();
            cClientBAL.addButon2Integrador(eCliente.GetOrCreateDefaultIntegrador().Id);
            cClientBAL.addButon2IntegradorDetalle(eCliente.GetOrCreateDefaultIntegrador().Id);

            cClientBAL.addProductsClientButon2Integrador(eCliente.GetOrCreateDefaultIntegrador().Id);
            cClientBAL.addProductsClientButon2IntegradorDetalle(eCliente.GetOrCreateDefaultIntegrador().Id);

            //Default Employee
            CLS_EmployeeSAT_BAL empleadosSatBAL = new CLS_EmployeeSAT_BAL();
            CLS_IntegradorConfigInfo integradorEmployee = empleadosSatBAL.GetOrCreateDefaultIntegrador();
            // Employee buttons are added only when an integrador comes back. The subset lookup by
            // code is dereferenced directly, so eSubconjuntoEmployee must already exist when this
            // branch runs.
            if (integradorEmployee != null)
            {
                empleadosSatBAL.AddButtonNominaToSubset((new CLS_SubSet()).GetSubSetConfiguration("eSubconjuntoEmployee").Id);
                empleadosSatBAL.AddButtonEmployeeToIntegrador(integradorEmployee.Id);
            }

            // Product-by-client and product-by-supplier subsets are requested after the integrador
            // buttons.
            cClientBAL.getOrCreateProductClientSubset();
            cProveedorBal.getOrCreateProductSupplierSubset();

            //Diesel
            CLS_ClavesDiesel_BAL clavesDieselSubSetBAL = new CLS_ClavesDiesel_BAL();
            clavesDieselSubSetBAL.GetOrCreateDefaultSubset();
            CLS_CuotaAnualDiesel_BAL cuotaDieselSubSetBAL = new CLS_CuotaAnualDiesel_BAL();
            cuotaDieselSubSetBAL.GetOrCreateDefaultSubset();
            CLS_CuotaDiesel_BAL cuotaDieselSubSetBAL2 = new CLS_CuotaDiesel_BAL();
            cuotaDieselSubSetBAL2.GetOrCreateDefaultSubset();
            CLS_FormaDePagoDiesel_BAL formaDePagoDieselSubSetBAL = new CLS_FormaDePagoDiesel_BAL();
            formaDePagoDieselSubSetBAL.GetOrCreateDefaultSubset();
        }

        /// <summary>
        /// Seeds default rows in order: origin and tipo comprobante catalogs, both agrupaciones
        /// classes, general configuration, paper, ERP configuration, the diesel catalogs, then the
        /// CSV and clave producto/servicio imports.
        /// </summary>
        private void fillDefaultDataSource()
        {
            Guardata.Core.BusinessLayer.CLS_gOrigen origenBAL = new Guardata.Core.BusinessLayer.CLS_gOrigen();
            origenBAL.FillDefaulDataBase();

            Guardata.Core.BusinessLayer.CLS_gTipoComprobante tipoComprobanteBAL = new Guardata.Core.BusinessLayer.CLS_gTipoComprobante();
            tipoComprobanteBAL.FillDefaulDataBase();

            CLS_AgrupacionesSAT_BAL oAgrupacionesSAT_BAL = new CLS_AgrupacionesSAT_BAL();
            oAgrupacionesSAT_BAL.FillDefaulDataBase();

            Guardata.Core.BusinessLayer.CLS_AgrupacionesBAL oAgrupacionesBAL = new Guardata.Core.BusinessLayer.CLS_AgrupacionesBAL();
            oAgrupacionesBAL.FillDefaulDataBase();

            //Alter GConfiguraciones Default DataBase
            CLS_GeneralConfig_BAL oBAL = new CLS_GeneralConfig_BAL();
            oBAL.FillDefaultDAtabase();

            //Paper
            CLS_ConfPaper_BAL auxFillDBPaper = new CLS_ConfPaper_BAL();
            auxFillDBPaper.FillDefaultDAtabase();

            //ERP
            CLS_ConfigERP_BAL oBALERP = new CLS_ConfigERP_BAL();
            oBALERP.FillDefaultDatabase();

            //Diesel
            CLS_ClavesDiesel_BAL cClavesDieselBAL = new CLS_ClavesDiesel_BAL();
            cClavesDieselBAL.FillDefaultDatabase();
            CLS_FormaDePagoDiesel_BAL cFormaDePagoDieselBAL = new CLS_FormaDePagoDiesel_BAL();
            cFormaDePagoDieselBAL.FillDefaultDatabase();

            //Importación de catálogos desde CSV
            new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_FieldsImport_BAL().ImportarCSV();

            //Registros por defecto de claves de producto y servicio
            new CLS_CFDIClaveProdServBAL().InsertDefaultRecords();
        }

        /// <summary>
        /// Builds the menu tree under one root item. Each CreateMenuItem returns the id used as the
        /// parent of the next level, so items must be created top-down. Every EXE option's
        /// parameter string starts with the &amp;USR and &amp;PASS tokens followed by an option
        /// code. Report, dashboard, subset, integrador and list options instead carry an id that is
        /// looked up or created at this moment.
        /// </summary>
        private void verifyAuditaNETMenu()
        {
            try
            {
                CLS_MenuInfo oMenuInfo = new CLS_MenuInfo();
                oMenuInfo.ParentId = 0;
                oMenuInfo.ProgramCode = m_AssemblyName;

                CLS_MENU file = new CLS_MENU();
                file.FindBy(oMenuInfo);

                new CoreFoundation.eBOOK.BusinessLayer.CLS_Book();
                new CLS_SubSet();
                // The employee integrador configuration is fetched by code up front. Its Id is
                // read for the Trabajadores option, so a null result would throw there and abort
                // the menu step.
                CLS_IntegradorConfigInfo oIntegradorConfig = new CLS_IntegradorConfigBAL().GetEntityObject("eIntegradorEmployee");

                /*Busco el menú a partir de su opción*/
                int group01Id = file.CreateMenuItem("0200010001", 0, m_AssemblyName, "", m_AssemblyName);

                //Configuración
                int group0201Id = file.CreateMenuItem("0201010002", group01Id, "Configuración", "", m_AssemblyName);
                int menuItem020101Id = file.CreateMenuItem("0201010003", group0201Id, "Inicializa Sistema", "", m_AssemblyName);
                // EXE option: the element type name, the executable, the parameter string, then
                // the icon converted to PNG bytes.
                file.CreateMenuOption("0201020004", menuItem020101Id, "Asistente de Configuración", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAD", CLS_Image.ConvertImageToByteArray(Properties.Resources.Configuration_Wizard, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                int menuItem020102Id = file.CreateMenuItem("0201010005", group0201Id, "Configuración Básica", "", m_AssemblyName);
                file.CreateMenuOption("0201020006", menuItem020102Id, "Datos de la Empresa", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAC", CLS_Image.ConvertImageToByteArray(Properties.Resources.datos_dela_empresa, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0201020007", menuItem020102Id, "Configuración General", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAD", CLS_Image.ConvertImageToByteArray(Properties.Resources.configuracion_general, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                int menuItem020103Id = file.CreateMenuItem("0201010008", group0201Id, "Configuración Avanzada", "", m_AssemblyName);
                file.CreateMenuOption("0201020009", menuItem020103Id, "Catalogo de Clasificaciones SAT", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANCH", CLS_Image.ConvertImageToByteArray(Properties.Resources.catalogode_clasificacion_sat, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0201020010", menuItem020103Id, "Configuración FIEL", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANBF", CLS_Image.ConvertImageToByteArray(Properties.Resources.configuracion_fiel, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");

                // "OPERACION"
                int group02Id = file.CreateMenuItem("0202010011", group01Id, "Operación", "", m_AssemblyName);
                int menu202010012 = file.CreateMenuItem("202010012", group02Id, "Diaria", "", m_AssemblyName);
                // Descarga
                int menuitem03Group02Id = file.CreateMenuItem("0202010013", menu202010012, "Descarga", "", m_AssemblyName);
                file.CreateMenuOption("0202020014", menuitem03Group02Id, "Analisis Metadatos vs Descargados", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANDJ", CLS_Image.ConvertImageToByteArray(Properties.Resources.analisis_metados_descargados, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0202020015", menuitem03Group02Id, "Descarga por navegador SAT", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANAA", CLS_Image.ConvertImageToByteArray(Properties.Resources.descarga_por_navegador, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0202020016", menuitem03Group02Id, "Importación <2000 SAT", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANBL", CLS_Image.ConvertImageToByteArray(Properties.Resources.importacion_2000, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0202020017", menuitem03Group02Id, "Resumen de descargas", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANCA", CLS_Image.ConvertImageToByteArray(Properties.Resources.resumen_de_descargas, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0202020018", menuitem03Group02Id, "Descarga por UUID", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANED", CLS_Image.ConvertImageToByteArray(Properties.Resources.EmptyTableRowSeparator_32x32, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0202020019", menuitem03Group02Id, "Validador de Conciliación", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANRR", CLS_Image.ConvertImageToByteArray(Properties.Resources.ViewMergedData_32x32, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                //Descarga Masiva
                int menuitem4Group02Id = file.CreateMenuItem("0202010020", menu202010012, "Descarga Masiva", "", m_AssemblyName);
                file.CreateMenuOption("0202020021", menuitem4Group02Id, "Envio de Solicitud", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANCM", CLS_Image.ConvertImageToByteArray(Properties.Resources.envio_de_solicitud, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                // Some options append numeric arguments after the option code inside the same
                // parameter string.
                file.CreateMenuOption("0202020022", menuitem4Group02Id, "Monitor de Solicitudes", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANCN 1 0", CLS_Image.ConvertImageToByteArray(Properties.Resources.monitor_solicitudes, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0202020023", menuitem4Group02Id, "Monitor Multiempresa", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANCZ 1 0", CLS_Image.ConvertImageToByteArray(Properties.Resources.monitor_multiempresa, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0202020024", menuitem4Group02Id, "Descarga e Importación", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANCO 1 0", CLS_Image.ConvertImageToByteArray(Properties.Resources.Descarga_e_importacion, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0202020025", menuitem4Group02Id, "Descarga Solicitudes", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANDA 1 0 1 0", CLS_Image.ConvertImageToByteArray(Properties.Resources.descarga_de_solicitudes, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0202020026", menuitem4Group02Id, "Importación Solicitudes", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANDB 1 0 1 0 ", CLS_Image.ConvertImageToByteArray(Properties.Resources.importacion_solicitudes, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0202020027", menuitem4Group02Id, "Paquetes Descargados", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANCV", CLS_Image.ConvertImageToByteArray(Properties.Resources.paq_down, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0202020028", menuitem03Group02Id, "Historial de Solicitudes", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANCQ", CLS_Image.ConvertImageToByteArray(Properties.Resources.historial_de_solicitudes, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                //Metadatos
                int menuitem5Group02Id = file.CreateMenuItem("0202010029", menu202010012, "Metadatos", "", m_AssemblyName);
                file.CreateMenuOption("0202020030", menuitem5Group02Id, "Análisis de Metadatos", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANCT", CLS_Image.ConvertImageToByteArray(Properties.Resources.analisis_de_metadatos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0202020031", menuitem5Group02Id, "Fechas Analizadas", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANCU", CLS_Image.ConvertImageToByteArray(Properties.Resources.fechas_analizadas, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                //Cancelaciones
                int menuitem6Group02Id = file.CreateMenuItem("0202010032", menu202010012, "Cancelaciones", "", m_AssemblyName);
                file.CreateMenuOption("0202020033", menuitem6Group02Id, "Verificación Cancelados SAT", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANBQ", CLS_Image.ConvertImageToByteArray(Properties.Resources.verificacion_cancelados_sat, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");

                // Catálogos
                int menuItem07Group02Id = file.CreateMenuItem("0202010034", group02Id, "Catálogos", "", m_AssemblyName);
                file.CreateMenuOption("0202020035", menuItem07Group02Id, "Clientes", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAM", CLS_Image.ConvertImageToByteArray(Properties.Resources.clientes, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0202020036", menuItem07Group02Id, "Proveedores", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAK", CLS_Image.ConvertImageToByteArray(Properties.Resources.proveedores, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                // INTEGRADOR option: the element is the integrador code, and the parameter carries
                // its numeric id after the user and password tokens.
                file.CreateMenuOption("0202020037", menuItem07Group02Id, "Trabajadores", "", CLS_OptionTypeInfo.eConsoftElement.INTEGRADOR.ToString(), "eIntegradorEmployee", string.Format("&USR &PASS {0}", oIntegradorConfig.Id.ToString()), CLS_Image.ConvertImageToByteArray(Properties.Resources.trabajadores, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0202020038", menuItem07Group02Id, "Productos", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAN", CLS_Image.ConvertImageToByteArray(Properties.Resources.productos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");

                /*Integración Vendors*/
                file.CreateMenuOption("0202020039", menuItem07Group02Id, "Rel. productos por Proveedor", "Relación productos por proveedor", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAÑ", CLS_Image.ConvertImageToByteArray(Properties.Resources.productos_por_proveedor, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0202020040", menuItem07Group02Id, "Perc. y Ded. por Trabajador", "Percepciones y deducciones por trabajador", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAO", CLS_Image.ConvertImageToByteArray(Properties.Resources.percepciones_y_deducciones, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");

                /*Reportes */
                int group0203Id = file.CreateMenuItem("0203010041", group01Id, "Reportes", "", m_AssemblyName);
                /*Reportes Operativos*/
                int menuItem0801010Id = file.CreateMenuItem("0203010042", group0203Id, "Operativos", "", m_AssemblyName);
                /*Auditoria */
                int group08010101Id = file.CreateMenuItem("0203010043", menuItem0801010Id, "Auditoría", "", m_AssemblyName);
                file.CreateMenuOption("0203020044", group08010101Id, "Auditar", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANAI", CLS_Image.ConvertImageToByteArray(Properties.Resources.Auditar, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0203020045", group08010101Id, "Auditar Nómina", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANEJ", CLS_Image.ConvertImageToByteArray(Properties.Resources.auditar_nomina, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                /*CFDI */
                int group080102Id = file.CreateMenuItem("0203010046", menuItem0801010Id, "CFDI", "", m_AssemblyName);
                file.CreateMenuOption("0203020047", group080102Id, "Comprobantes Importados SAT", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANAB", CLS_Image.ConvertImageToByteArray(Properties.Resources.comprobantes_importados_sat, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                // The only option here that launches an executable given as a literal instead of
                // m_DefaultGuardataExe.
                file.CreateMenuOption("0203020048", group080102Id, "Comprobantes por Rango SAT", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), "Guardata.exe", "&USR &PASS GBE 1", CLS_Image.ConvertImageToByteArray(Properties.Resources.comprobantes_rango, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0203020049", group080102Id, "Comprobantes Cancelados SAT", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANCG 1", CLS_Image.ConvertImageToByteArray(Properties.Resources.comprobantes_cancelados, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0203020050", group080102Id, "Resumen Anual SAT", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANAG", CLS_Image.ConvertImageToByteArray(Properties.Resources.resumen_anual_sat, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                // REPORTE option: no executable. The parameter is the report id found by name,
                // read when the menu is built.
                file.CreateMenuOption("0203020051", group080102Id, "Facturas Detallado", "", CLS_OptionTypeInfo.eConsoftElement.REPORTE.ToString(), "", new CLS_ReportBAL().GetId("AuditaNET_FacturasDetallado").ToString(), CLS_Image.ConvertImageToByteArray(Properties.Resources.reporte_anual_productos_sat, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0203020052", group080102Id, "Búsqueda Avanzada SAT", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANRN 1", CLS_Image.ConvertImageToByteArray(Properties.Resources.Busqueda_Avanzada_SAT, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");

                /*Pagos */
                int group0809030102Id = file.CreateMenuItem("0203010053", menuItem0801010Id, "Pagos", "", m_AssemblyName);
                file.CreateMenuOption("0203020054", group0809030102Id, "Comprobantes con pagos SAT", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANBR 1", CLS_Image.ConvertImageToByteArray(Properties.Resources.comprobantes_de_pago, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0203020055", group0809030102Id, "Complementos de Pagos Emitidos SAT", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANBY", CLS_Image.ConvertImageToByteArray(Properties.Resources.complementos_pago_emitidos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0203020056", group0809030102Id, "Complementos de Pagos Recibidos SAT", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANBX", CLS_Image.ConvertImageToByteArray(Properties.Resources.complementos_pago_recibidos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0203020057", group0809030102Id, "Resumen Anual de Pagos SAT", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANBS 1", CLS_Image.ConvertImageToByteArray(Properties.Resources.resumenanual_de_pagos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");

                //Nominas
                int group0809030103Id = file.CreateMenuItem("0203010058", menuItem0801010Id, "Nómina", "", m_AssemblyName);
                file.CreateMenuOption("0203020059", group0809030103Id, "Nóminas Importadas SAT", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANFD 1", CLS_Image.ConvertImageToByteArray(Properties.Resources.nominas_importadas_sat, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0203020060", group0809030103Id, "Recibos de Nóminas Duplicados SAT", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANBV", CLS_Image.ConvertImageToByteArray(Properties.Resources.recibo_de_nomina_duplicados, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0203020061", group0809030103Id, "Recibos de Nóminas Detallados SAT", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANBW", CLS_Image.ConvertImageToByteArray(Properties.Resources.recibos_nomina_detallados, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0203020062", group0809030103Id, "Per. y Ded. sumarizados", "Percepciones y deducciones, Busqueda Fecha Pago", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANEW", CLS_Image.ConvertImageToByteArray(Properties.Resources.per_ded_sumarizados, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");

                /*Reporte de Impuestos*/
                int group0809030104Id = file.CreateMenuItem("0203010063", menuItem0801010Id, "Impuestos", "", m_AssemblyName);
                // The static call gets or creates the IVA return report and yields the id stored
                // as the parameter; verifyDefaultReport has already called it once in this run.
                file.CreateMenuOption("0203020064", group0809030104Id, "Reporte Devolución IVA SAT", "", CLS_OptionTypeInfo.eConsoftElement.REPORTE.ToString(), "", CLS_Reports_BAL.GetOrCreateReportedevoluciónIVASAT().ToString(), CLS_Image.ConvertImageToByteArray(Properties.Resources.reporte_devolucion_iva_sar, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");

                /*Reportes Gerenciales*/
                int menuItem0801020Id = file.CreateMenuItem("0203010065", group0203Id, "Gerenciales", "", m_AssemblyName);
                /*Auditoria */
                int group08020101Id = file.CreateMenuItem("0203010066", menuItem0801020Id, "Auditoría", "", m_AssemblyName);

                // DASHBOARD options store the id that CLS_DashboardBAL.GetId finds for each code
                // when the menu is built.
                file.CreateMenuOption("0203020067", group08020101Id, "Dashboard Clave Producto Servicio", "Claves de producto/servicio SAT", CLS_OptionTypeInfo.eConsoftElement.DASHBOARD.ToString(), "", new CLS_DashboardBAL().GetId("Dashboard_AN_ClaveProductoServicio").ToString(), CLS_Image.ConvertImageToByteArray(Properties.Resources.product_service, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0203020068", group08020101Id, "Dashboard Usos de CFDI General", "Dashboard sobre Uso CFDI", CLS_OptionTypeInfo.eConsoftElement.DASHBOARD.ToString(), "", new CLS_DashboardBAL().GetId("Dashboard_AN_Uso_CFDI_General").ToString(), CLS_Image.ConvertImageToByteArray(Properties.Resources.cfdi_general, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0203020069", group08020101Id, "Dashboard Uso de CFDI Incidencias", "Dashboard sobre Uso CFDI & Regimen Fiscal", CLS_OptionTypeInfo.eConsoftElement.DASHBOARD.ToString(), "", new CLS_DashboardBAL().GetId("Dashboard_AN_Uso_CFDI_Incidencias").ToString(), CLS_Image.ConvertImageToByteArray(Properties.Resources.cfdi_incidencias, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0203020070", group08020101Id, "Dashboard CFDI Ingreso Parci...", "Resumen de Parcialidades - Ingreso", CLS_OptionTypeInfo.eConsoftElement.DASHBOARD.ToString(), "", new CLS_DashboardBAL().GetId("Dashboard_AN_CFDI_Parcialidades_Ingreso").ToString(), CLS_Image.ConvertImageToByteArray(Properties.Resources.cfdi_recibido, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0203020071", group08020101Id, "Dashboard CFDI Egreso Parcia...", "Resumen de Parcialidades - Egreso", CLS_OptionTypeInfo.eConsoftElement.DASHBOARD.ToString(), "", new CLS_DashboardBAL().GetId("Dashboard_AN_CFDI_Parcialidades_Egreso").ToString(), CLS_Image.ConvertImageToByteArray(Properties.Resources.cfdi_emitido, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0203020072", group08020101Id, "Dashboard Visor Detalle Ingreso", "Dashboard similar al Portal del SAT", CLS_OptionTypeInfo.eConsoftElement.DASHBOARD.ToString(), "", new CLS_DashboardBAL().GetId("Dashboard_Visor_Ingreso_SAT_AuditaNet").ToString(), CLS_Image.ConvertImageToByteArray(Properties.Resources.Chart, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0203020073", group08020101Id, "Dashboard Visor Versus Ingreso", "Dashboard comparativo AuditaNet vs Portal del SAT", CLS_OptionTypeInfo.eConsoftElement.DASHBOARD.ToString(), "", new CLS_DashboardBAL().GetId("Dashboard_Visor_Ingreso_SAT_Versus").ToString(), CLS_Image.ConvertImageToByteArray(Properties.Resources.Chart, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                /*CFDI */
                int group080202Id = file.CreateMenuItem("0203010074", menuItem0801020Id, "CFDI", "", m_AssemblyName);
                file.CreateMenuOption("0203020075", group080202Id, "Reporte Empresa vs SAT Anual", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANCX", CLS_Image.ConvertImageToByteArray(Properties.Resources.reporte_empresa_vs_sat_anual, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0203020076", group080202Id, "Reporte Anual Cliente/Proveedor SAT", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANAR", CLS_Image.ConvertImageToByteArray(Properties.Resources.reporte_anual_clienteproveedor, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0203020077", group080202Id, "Reporte Clientes 80-20", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANAS", CLS_Image.ConvertImageToByteArray(Properties.Resources.client_80_20, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0203020078", group080202Id, "Reporte Proveedores 80-20", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANAT", CLS_Image.ConvertImageToByteArray(Properties.Resources.reporte_proveedores8020, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0203020079", group080202Id, "Reporte Ventas Anual", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANAU", CLS_Image.ConvertImageToByteArray(Properties.Resources.report_vent, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0203020080", group080202Id, "Reporte Compras Anual", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANAV", CLS_Image.ConvertImageToByteArray(Properties.Resources.reporte_compras_anual, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0203020081", group080202Id, "Reporte Ingresos vs. Egresos", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANAW", CLS_Image.ConvertImageToByteArray(Properties.Resources.ingr_egre, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0203020082", group080202Id, "Reporte Ventas por Producto 80-20", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANAX", CLS_Image.ConvertImageToByteArray(Properties.Resources.report_ven_80, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0203020083", group080202Id, "Reporte Compras por Producto 80-20", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANAY", CLS_Image.ConvertImageToByteArray(Properties.Resources.report_comp_80, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                file.CreateMenuOption("0203020084", group080202Id, "Reporte Anual de Productos SAT", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANBB", CLS_Image.ConvertImageToByteArray(Properties.Resources.reporte_anual_productos_sat, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");

                // SUBSET option: the subset is looked up by code and its Id dereferenced, so the
                // subset must exist before this runs.
                file.CreateMenuOption("0203020085", group080202Id, "Reporte Tipo Relacion - Cliente", "CFDI con tipo relacion con origen clientes", CLS_OptionTypeInfo.eConsoftElement.SUBSET.ToString(), "", new CLS_SubSet().GetSubSetConfiguration("Subset_Tipo_Relacion_Cliente").Id.ToString(), CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");

                file.CreateMenuOption("0203020086", group080202Id, "Reporte Tipo Relacion | Proveedor", "CFDI con tipo relacion con origen proveedores", CLS_OptionTypeInfo.eConsoftElement.SUBSET.ToString(), "", new CLS_SubSet().GetSubSetConfiguration("Subset_Tipo_Relacion_Proveedor").Id.ToString(), CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                /*Pagos */
                int group080301Id = file.CreateMenuItem("0203010087", menuItem0801020Id, "Pagos", "", m_AssemblyName);
                file.CreateMenuOption("0203020088", group080301Id, "Dashboard Pagos vs AuditaNet", "Dashboard Pagos vs AuditaNet", CLS_OptionTypeInfo.eConsoftElement.DASHBOARD.ToString(), "", new CLS_DashboardBAL().GetId("eDash_PagosERPvsAuditaNET").ToString(), CLS_Image.ConvertImageToByteArray(Properties.Resources.Chart, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                // Items with no options; their returned ids are not kept.
                file.CreateMenuItem("0203010089", menuItem0801020Id, "Nómina", "", m_AssemblyName);
                file.CreateMenuItem("0203010090", menuItem0801020Id, "Impuestos", "", m_AssemblyName);

                int group0804Id = file.CreateMenuItem("0204010091", group01Id, "Procesos", "", m_AssemblyName);
                file.CreateMenuOption("0204020092", group0804Id, "Verificación de tablas", "", CLS_OptionTypeInfo.eConsoftElement.EXE.ToString(), m_DefaultGuardataExe, "&USR &PASS ANAE", CLS_Image.ConvertImageToByteArray(Properties.Resources.verificacion_tablas, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");
                // LISTA option whose parameter is the initial task list id.
                // CreateOrUpdateInitialTaskList creates or updates that list as part of building
                // the menu.
                file.CreateMenuOption("0204020093", group0804Id, "Procesos Iniciales", "", CLS_OptionTypeInfo.eConsoftElement.LISTA.ToString(), "", CreateOrUpdateInitialTaskList().ToString(), CLS_Image.ConvertImageToByteArray(Properties.Resources.procesos_iniciales, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName, "");

                // Runs once every option above exists.
                RepairMenu();
            }
            catch (Exception ex)
            {
                // Rethrows with the message only.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Rewrites any menu option row whose parameter is '&amp;USR &amp;PASS GAW 1' so that it
        /// launches the m_DefaultGuardataExe file name with '&amp;USR &amp;PASS ANFD 1', the same
        /// values the Nóminas Importadas SAT option uses. The WHERE clause makes it a no-op once no
        /// such row remains.
        /// </summary>
        private void RepairMenu()
        {
            try
            {
                System.Text.StringBuilder mySQL = new System.Text.StringBuilder();
                mySQL.AppendLine("update dbDBFILE01 set PARAM01='&USR &PASS ANFD 1', ARCHIVO01='AuditaNET.exe' where PARAM01='&USR &PASS GAW 1' and ProgramCode='Auditanet'");
                SqlHelper.ExecuteNonQuery(mySQL.ToString(), CONFIG.EstuderConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("RepairMenu: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Configures the ribbon page only when CONFIG.LicenseSerial differs from the fixed literal
        /// checked here. The page is fetched or added, group program codes are adjusted and the
        /// 'Básico' and 'Configuración' groups are cleaned. Two groups are then filled from caption
        /// lists. The captions are the same strings used as option captions in verifyAuditaNETMenu,
        /// so keep them in step when renaming.
        /// </summary>
        private void verifyAuditaNETRibbon()
        {
            try
            {
                if (CONFIG.LicenseSerial != "XXXX-XXXX-XXX0-0000")
                {
                    CLS_RibbonConfiguration myRibbonConfig = new CLS_RibbonConfiguration();
                    int pageId = myRibbonConfig.RibbonAddPage(m_AssemblyName, m_AssemblyName);

                    /*Eliminamos las posibles configuraciones previas*/
                    myRibbonConfig.RibbonFixGroupProgramCode(pageId, m_AssemblyName);
                    myRibbonConfig.RibbonCleanObsoleteGroup(pageId, "Básico", m_AssemblyName);
                    myRibbonConfig.RibbonCleanObsoleteGroup(pageId, "Configuración", m_AssemblyName);

                    /*Descarga*/
                    int ribbonGroupId = myRibbonConfig.RibbonAddGroup(pageId, 0, "Descarga", m_AssemblyName);
                    List<string> cOptions = new List<string>();
                    cOptions.Add("Analisis Metadatos vs Descargados");
                    cOptions.Add("Importación <2000 SAT");
                    cOptions.Add("Envio de Solicitud");
                    cOptions.Add("Validador de Conciliación");
                    myRibbonConfig.RibbonAddItems(ribbonGroupId, cOptions, m_AssemblyName);
                    // Each list goes both to the add call and to the removal of unlisted items, so
                    // the list defines the group's full contents: dropping a caption here removes
                    // it on the next run.
                    myRibbonConfig.RibbonRemoveMissingItems(ribbonGroupId, cOptions);

                    /*Reportes*/
                    ribbonGroupId = myRibbonConfig.RibbonAddGroup(pageId, 1, "Reportes", m_AssemblyName);
                    cOptions = new List<string>();
                    cOptions.Add("Auditar");
                    cOptions.Add("Comprobantes Importados SAT");
                    cOptions.Add("Resumen Anual SAT");
                    cOptions.Add("Resumen Anual de Pagos SAT");
                    myRibbonConfig.RibbonAddItems(ribbonGroupId, cOptions, m_AssemblyName);
                    myRibbonConfig.RibbonRemoveMissingItems(ribbonGroupId, cOptions);

                    // Drops groups left empty after the cleanups above.
                    myRibbonConfig.RibbonRemoveEmptyGroups(pageId);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Ensures the background image file exists in the current working directory and installs
        /// it. When a configuration loads, a missing or 'Basic' theme is replaced and saved first.
        /// An ImageName containing one of the listed file names forces the file to be rewritten.
        /// For example, ImageName 'C:\Img\consoft.jpg' contains 'consoft.jpg', so updateBackground
        /// is true and the embedded resource overwrites the file even if it exists. The method
        /// returns true in every case, including when no configuration exists.
        /// </summary>
        private bool InstallBackgroundImage()
        {
            string backgroundName = "auditanetBackgroundv001.png";
            // CurrentDirectory is the process working directory, which need not be the
            // executable's folder.
            string path = System.IO.Path.Combine(System.Environment.CurrentDirectory, backgroundName);
            CLS_ClientConfiguration oConfigBal = new CLS_ClientConfiguration();
            CLS_EstuderConfigurationInfo configInfo = oConfigBal.GetConfig();
            bool updateBackground = false;

            if (configInfo != null)
            {
                string[] oldbackgroundsName = new string[] { "consoft.jpg", "auditanetBackground.png" };
                // The theme is saved immediately, whether or not the image is updated.
                if (string.IsNullOrWhiteSpace(configInfo.Theme) || configInfo.Theme.Equals("Basic"))
                {
                    configInfo.Theme = "Office 2019 White";
                    oConfigBal.Save(configInfo);
                }

                // Substring match, so any path or name containing a listed file name counts; the
                // loop stops at the first hit.
                foreach (string name in oldbackgroundsName)
                {
                    if (!string.IsNullOrWhiteSpace(configInfo.ImageName) && configInfo.ImageName.Contains(name))
                    {
                        updateBackground = true;
                        break;
                    }
                }
            }

            // Writes the image when the file is missing or a listed background was configured.
            if (!System.IO.File.Exists(path) || updateBackground)
            {
                byte[] autidanetBackground = CLS_Image.ConvertImageToByteArray(Properties.Resources.auditanetBackground, System.Drawing.Imaging.ImageFormat.Png);
                CLS_FileAccess.WriteFile(path, autidanetBackground);
            }

            // Installs only if the file is present, whether it existed before or was just written.
            if (System.IO.File.Exists(path))
            {
                oConfigBal.InstallBackgroundImage(path);
            }
            return true;
        }

        /// <summary>
        /// Creates or fetches default print formats, reports, cubes and generic report definitions.
        /// Most calls are independent get-or-create steps. The field-name objects, built once, are
        /// shared across the gMaestra generic builders. The tipo relación procedures are created
        /// and executed before the four tipo relación reports are requested.
        /// </summary>
        private void verifyDefaultReport()
        {
            CLS_gComproanteSAT_BAL oComprobanteBAL = new CLS_gComproanteSAT_BAL();
            oComprobanteBAL.GetOrCreateDefaultFormatPrint();

            Guardata.Core.BusinessLayer.CLS_gComprobanteBAL oComprobanteGuardataBAL = new Guardata.Core.BusinessLayer.CLS_gComprobanteBAL();
            oComprobanteGuardataBAL.GetOrCreateDefaultFormatPrint();

            CLS_ReciboSAT_BAL oReciboBAL = new CLS_ReciboSAT_BAL();
            oReciboBAL.GetOrCreateDefaultFormatPrint();

            Guardata.Core.BusinessLayer.CLS_ReciboBAL oReciboGuardataBAL = new Guardata.Core.BusinessLayer.CLS_ReciboBAL();
            oReciboGuardataBAL.GetOrCreateDefaultFormatPrint();

            CLS_Reports_BAL oReports_BAL = new CLS_Reports_BAL();
            oReports_BAL.getOrCreateReportProducts();
            oReports_BAL.CreateProductsCube();

            oReports_BAL.GetOrCreateResumenMensual();
            oReports_BAL.GetOrCreateResumenAnual();
            oReports_BAL.GetOrCreateResumenAnualPagos();
            oReports_BAL.GetOrCreateResumenAnualPagos2();

            oReports_BAL.GetOrCreateReporteAuditoria();
            oReports_BAL.getOrCreateReportComparativoClient();
            oReports_BAL.getOrCreateReportComparativoSupplier();
            oReports_BAL.GetOrCreateUpdatePaymentId();
            oReports_BAL.GetOrCreateReporteAuditoria2();
            oReports_BAL.GetOrCreateResumenMensualCancelados();
            oReports_BAL.GetOrCreateBusquedaAvanzada();
            oReports_BAL.GetOrCreateBusquedaAvanzadaGuardata();

            Guardata.Core.BusinessLayer.CLS_gMaestraBAL oGeneralCFDIBAL = new Guardata.Core.BusinessLayer.CLS_gMaestraBAL();

            // Every generic builder here that takes an integer first argument receives 1.
            oGeneralCFDIBAL.GetOrCreateGetGenericPayments(1);
            // Field-name objects created once and passed to several builders below.
            EntityObjects.CLS_gMaestraSATFieldNames entityGMaestraSATFieldNames = new EntityObjects.CLS_gMaestraSATFieldNames();
            EntityObjects.CLS_gComprobanteSATFieldNames entityGComprobanteSATFieldNames = new EntityObjects.CLS_gComprobanteSATFieldNames();
            EntityObjects.CLS_gComprobanteDetalleSATFieldNames entitygComprobanteDetalleSATFieldNames = new EntityObjects.CLS_gComprobanteDetalleSATFieldNames();
            EntityObjects.CLS_RecbioSATFieldNames entityCLS_RecbioSATFieldNames = new EntityObjects.CLS_RecbioSATFieldNames();
            EntityObjects.Complementos.Pagos.CLS_PagoSATFieldsName entityCLS_PagoSATFieldsName = new EntityObjects.Complementos.Pagos.CLS_PagoSATFieldsName();
            EntityObjects.Complementos.Pagos.CLS_DoctoRelacionadoSATFieldsName entityDoctoRelacionadoSATFieldsName = new EntityObjects.Complementos.Pagos.CLS_DoctoRelacionadoSATFieldsName();

            oGeneralCFDIBAL.GetOrCreateGetGenericRecibosDuplicados(1, entityGMaestraSATFieldNames, entityGComprobanteSATFieldNames, entityCLS_RecbioSATFieldNames);
            oGeneralCFDIBAL.GetOrCreateGetGenericGetNominaExcel(1, entityGMaestraSATFieldNames, entityGComprobanteSATFieldNames, entityCLS_RecbioSATFieldNames);

            // Supplier and client variants use the same field-name objects; only the string
            // selects the side.
            oGeneralCFDIBAL.GetOrCreateGenericPagosProveedoresClientes(1, "Proveedores", entityGMaestraSATFieldNames, entityCLS_PagoSATFieldsName, entityDoctoRelacionadoSATFieldsName);
            oGeneralCFDIBAL.GetOrCreateGenericPagosProveedoresClientes(1, "Clientes", entityGMaestraSATFieldNames, entityCLS_PagoSATFieldsName, entityDoctoRelacionadoSATFieldsName);

            oGeneralCFDIBAL.GerCreateGenericComprobantes(1, entityGMaestraSATFieldNames, entityGComprobanteSATFieldNames);

            oReports_BAL.GetOrCreateReporteAuditoria3();
            oGeneralCFDIBAL.GetOrCreateGetReporteFacturasDetallado(1, entityGMaestraSATFieldNames, entityGComprobanteSATFieldNames, entitygComprobanteDetalleSATFieldNames);

            oGeneralCFDIBAL.GetOrCreateGetReporteFacturasResumen(1, entityGMaestraSATFieldNames, entityGComprobanteSATFieldNames);

            oGeneralCFDIBAL.GetOrCreateGetReporteGetVentasCliente_100(1, entityGMaestraSATFieldNames, entityGComprobanteSATFieldNames);
            oGeneralCFDIBAL.GetOrCreateGetReporteGetComprasProveedor_100(1, entityGMaestraSATFieldNames, entityGComprobanteSATFieldNames);
            oGeneralCFDIBAL.GetOrCreateGetReporteGetComprasProducto_100(1, entityGMaestraSATFieldNames, entityGComprobanteSATFieldNames, entitygComprobanteDetalleSATFieldNames);
            oGeneralCFDIBAL.GetOrCreateGetReporteGetVentasProducto_100(1, entityGMaestraSATFieldNames);
            oGeneralCFDIBAL.GetOrCreateGetReporteGetFacturasDuplicadas(1, entityGMaestraSATFieldNames);

            oGeneralCFDIBAL.GetOrCreateGetReporteVentasAnualGeneric(1, entityGMaestraSATFieldNames, entityGComprobanteSATFieldNames);
            oGeneralCFDIBAL.GetOrCreateGetReporteComprasAnualGeneric(1, entityGMaestraSATFieldNames, entityGComprobanteSATFieldNames);

            oGeneralCFDIBAL.GetOrCreateReportVentasCliente8020Generic(1, entityGMaestraSATFieldNames);
            oGeneralCFDIBAL.GetOrCreateReportComprasProveedores8020Generic(1, entityGMaestraSATFieldNames, entityGComprobanteSATFieldNames);
            oGeneralCFDIBAL.GetOrCreateReportComprasProductos8020Generic(1, entityGMaestraSATFieldNames, entityGComprobanteSATFieldNames, entitygComprobanteDetalleSATFieldNames);

            oGeneralCFDIBAL.GetOrCreateReportIngresosVsEgresosGeneric(1);

            oGeneralCFDIBAL.GetOrCreateReportVentasProducto8020Generic(1, entityGMaestraSATFieldNames, entitygComprobanteDetalleSATFieldNames);
            oGeneralCFDIBAL.GetOrCreateReportProductsAnual2Generic(1, entityGMaestraSATFieldNames, entityGComprobanteSATFieldNames, entitygComprobanteDetalleSATFieldNames);

            oGeneralCFDIBAL.GetCreateClientSupplierCube(1, entityGMaestraSATFieldNames);

            oGeneralCFDIBAL.GetOrCreateReportDashBoardEmpresasVsSATAnual();

            oGeneralCFDIBAL.GetOrCreateGenericFacturasPagosProveedoresClientes(1, "Proveedores", entityGMaestraSATFieldNames, entityCLS_PagoSATFieldsName, entityDoctoRelacionadoSATFieldsName);
            oGeneralCFDIBAL.GetOrCreateGenericFacturasPagosProveedoresClientes(1, "Clientes", entityGMaestraSATFieldNames, entityCLS_PagoSATFieldsName, entityDoctoRelacionadoSATFieldsName);

            oReports_BAL.GetOrCreateReporteAuditoriaFenreVik();
            oReports_BAL.GetOrCreateReporteComprobantesDetalladoSAT();
            oReports_BAL.GetOrCreateReporteAuditoriaNomina();
            oReports_BAL.GetOrCreateReporteAuditoriaConImpuestos();

            //Recibos
            oReciboBAL.GetOrCreateReportReporteNominasImportadasSAT();

            //AuditaNET ERP
            CLS_PagoConciliado_BAL oPagoERPBAL = new CLS_PagoConciliado_BAL();
            oPagoERPBAL.GetOrCreateReportPagosERPConciliados();
            oPagoERPBAL.GetOrCreateReportPagosERPNoEmitidos();
            oPagoERPBAL.GetOrCreateReportPagosERPEstatusRFC();
            oPagoERPBAL.GetOrCreateReportFacturasERPNoEmitidosComplementarios();

            CLS_CuotaDiesel_BAL cCuotaDieselBAL = new CLS_CuotaDiesel_BAL();
            CLS_CuotaAnualDiesel_BAL cCuotaAnualDieselBAL = new CLS_CuotaAnualDiesel_BAL();
            cCuotaDieselBAL.GetOrCreateReportCalculoDiesel();
            cCuotaAnualDieselBAL.GetOrCreateReportCalculoDieselAnual();

            /*Reporte de Devolución de IVA*/
            CLS_Reports_BAL.GetOrCreateReportedevoluciónIVASAT();

            CLS_CatalogoCuenta_BAL oReportCatalogoCuenta = new CLS_CatalogoCuenta_BAL();
            oReportCatalogoCuenta.GetOrCreateReportCatalogoCuenta();

            CLS_BalanzaComprobacion_BAL oReportBalanzaComprobacion = new CLS_BalanzaComprobacion_BAL();
            oReportBalanzaComprobacion.GetOrCreateReportBalanzaComprobacion();

            oReports_BAL.GetOrCreateReportDashboardCFDIParcialidades();
            oReports_BAL.GetOrCreateReportDashboardUsoCFDI();
            oReports_BAL.GetOrCreateReporteDashBoardReporteClaveProductoServicio();
            oReports_BAL.GetOrCreateGroupReportsDashboardVisorSAT();
            oReports_BAL.GetOrCreateReportDashboardPagosERPvsAuditaNET();

            oReports_BAL.GetOrCreateProcedureTipoRelacionMainCommon();
            oReports_BAL.GetOrCreateProcedureTipoRelacionDetCommon();
            // Executes the two tipo relación procedures requested just above, so they must be
            // created first.
            oReports_BAL.ExecuteProceduresTipoRelacion();

            // Four combinations of main/detail and proveedores/clientes.
            oReports_BAL.GetOrCreateReportTipoRelacionSAT("main", "proveedores");
            oReports_BAL.GetOrCreateReportTipoRelacionSAT("detail", "proveedores");
            oReports_BAL.GetOrCreateReportTipoRelacionSAT("main", "clientes");
            oReports_BAL.GetOrCreateReportTipoRelacionSAT("detail", "clientes");
        }

        /// <summary>
        /// Gets or creates the default dashboards, some once per side or variant.
        /// verifyAuditaNETMenu later resolves dashboard ids by code.
        /// </summary>
        private void verifyDashboards()
        {
            CLS_DashboardDefaultBAL cDashboardBAL = new CLS_DashboardDefaultBAL();
            cDashboardBAL.GetOrCreateDashCFDIParcialidades("Clientes");
            cDashboardBAL.GetOrCreateDashCFDIParcialidades("Proveedores");
            cDashboardBAL.GetOrCreateDashUsoCFDI("1");
            cDashboardBAL.GetOrCreateDashUsoCFDI("2");
            cDashboardBAL.GetOrCreateIngresosxClaveProductoServicio();
            cDashboardBAL.GetOrCreateDashVisorSAT();
            cDashboardBAL.GetOrCreateDashVisorVersus();
            cDashboardBAL.GetOrCreateDashboardPagosERPvsAuditaNET();

            CLS_CuotaAnualDiesel_BAL cCuotaAnualDieselBAL = new CLS_CuotaAnualDiesel_BAL();
        }

        /// <summary>
        /// Verifies stored procedures for receipts, reports, ERP payments, reconciled payments, SAT
        /// comprobantes and the metadata bulk insert. ExecuteAssemblyBookStructure calls it twice
        /// in one run, so each verification runs again after the gComprobanteENC alter.
        /// </summary>
        private void verifyDefaultStoredProcedures()
        {
            CLS_ReciboSAT_BAL oReciboSATBAL = new CLS_ReciboSAT_BAL();
            oReciboSATBAL.VerifyDefaultStored();

            Guardata.Core.BusinessLayer.CLS_ReciboBAL cReciboBAL = new Guardata.Core.BusinessLayer.CLS_ReciboBAL();
            cReciboBAL.VerifyDefaultStored();

            CLS_Reports_BAL oReports_BAL = new CLS_Reports_BAL();
            oReports_BAL.VerifyDefaultProcedures();

            //Pagos ERP
            CLS_PagosERP_BAL oPagosERP = new CLS_PagosERP_BAL();
            oPagosERP.VerifyDefaultStored();
            oPagosERP.VerifyStoredProcedureComparativa();
            oPagosERP.VerifyStoredProcedurePagosSAT();
            oPagosERP.VerifyStoredProcedurePagosERPNoEmitidos();
            oPagosERP.VerifyStoredProcedureFacturasNoEmitidosComplementarios();
            oPagosERP.VerifyStoredProcedureResumidoAnualPagos();
            oPagosERP.VerifyStoredProcedureERPPagosEjecutivo();

            CLS_PagoConciliado_BAL oPagosConciliadosERP = new CLS_PagoConciliado_BAL();
            oPagosConciliadosERP.VerifyStoredProcedureConciliacionPagosSAT();
            oPagosConciliadosERP.VerifyStoredProcedureConciliacionPagosParcialidadSAT();
            oPagosConciliadosERP.verifyDefaultStoredProcedures();

            CLS_gMaestraSAT_BAL CU = new CLS_gMaestraSAT_BAL();
            CU.VerifyStoredProcedureComprobantesSAT();

            CLS_dbMetadatos_DAL CGM = new CLS_dbMetadatos_DAL("");
            CGM.VerifyStoredProcedureBULKINSERTTOTABLES();
        }

        /// <summary>
        /// Verifies database functions for the Guardata.Core recibo and gMaestra classes.
        /// </summary>
        private void verifyDefaultFunctions()
        {
            Guardata.Core.BusinessLayer.CLS_ReciboBAL oReciboBAL = new Guardata.Core.BusinessLayer.CLS_ReciboBAL();
            oReciboBAL.VerifyDefaultFunctions();

            Guardata.Core.BusinessLayer.CLS_gMaestraBAL CU = new Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
            CU.VerifyDefaultFunctions();
        }

        /// <summary>
        /// Runs the script_gMaestraSAT_NUM_DOCs resource on the book connection with a third
        /// argument of 60 * 60 = 3600. Any exception is swallowed, so the method never reports
        /// failure.
        /// </summary>
        private void AltergMaestraSATNUM_DOCs()
        {
            // Crear gMaestraSAT en caso de que no exista y en caso que exista, añadir el campo NUM_DOC.
            try
            {
                SqlHelper.ExecuteNonQuery(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources.script_gMaestraSAT_NUM_DOCs, CONFIG.CONN_STRING_BOOK, 60 * 60);
            }
            catch { }
        }

        /// <summary>
        /// Sets the browser emulation value for this program under HKEY_CURRENT_USER, creating the
        /// FEATURE_BROWSER_EMULATION key when it is absent. The value name is GetAssemblyName()
        /// plus ".exe", stored as a DWORD. There is no exception handling, and the key is closed
        /// only when SetValue succeeds.
        /// </summary>
        private bool FixIEBrowserEmulator()
        {
            Microsoft.Win32.RegistryKey browserEmulationKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(@"SOFTWARE\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION", true);
            if (browserEmulationKey == null)
            {
                browserEmulationKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@"SOFTWARE\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION");
            }
            browserEmulationKey.SetValue(string.Format("{0}.exe", GetAssemblyName()), 9000, Microsoft.Win32.RegistryValueKind.DWord);
            browserEmulationKey.Close();
            return true;
        }

        /// <summary>
        /// Writes two values under the application/json MIME content type key in HKEY_CLASSES_ROOT.
        /// It first tries to open the key writable, then reads a root value of that name, and
        /// finally creates the key. It returns true after the writes and false when no key was
        /// obtained. It also returns false for any exception, such as the process lacking
        /// permission to write to that hive.
        /// </summary>
        private bool AddJSONReadRegistryKey()
        {
            try
            {
                Microsoft.Win32.RegistryKey registroJSON = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(@"MIME\Database\Content Type\application/json", true);
                if (registroJSON == null)
                {
                    registroJSON = (Microsoft.Win32.RegistryKey)Microsoft.Win32.Registry.ClassesRoot.GetValue(@"MIME\Database\Content Type\application/json", null);
                    if (registroJSON == null)
                    {
                        registroJSON = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(@"MIME\Database\Content Type\application/json", true);
                    }
                }
                if (registroJSON != null)
                {
                    registroJSON.SetValue("CLSID", "{25336920-03F9-11cf-8FD0-00AA00686F13}", Microsoft.Win32.RegistryValueKind.String);
                    registroJSON.SetValue("Encoding", new byte[] { 0x08, 0x00, 0x00, 0x00 }, Microsoft.Win32.RegistryValueKind.Binary);
                    registroJSON.Close();
                    return true;
                }
                else
                {
                    return false;
                }

            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Creates indexes under a wait form of its own. The form is opened, shown if hidden, and
        /// its description is updated before each slow index, with each update checking visibility
        /// first. The finally block closes the form on both success and failure. The catch rethrows
        /// the same exception object to ExecuteAssemblyBookStructure, which rolls back.
        /// </summary>
        private void CreaIndicesATablas()
        {
            try
            {
                //Mostrar la barra de progreso
                SplashScreenManager.ShowForm(new Form(), typeof(WaitForm1), true, true, false);
                if (SplashScreenManager.Default != null)
                {
                    // Shown explicitly when ShowForm did not leave it visible, so the description
                    // below appears.
                    if (!SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.ShowWaitForm();
                    }
                    SplashScreenManager.Default.SetWaitFormDescription("Creando los índices para las tablas...");
                }

                CLS_gComproanteSAT_BAL objGCSBAL = new CLS_gComproanteSAT_BAL();
                objGCSBAL.CreateIdgMaestraIndex();

                if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                {
                    SplashScreenManager.Default.SetWaitFormDescription("Creando indice relacion NC...");
                }
                objGCSBAL.CreateIndexComprobanteCFDIRelacionado();   // Crea el índice para el comprobante CFDI relacionado

                CLS_ReciboSAT_BAL objReciboBAL = new CLS_ReciboSAT_BAL();
                objReciboBAL.CreateIdComprobanteIndex();
                objReciboBAL.CreateClaveNominaIndex();
                CLS_gMaestraSAT_BAL objGMaestraSATBAL = new CLS_gMaestraSAT_BAL();
                CLS_ProductBAL objProductBAL = new CLS_ProductBAL();
                objGMaestraSATBAL.CreateAnioMesOrigenIndex();
                if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                {
                    SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Resumen Anual...");
                }
                objGMaestraSATBAL.CreateResumenAnualIndex();
                if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                {
                    SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Comprobantes Importados...");
                }
                objGMaestraSATBAL.CreateComprobantesImportadosIndex();
                if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                {
                    SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Comprobantes Con Pago...");
                }
                objGMaestraSATBAL.CreateComprobantesConPagoIndex();
                if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                {
                    SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Productos...");
                }
                // The product index takes the book connection string explicitly, unlike the other
                // index calls here.
                objProductBAL.CreateIndexProductosNUM_DOCAndClave(CONFIG.CONN_STRING_BOOK);

                //Índice de Claves de Productos
                CLS_CFDIClaveProdServBAL objCFDIClaveProdServBAL = new CLS_CFDIClaveProdServBAL();
                objCFDIClaveProdServBAL.CreateClaveProductoServicioIndex();
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                //Cerrar ventana de progreso 
                if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                {
                    // Closes only the wait form; ExecuteAssemblyBookStructure checks visibility
                    // again before its own CloseForm.
                    SplashScreenManager.Default.CloseWaitForm();
                }
            }
        }

        /// <summary>
        /// Column checks for comprobante detail, comercio exterior and payment fields, run as the
        /// last step before the commit.
        /// </summary>
        private void VerifyFields()
        {
            CLS_gComproanteSAT_BAL oCmprBAL = new CLS_gComproanteSAT_BAL();
            oCmprBAL.VerifyDetailFields();

            CLS_ComercioExteriorSAT_BAL oComercioExteriorBAL = new CLS_ComercioExteriorSAT_BAL();
            oComercioExteriorBAL.VerifyFieldsComercioExterior();

            CLS_ComplementosPagosSATBAL oPagosBAL = new CLS_ComplementosPagosSATBAL();
            oPagosBAL.AlterFieldsPagos();
        }

        /// <summary>
        /// Loads or creates the InitialProcesses task list, sets its name, description and silent
        /// mode, and ensures it contains the option configured for the client (when there is one)
        /// and a final EXE item launching m_DefaultGuardataExe with '&amp;USR &amp;PASS ANDE 1'. On
        /// the first run no list exists and Id is 0, so SaveTaskList runs. On a later run with both
        /// items present, Id is positive and isNewItem is false, so the stored id is returned and
        /// name or description changes alone are not persisted.
        /// </summary>
        private int CreateOrUpdateInitialTaskList()
        {
            try
            {
                CLS_TaskList cTaskList = new CLS_TaskList();
                CLS_TaskListInfo cTaskListInfo = new CLS_TaskListInfo();
                cTaskListInfo.Code = "InitialProcesses";
                // Lookup by code only; when several lists share the code, the first is used.
                List<CLS_TaskListInfo> cTaskLists = cTaskList.FindBy(cTaskListInfo);

                if (cTaskLists != null && cTaskLists.Count > 0)
                {
                    // Replaces the empty instance with one built from the found id, so Id becomes
                    // positive and the save decision below can return it.
                    cTaskList = new CLS_TaskList(cTaskLists[0].Id);
                }

                if (cTaskList.ListDetail == null)
                {
                    cTaskList.ListDetail = new List<CLS_TaskItemInfo>();
                }
                cTaskList.Code = cTaskListInfo.Code;
                cTaskList.Name = "Procesos Iniciales";
                cTaskList.Description = "Lista de procesos que serán ejecutados al inicializar Consoft.";
                cTaskList.IsSilenceMode = true;

                bool isNewItem = false;
                // Option type from the client configuration, used as a menu option id; zero or
                // less means there is nothing to add.
                int programCode = new CLS_ClientConfiguration().GetOptionType();
                CLS_OptionType oType = new CLS_OptionType();
                int exeTypeId = oType.GetId(CLS_OptionTypeInfo.eConsoftElement.EXE.ToString());

                if (programCode > 0)
                {
                    CLS_TaskItemInfo taskItem = new CLS_TaskItemInfo();
                    // The menu option is dereferenced directly; a missing option would throw and
                    // be rewrapped below.
                    CLS_MenuOptionInfo oMenuOption = new CLS_MENU_FILE().GetMenuOption(programCode);
                    taskItem = new CLS_TaskItemInfo();
                    taskItem.ItemTypeId = oMenuOption.ItemType;
                    // For EXE options the item takes the command parameters and file path. For
                    // other types it takes the long and short descriptions; the LISTA filter in
                    // SetMenuOptionInClientConfig shows the long description holding the list id.
                    taskItem.ItemParam = taskItem.ItemTypeId == exeTypeId ? oMenuOption.Parameters : oMenuOption.LongDescription;
                    taskItem.ItemDescription = taskItem.ItemTypeId == exeTypeId ? oMenuOption.FileFullPath : oMenuOption.ShortDescription;

                    int listTypeId = oType.GetId(CLS_OptionTypeInfo.eConsoftElement.LISTA.ToString());

                    // Skips the item when it names this list, carries this list's id, is any LISTA
                    // option, or duplicates an existing item on type, parameter and description.
                    // The first three tests keep the initial list from scheduling itself. For
                    // example, a configured option whose description is 'Procesos Iniciales' fails
                    // the first test.
                    if (taskItem.ItemDescription.Trim() != cTaskList.Name.Trim() 
                        && taskItem.ItemParam.Trim() != cTaskList.Id.ToString() 
                        && taskItem.ItemTypeId != listTypeId 
                        && cTaskList.ListDetail.Find(x => x.ItemTypeId == taskItem.ItemTypeId && x.ItemParam == taskItem.ItemParam && x.ItemDescription == taskItem.ItemDescription) == null)
                    {
                        cTaskList.ListDetail.Add(taskItem);
                        isNewItem = true;
                    }
                }

                // The closing EXE item is appended once; the duplicate test compares type id,
                // parameter and executable name exactly.
                CLS_TaskItemInfo finalTaskItem = new CLS_TaskItemInfo();
                finalTaskItem.ItemTypeId = exeTypeId;
                finalTaskItem.ItemParam = "&USR &PASS ANDE 1";
                finalTaskItem.ItemDescription = m_DefaultGuardataExe;
                if (cTaskList.ListDetail.Find(x => x.ItemTypeId == finalTaskItem.ItemTypeId && x.ItemParam == finalTaskItem.ItemParam && x.ItemDescription == finalTaskItem.ItemDescription) == null)
                {
                    cTaskList.ListDetail.Add(finalTaskItem);
                    isNewItem = true;
                }

                // Existing list with nothing new returns its id without saving; otherwise
                // SaveTaskList supplies the id.
                return cTaskList.Id > 0 && !isNewItem ? cTaskList.Id : cTaskList.SaveTaskList();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CreateOrUpdateInitialTaskList: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Points the client configuration at the Procesos Iniciales menu option. It gets the list
        /// id from CreateOrUpdateInitialTaskList, searches LISTA options by caption and that id,
        /// and saves the configuration only when its OptionTypeId differs from the first match's
        /// MenuId. It must run after verifyAuditaNETMenu has created that option; otherwise the
        /// search finds nothing and the configuration is left unchanged.
        /// </summary>
        private void SetMenuOptionInClientConfig()
        {
            try
            {
                int listTypeId = new CLS_OptionType().GetId(CLS_OptionTypeInfo.eConsoftElement.LISTA.ToString());
                CLS_MENU_FILE cMenuFile = new CLS_MENU_FILE();
                // Calling CreateOrUpdateInitialTaskList here runs its checks again; with nothing
                // new it simply returns the stored id.
                CLS_MenuOptionInfo filter = new CLS_MenuOptionInfo() { ItemType = listTypeId, ShortDescription = "Procesos Iniciales", LongDescription = CreateOrUpdateInitialTaskList().ToString() };
                List<CLS_MenuOptionInfo> menuOptionInfos = new List<CLS_MenuOptionInfo>();
                menuOptionInfos = cMenuFile.FindBy(filter, false);

                CLS_ClientConfiguration cConfig = new CLS_ClientConfiguration();
                CLS_EstuderConfigurationInfo cConfigInfo = cConfig.GetConfig();
                
                // Only the first match is used; an empty or null result leaves the configuration
                // unchanged.
                if (menuOptionInfos != null && menuOptionInfos.Count > 0 && cConfigInfo.OptionTypeId != menuOptionInfos[0].MenuId)
                {
                    cConfigInfo.OptionTypeId = menuOptionInfos[0].MenuId;
                    cConfig.Save(cConfigInfo);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("SetMenuOptionInClientConfig: {0}", ex.Message));
            }
        }

        #region "Valida Existencia de Opciones del Menú"

        /// <summary>
        /// Crear elemento en el Menú
        /// </summary>
        /// <param name="MenuBAL">Objeto BAL de Menu</param>
        /// <param name="Menus">Colección de menús existentes</param>
        public int CreateMenuItem(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, CLS_MenuInfo MenuConfig, CLS_MenuOptionInfo OptionConfig)
        {
            if (Menus != null)
            {
                var item = Menus.Find(x => x.OptionName == MenuConfig.OptionName);
                if (item != null)
                {
                    return item.Id;
                }
            }
            return MenuBAL.CreateMenuItem(MenuConfig, OptionConfig);
        }

        /// <summary>
        /// Crear elemento en el Menú
        /// </summary>           
        /// <param name="MenuBAL">Objeto BAL de Menu</param>
        /// <param name="Menus">Colección de menús existentes</param>
        /// <param name="ParentId">Id del nodo padre</param>
        public int CreateMenuItem(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string ProgramCode)
        {
            if (Menus != null)
            {
                var item = Menus.Find(x => x.OptionName == Caption);
                if (item != null)
                {
                    return item.Id;
                }
            }
            return MenuBAL.CreateMenuItem(ParentId, Caption, Description, ProgramCode);
        }

        /// <param name="MenuBAL">Objeto BAL de Menu</param>
        /// <param name="Menus">Colección de menús existentes</param>
        public int CreateMenuOption(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string OptionType, int OptionId, byte[] Icon, string UrlDocumentation, string ProgramCode)
        {
            if (Menus != null)
            {
                var item = Menus.Find(x => x.OptionName == Caption);
                if (item != null)
                {
                    return item.Id;
                }
            }
            return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType, OptionId, Icon, UrlDocumentation, ProgramCode, "");
        }

        /// <param name="MenuBAL">Objeto BAL de Menu</param>
        /// <param name="Menus">Colección de menús existentes</param>
        public int CreateMenuOption(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string OptionType, string AssemblyPath, string Parameters, byte[] Icon, string UrlDocumentacion, string ProgramCode)
        {
            if (Menus != null)
            {
                var item = Menus.Find(x => x.OptionName == Caption);
                if (item != null)
                {
                    return item.Id;
                }
            }
            return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType, AssemblyPath, Parameters, Icon, UrlDocumentacion, ProgramCode, "");
        }
        #endregion

        /// <summary>
        /// Sets up the missing-suppliers chain: a SQL report, a read-only subset over it, a stored
        /// procedure that inserts those suppliers, and a supplier-section button that runs the
        /// procedure. Each piece is looked up by name and created only if absent. The ids flow
        /// forward: the report id becomes the subset's SourceId, and the procedure and subset ids
        /// configure the button. Existing pieces are never rewritten, so edits to the SQL below
        /// reach only databases where that piece does not exist yet.
        /// </summary>
        private void creaProcedimiento_gMaestraVSeSupplier()
        {
            LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA objDL = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
            // Physical table names are resolved now and concatenated into the SQL text, so the
            // stored report and procedure keep the names in effect when they were created.
            string tablaComprobante = objDL.GetHeaderTableName("gComprobanteSATENC");
            string tablaSupplier = objDL.GetHeaderTableName("eSupplier");
            int idReporte_gMaestraVSeSupplier = 0;
            int idSubset_gMaestraVSeSupplier = 0;
            int idProcedimiento_gMaestraVSeSupplier = 0;

            /*Creamos el reporte*/
            string reportName = "rpt_gMaestraVSeSupplier";
            CLS_ReportBAL oReportBAL = new CLS_ReportBAL();
            CLS_ReportInfo entityReport = new CLS_ReportInfo();

            entityReport = oReportBAL.GetReport(reportName);
            if (entityReport == null)
            {
                // Lists each supplier RFC found in GMAESTRASAT with origin PROVEEDORES that has no
                // matching RFC among supplier rows with NUM_DOC above 0. Grouping by RFC with MAX
                // over each column yields one value per column per RFC. ISNULL turns missing
                // address values into empty strings before MAX is applied.
                string myQuery = "SELECT DISTINCT(GM.RFCEMISORSAT) RFCGMAESTRA, MAX(GM.RAZONSOCIALEMISORSAT) RAZONSOCIALEMISORSAT,"
                + " MAX(ISNULL(GCOMP.EMISORCALLESAT, '')) EMISORCALLESAT, MAX(ISNULL(GCOMP.EMISORCOLONIASAT, '')) EMISORCOLONIASAT, "
                + "MAX(ISNULL(GCOMP.EMISORNOEXTERIORSAT, '')) EMISORNOEXTERIORSAT, MAX(ISNULL(GCOMP.EMISORMUNICIPIOSAT, '')) EMISORMUNICIPIOSAT, "
                + "MAX(ISNULL(GCOMP.RECEPTORCODIGOPOSTALSAT, '')) RECEPTORCODIGOPOSTALSAT, MAX(ISNULL(GCOMP.EMISORESTADOSAT, '')) EMISORESTADOSAT, "
                + "MAX(ISNULL(GCOMP.EMISORPAISSAT, '')) EMISORPAISSAT FROM GMAESTRASAT GM INNER JOIN "
                + tablaComprobante + " GCOMP ON (GCOMP.IDGMAESTRASAT = GM.NUM_DOC) "
                + "LEFT JOIN " + tablaSupplier + " ES ON (ES.RFC = GM.RFCEMISORSAT) AND ES.NUM_DOC > 0 "
                + "WHERE GM.ORIGENSAT = 'PROVEEDORES' AND ES.RFC IS NULL AND GM.NUM_DOC > 0 GROUP BY GM.RFCEMISORSAT; ";

                entityReport = new CLS_ReportInfo();
                entityReport.Name = reportName;
                entityReport.Description = "Reporte para mostrar que proveedores estando en gMaestraSAT no se encuentran en el Book eSupplier.";
                entityReport.ReportType = CLS_ReportInfo.eReportType.SQL_STATEMENT;
                entityReport.SQLStatement = myQuery.ToString();

                oReportBAL.Save(entityReport, null);
                // If the save does not yield a positive Id, the report id stays 0 and a subset
                // created below gets SourceId 0.
                if (entityReport.Id > 0)
                {
                    idReporte_gMaestraVSeSupplier = entityReport.Id;
                }
            }
            else
            {
                idReporte_gMaestraVSeSupplier = entityReport.Id;
            }

            /*Creamos el Subset*/
            string subSetName = "subset_gMaestraVSeSupplier";
            CLS_SubSet subSetBAL = new CLS_SubSet();
            CLS_SubsetInfo subSetInfo = subSetBAL.GetSubSetConfiguration(subSetName);

            // New subset: read-only, no editing or new rows, Excel and preview buttons only,
            // sourced from the report above.
            if (subSetInfo == null)
            {
                subSetInfo = new CLS_SubsetInfo();
                subSetInfo.AllowEdit = false;
                subSetInfo.AllowNew = false;
                subSetInfo.ReadOnly = true;
                subSetInfo.Code = subSetName;
                subSetInfo.DisplayEmailButton = false;
                subSetInfo.DisplayExcelButton = true;
                subSetInfo.DisplayPreviewButton = true;
                subSetInfo.SourceId = idReporte_gMaestraVSeSupplier;
                subSetInfo.SourceType = CLS_SubsetInfo.eSubSetSourceType.REPORT;
                subSetInfo.Title = "PROVEEDORES FALTANTES";

                idSubset_gMaestraVSeSupplier = subSetBAL.Save(subSetInfo);
            }
            else
            {
                idSubset_gMaestraVSeSupplier = subSetInfo.Id;
            }

            /*Creamos el Procedimiento*/

            string procedureName = "process_gMaestraVSeSupplier";
            CLS_ProceduresDbBAL oProceduresDbBAL = new CLS_ProceduresDbBAL();
            CLS_ProceduresDbInfo entityProceduresDbInfo = oProceduresDbBAL.GetEntityObjectsByName(procedureName);

            //Agregar Parametros
            CLS_ProgramParametersBAL oProgramParamBAL = new CLS_ProgramParametersBAL();
            List<CLS_ProgramParametersInfo> entityProgramParametersInfo = new List<CLS_ProgramParametersInfo>();

            if (entityProceduresDbInfo == null)
            {
                // The procedure body reads the ESUPPLIER block key and runs the same
                // missing-suppliers query as a dynamic cursor. For each row, in its own
                // transaction, it takes the current folio from DBCONF_BLOQ as NUM_DOC, inserts the
                // supplier with the razón social also used as nombre comercial, and advances the
                // folio. A failing row is rolled back and the loop continues. Quotes in the RFC
                // are doubled, while quotes in other fields become spaces, so O'Brien is stored as
                // O Brien. With FOL_ACT '57', the row gets NUM_DOC 57 and the folio becomes 58.
                string myQuery = "/* OBTENEMOS EL CONTADOR MAXIMO DE ESUPPLIER */ DECLARE @CVE_BLOQ VARCHAR(10); SET @CVE_BLOQ = (SELECT CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ = 'ESUPPLIER'); "
                + "/* DECLARACION DE VARIABLES PARA USARLAS MAS ADELANTE */ DECLARE @RFC VARCHAR(20), @RAZONSOCIAL NVARCHAR(300), @CALLE NVARCHAR(500), @COLONIA NVARCHAR(300), @NOEXTERIOR NVARCHAR(300), "
                + "@MUNICIPIO NVARCHAR(300), @CODIGOPOSTAL VARCHAR(100), @ESTADO NVARCHAR(300), @PAIS NVARCHAR(300), @NUM_DOC VARCHAR(10), @SQLQUERY NVARCHAR(MAX),@SQLQUERY_SUPPLIER NVARCHAR(MAX); "
                + "/* CREAMOS Y EJECUTAMOS UN QUERY DINAMICO CON LOS NOMBRES DE TABLAS ENCONTRADOS ANTERIORMENTE */ SET @SQLQUERY = 'DECLARE ESUPPLIER_MISSING CURSOR FOR SELECT DISTINCT(GM.RFCEMISORSAT) RFCGMAESTRA, MAX(ISNULL(GM.RAZONSOCIALEMISORSAT, '''')) RAZONSOCIALEMISORSAT, "
                + "MAX(ISNULL(GCOMP.EMISORCALLESAT, '''')) EMISORCALLESAT, MAX(ISNULL(GCOMP.EMISORCOLONIASAT, '''')) EMISORCOLONIASAT, MAX(ISNULL(GCOMP.EMISORNOEXTERIORSAT, '''')) EMISORNOEXTERIORSAT, "
                + "MAX(ISNULL(GCOMP.EMISORMUNICIPIOSAT, '''')) EMISORMUNICIPIOSAT, MAX(ISNULL(GCOMP.RECEPTORCODIGOPOSTALSAT, '''')) RECEPTORCODIGOPOSTALSAT, MAX(ISNULL(GCOMP.EMISORESTADOSAT, '''')) EMISORESTADOSAT, "
                + "MAX(ISNULL(GCOMP.EMISORPAISSAT, '''')) EMISORPAISSAT FROM GMAESTRASAT GM INNER JOIN " + tablaComprobante + " GCOMP ON (GCOMP.IDGMAESTRASAT = GM.NUM_DOC) LEFT JOIN "
                + tablaSupplier + " ES ON (ES.RFC = GM.RFCEMISORSAT) AND ES.NUM_DOC > 0 WHERE GM.ORIGENSAT = ''PROVEEDORES'' AND ES.RFC IS NULL AND GM.NUM_DOC > 0 GROUP BY GM.RFCEMISORSAT;'; EXEC SP_EXECUTESQL @SQLQUERY; "
                + "/* INICIAMOS EL CURSOR*/ OPEN ESUPPLIER_MISSING; FETCH NEXT FROM ESUPPLIER_MISSING INTO @RFC, @RAZONSOCIAL, @CALLE, @COLONIA, @NOEXTERIOR, @MUNICIPIO, @CODIGOPOSTAL, @ESTADO, @PAIS; WHILE @@FETCH_STATUS = 0 BEGIN BEGIN TRY "
                + "BEGIN TRANSACTION; /* OBTENEMOS EL MAX DE NUM_DOC*/ SET @NUM_DOC = (SELECT FOL_ACT FROM DBCONF_BLOQ WHERE DES_BLOQ = 'ESUPPLIER' AND ESTATUS = 'A'); /* INSERTAMOS EN ESUPPLIER */ "
                + "SET @SQLQUERY_SUPPLIER = 'INSERT INTO " + tablaSupplier + " (CVE_BLOQ, NUM_DOC, USUARIO, RFC, NOMBRECOMERCIAL, RAZONSOCIAL, CALLE, COLONIA, NOEXTERIOR, MUNICIPIO, CODIGOPOSTAL, ESTADO, PAIS) "
                + "VALUES (' + @CVE_BLOQ + ', ' + @NUM_DOC + ', ''SISTEMA'', ''' + REPLACE(@RFC,'''','''''') + ''', ''' + REPLACE(@RAZONSOCIAL,'''',' ') + ''', ''' + REPLACE(@RAZONSOCIAL,'''',' ') + ''', ''' + REPLACE(@CALLE,'''',' ') + ''', ''' + REPLACE(@COLONIA,'''',' ') + ''', ''' + REPLACE(@NOEXTERIOR,'''',' ') + ''', ''' + REPLACE(@MUNICIPIO,'''',' ') + ''', ''' + REPLACE(@CODIGOPOSTAL,'''',' ') + ''', ''' + REPLACE(@ESTADO,'''',' ') + ''', ''' + REPLACE(@PAIS,'''',' ') + ''');'; EXEC SP_EXECUTESQL @SQLQUERY_SUPPLIER; "
                + "/* ACTUALIZAMOS DBCONF_BLOQ */ UPDATE DBCONF_BLOQ SET FOL_ACT = @NUM_DOC + 1 WHERE DES_BLOQ = 'ESUPPLIER' AND ESTATUS = 'A'; COMMIT TRANSACTION; END TRY BEGIN CATCH ROLLBACK TRANSACTION; END CATCH FETCH NEXT FROM ESUPPLIER_MISSING "
                + "INTO @RFC, @RAZONSOCIAL, @CALLE, @COLONIA, @NOEXTERIOR, @MUNICIPIO, @CODIGOPOSTAL, @ESTADO, @PAIS; END; CLOSE ESUPPLIER_MISSING; DEALLOCATE ESUPPLIER_MISSING; SET @RESULT = 'FINALIZADO';";

                entityProceduresDbInfo = new CLS_ProceduresDbInfo();
                entityProceduresDbInfo.Code = "gMaestraVSeSupplier";
                entityProceduresDbInfo.Description = "Inserta en el Book eSupplier, proveedores faltantes que se encuentren en gMaestraSAT.";
                entityProceduresDbInfo.Name = procedureName;
                entityProceduresDbInfo.StoredProcedure = myQuery;

                // The @RESULT output parameter is registered only when the procedure was just
                // created; the saved procedure is then reloaded and passed to
                // UpdateBaseStoredProcedure.
                idProcedimiento_gMaestraVSeSupplier = oProceduresDbBAL.Save(entityProceduresDbInfo);

                if (idProcedimiento_gMaestraVSeSupplier > 0)
                {
                    int paramId = 0;
                    // Output text parameter with default INICIARPROCESO; the procedure body sets
                    // it to FINALIZADO at the end.
                    paramId = oProgramParamBAL.Save(new CLS_ProgramParametersInfo
                    {
                        ProcedureId = idProcedimiento_gMaestraVSeSupplier,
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

                    entityProceduresDbInfo = oProceduresDbBAL.GetEntityObjects(idProcedimiento_gMaestraVSeSupplier);
                    entityProgramParametersInfo = oProgramParamBAL.GetEntityObjectsList(paramId);
                    oProceduresDbBAL.UpdateBaseStoredProcedure(entityProceduresDbInfo);
                }
            }
            else
            {
                idProcedimiento_gMaestraVSeSupplier = entityProceduresDbInfo.Id;
            }

            /*Boton para el subSet*/
            string programName = CLS_ButtonInfo.eProgramName.PCON235.ToString();
            string programsectionName = CLS_ButtonInfo.eSectionProgramName.Proveedor.ToString();
            string promp = "Actualizar Proveedores";
            CLS_Button cLS_Button = new CLS_Button();
            CLS_ButtonInfo oButtonInfo = cLS_Button.GetEntityObject(programName, programsectionName, promp);

            if (oButtonInfo == null)
            {
                oButtonInfo = new CLS_ButtonInfo();
                oButtonInfo.ProgramName = programName;
                oButtonInfo.ProgramSectionName = programsectionName;
                oButtonInfo.Prompt = promp;
                oButtonInfo.Description = "Proceso para sincronizar los proveedores de gMaestraSAT con el Book eSupplier";
                oButtonInfo.ProcessType = eType.PROCEDIMIENTO;
                oButtonInfo.ConsoftOptionType = CLS_OptionTypeInfo.eConsoftElement.PROCEDIMIENTO;
                oButtonInfo.UpdateAfterExecution = true;
                oButtonInfo.Enabled = true;
                // OptionTypeId stores the procedure id as text, and IdConfiguracion ties the
                // button to the subset.
                oButtonInfo.OptionTypeId = idProcedimiento_gMaestraVSeSupplier.ToString();
                oButtonInfo.IdConfiguracion = idSubset_gMaestraVSeSupplier;
                oButtonInfo.Id = cLS_Button.Save(oButtonInfo);
            }
        }
    }
}
