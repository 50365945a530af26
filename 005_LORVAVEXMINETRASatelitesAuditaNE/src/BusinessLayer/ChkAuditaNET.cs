/*
 * Installs and upgrades the AuditaNET module: ChkAuditaNET overrides CLS_AssemblyStructure to
 * report the module's name, description, icon and the full list of book structures, and
 * ExecuteAssemblyBookStructure runs the verification pass. That pass opens one CLS_CHKConnections
 * unit and publishes it on SqlHelper. It then calls the private steps in a fixed order: required
 * columns, the base book check, default data, reports, subsets, integrators, stored procedures,
 * indexes, menu, ribbon, permissions and the task list. It commits at the end, or rolls back and
 * rethrows on the first failure. The menu, task list, report, subset, procedure and button helpers
 * written here look up existing records first and create only what is missing. A DevExpress wait
 * form shows progress while saveLog appends each step to a daily text file.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Text;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.ToolsLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.CORE;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.Clases;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.GLOBAL;
using GuardataCore.BusinessLayer;
using LORVAVEX.EVRERA.Forms;
using CFDlib.Cfdv33;
using System.Threading;
using System.Windows.Forms;
using Microsoft.Win32;
using System.Security.Cryptography;
using System.IO;
using CFDlib.Cfdv40;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Apart from simple resource getters, the installation logic lives in GetDefaultBookStruct and
    /// ExecuteAssemblyBookStructure. The public CreateMenuItem and CreateMenuOption overloads are
    /// the only members here besides the overrides and saveLog that other classes can call.
    /// </summary>
    public class ChkAuditaNET : CLS_AssemblyStructure
    {
        /// <summary>
        /// Program code passed to every GetBookStructure-style call, every menu item and option,
        /// and every ribbon page and group created here. It is distinct from GetAssemblyName, which
        /// returns a resource string instead.
        /// </summary>
        public const string m_AssemblyName = "AuditaNET";
        const string m_AssemblyDescription = "";
        /// <summary>
        /// Executable named by most EXE menu options and by the fixed task-list item in
        /// CreateOrUpdateInitialTaskList. A few options name Guardata.exe literally instead of
        /// using this constant.
        /// </summary>
        const string m_DefaultGuardataExe = "AuditaNET.exe";
        const string m_DefaultIntegradorCode = "eIntegradorTrabajadores";

        public ChkAuditaNET()
        {

        }
        /// <summary>
        /// Returns the ProgramName resource rather than m_AssemblyName, and FixIEBrowserEmulator
        /// builds its registry value name from this result, so changing the resource changes which
        /// executable name gets the browser-emulation entry.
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

        public override string GetAssemblyUrl()
        {
            return "www.auditanet.example";
        }

        /// <summary>
        /// Builds the list in a fixed order, one entry per builder call, each built with
        /// m_AssemblyName; most SAT-suffixed books are immediately followed by the matching class
        /// from the Guardata.Core namespace. An INFO log line precedes most additions, so after a
        /// failure the last INFO entry in the log names the step that was running. Additions before
        /// the first try block propagate their exceptions without any ERROR entry.
        /// </summary>
        public override List<CLS_BookStructure> GetDefaultBookStruct()
        {
            List<CLS_BookStructure> defStruct = new List<CLS_BookStructure>();

            saveLog("tabla comprobantes", "INFO");
            CLS_gComproanteSAT_BAL gComproanteSAT = new CLS_gComproanteSAT_BAL();
            defStruct.Add(gComproanteSAT.GetBookStructure(m_AssemblyName));
            saveLog("Tabla comprobantes de guardata", "INFO");
            CLS_gComprobanteBAL gComprobanteGuardata = new CLS_gComprobanteBAL();
            defStruct.Add(gComprobanteGuardata.GetBookStructure(m_AssemblyName));
            saveLog("Tabla de bitacora", "INFO");
            CLS_Bitacora_BAL oBitacoraSAT = new CLS_Bitacora_BAL();
            defStruct.Add(oBitacoraSAT.GetBookStructure(m_AssemblyName));
            saveLog("Tabla de bitacora de Guardata", "INFO");
            CLS_BitacoraBAL oBitacoraGuardata = new CLS_BitacoraBAL();
            defStruct.Add(oBitacoraGuardata.GetBookStructure(m_AssemblyName));
            saveLog("Tabla maestra", "INFO");
            CLS_gMaestraSAT_BAL gMaestraSAT = new CLS_gMaestraSAT_BAL();
            defStruct.Add(gMaestraSAT.GetBookStructure(m_AssemblyName));
            saveLog("Tabla maestra de Guardata", "INFO");
            CLS_gMaestraBAL gMaestraGuardata = new CLS_gMaestraBAL();
            defStruct.Add(gMaestraGuardata.GetBookStructure(m_AssemblyName));
            saveLog("Tabla de compañia", "INFO");
            saveLog("Tabla de compañia", "INFO");
            CLS_CompaniaBAL companyInfo = new CLS_CompaniaBAL();
            saveLog("Tabla de compañia", "INFO");
            // Several BALs expose differently named builders, such as GetCompanyInfoBookStructure,
            // GetEmployeeBookStructure, GetSucursalesBookStructure and GetSeriesBookStructure, but
            // every result goes into the same list.
            defStruct.Add(companyInfo.GetCompanyInfoBookStructure(m_AssemblyName));
            saveLog("Tabla de recibos", "INFO");
            CLS_ReciboSAT_BAL reciboSAT = new CLS_ReciboSAT_BAL();
            defStruct.Add(reciboSAT.GetBookStructure(m_AssemblyName));
            saveLog("Tabla de recibos guardata", "INFO");
            CLS_ReciboBAL reciboGuardata = new CLS_ReciboBAL();
            defStruct.Add(reciboGuardata.GetBookStructure(m_AssemblyName));
            saveLog("Tabla tipos de comprobante", "INFO");
            CLS_gTipoComprobante tipoComprobanteGuardata = new CLS_gTipoComprobante();
            defStruct.Add(tipoComprobanteGuardata.GetBookStructure(m_AssemblyName));
            saveLog("Tabla de origen", "INFO");
            CLS_gOrigen origenGuardata = new CLS_gOrigen();
            defStruct.Add(origenGuardata.GetBookStructure(m_AssemblyName));
            
            saveLog("Tabla de configuración General", "INFO");
            CLS_GeneralConfig_BAL oGeneralConfigBAL = new CLS_GeneralConfig_BAL();
            defStruct.Add(oGeneralConfigBAL.GetBookStructure(m_AssemblyName));
            saveLog("Tabla de agrupaciones", "INFO");
            CLS_AgrupacionesSAT_BAL oAgrupacionBAL = new CLS_AgrupacionesSAT_BAL();
            defStruct.Add(oAgrupacionBAL.GetBookStructure(m_AssemblyName));
            saveLog("Tabla de agrupaciones Guardata", "INFO");
            CLS_AgrupacionesBAL agrupacionBALGuardata = new CLS_AgrupacionesBAL();
            defStruct.Add(agrupacionBALGuardata.GetBookStructure(m_AssemblyName));
            //USADO PARA COMPROBANTES
            saveLog("Tabla grupos comprobantes", "INFO");
            CLS_GruposComprobantesSAT_BAL oGruposComprobantesSATBAL = new CLS_GruposComprobantesSAT_BAL();
            defStruct.Add(oGruposComprobantesSATBAL.GetBookStructure(m_AssemblyName));
            saveLog("Tabla de grupos comprobantes Guardata", "INFO");
            CLS_GruposComprobantesBAL oGrupoComprobantesBALGuardata = new CLS_GruposComprobantesBAL();
            defStruct.Add(oGrupoComprobantesBALGuardata.GetBookStructure(m_AssemblyName));
            //USADO PARA NOMINAS
            saveLog("GrupoNombre", "INFO");
            CLS_GruposNombresSAT_BAL oGruposNombresSATBAL = new CLS_GruposNombresSAT_BAL();
            defStruct.Add(oGruposNombresSATBAL.GetBookStructure(m_AssemblyName));
            saveLog("GrupoNombre Guardata", "INFO");
            CLS_GruposNombresBAL oGrupoNombresBALGuardata = new CLS_GruposNombresBAL();
            defStruct.Add(oGrupoNombresBALGuardata.GetBookStructure(m_AssemblyName));
            saveLog("/eEmployee", "INFO");
            CLS_EmployeeBAL EmployeeBALGuardata = new CLS_EmployeeBAL();
            // The employee book comes from the shared CoreFoundation CLS_EmployeeBAL rather than a
            // SAT-specific class, and its log line is the literal "/eEmployee".
            defStruct.Add(EmployeeBALGuardata.GetEmployeeBookStructure(m_AssemblyName));
            saveLog("Productos de trabajador", "INFO");
            CLS_ProductTrabajadorBAL oClsProductTrabajadorBALSAT = new CLS_ProductTrabajadorBAL();
            defStruct.Add(oClsProductTrabajadorBALSAT.GetBookStructure(m_AssemblyName));
            saveLog("Tabla de registro de descargas", "INFO");
            CLS_RegistroComprobantesDescargados_BAL oRegistroComprobantesDescargados_BAL = new CLS_RegistroComprobantesDescargados_BAL();
            defStruct.Add(oRegistroComprobantesDescargados_BAL.GetBookStructure(m_AssemblyName));

            //USADO PARA COMPLEMENTOS
            saveLog("Tabla de Impuestos Trasladados", "INFO");
            CLS_ImpuestosTrasladosBAL oTrasladosBAL = new CLS_ImpuestosTrasladosBAL();
            defStruct.Add(oTrasladosBAL.GetBookStructure(m_AssemblyName));
            saveLog("Tabla de Impuestos Retenciones", "INFO");
            CLS_ImpuestosRetencionesBAL oRetencionBAL = new CLS_ImpuestosRetencionesBAL();
            defStruct.Add(oRetencionBAL.GetBookStructure(m_AssemblyName));

            //USADO PARA SUCURSALES
            CLS_SucursalBAL SucursalBALSAT = new CLS_SucursalBAL();
            // Added with no log line of its own, so if this builder throws, the last INFO entry in
            // the log reads "Tabla de Impuestos Retenciones" and points at the previous step.
            defStruct.Add(SucursalBALSAT.GetSucursalesBookStructure(m_AssemblyName));

            //USADO PARA SERIES
            saveLog("SerieBAL", "INFO");
            CLS_SerieBAL SerieBALSAT = new CLS_SerieBAL();
            defStruct.Add(SerieBALSAT.GetSeriesBookStructure(m_AssemblyName));

            //USADO PARA SERIES POR USUARIO
            saveLog("UserSerieBAL", "INFO");
            // The per-user series and branch books come from the Restricciones namespace,
            // qualified here because the plain class names are not imported.
            Restricciones.CLS_UserSerieBAL UserSerieBALSAT = new Restricciones.CLS_UserSerieBAL();
            defStruct.Add(UserSerieBALSAT.GetBookStructure(m_AssemblyName));

            //USADO PARA SUCURSALES POR USUARIO
            saveLog("UserSucursalBAL", "INFO");
            Restricciones.CLS_UserSucursalBAL UserSucursalBALSAT = new Restricciones.CLS_UserSucursalBAL();
            defStruct.Add(UserSucursalBALSAT.GetBookStructure(m_AssemblyName));

            //USADO PARA FIELS
            saveLog("FielBAL", "INFO");
            CLS_FielTemporal_BAL FielTemporalBALSAT = new CLS_FielTemporal_BAL();
            defStruct.Add(FielTemporalBALSAT.GetBookStructure(m_AssemblyName));

            saveLog("gPagosBAL", "INFO");
            // One BAL contributes seven book structures, GetBookStructure through
            // GetBookStructure7, appended back to back. Adding or removing one shifts the position
            // of every later entry in the returned list.
            CLS_ComplementosPagosSATBAL pagosBAL = new CLS_ComplementosPagosSATBAL();
            defStruct.Add(pagosBAL.GetBookStructure(m_AssemblyName));
            defStruct.Add(pagosBAL.GetBookStructure2(m_AssemblyName));
            defStruct.Add(pagosBAL.GetBookStructure3(m_AssemblyName));
            defStruct.Add(pagosBAL.GetBookStructure4(m_AssemblyName));
            defStruct.Add(pagosBAL.GetBookStructure5(m_AssemblyName));
            defStruct.Add(pagosBAL.GetBookStructure6(m_AssemblyName));
            defStruct.Add(pagosBAL.GetBookStructure7(m_AssemblyName));
            saveLog("ResultSATProcess", "INFO");
            CLS_ResultSATProcess_BAL oResultSATProcessBAL = new CLS_ResultSATProcess_BAL();
            defStruct.Add(oResultSATProcessBAL.GetBookStructure(m_AssemblyName));
            saveLog("QRCodeBAL", "INFO");
            CLS_QRCodeBAL oQRCodeBAL = new CLS_QRCodeBAL();
            defStruct.Add(oQRCodeBAL.GetBookStructure(m_AssemblyName));
            saveLog("Complemento ComercioExterior", "INFO");
            // The foreign-trade complement contributes three consecutive structures from one
            // instance, in the same pattern as the payments BAL above.
            BusinessLayer.Complementos.ComercioExterior.CLS_ComercioExteriorSAT_BAL oComplementoComercioExteriorBAL = new BusinessLayer.Complementos.ComercioExterior.CLS_ComercioExteriorSAT_BAL();
            defStruct.Add(oComplementoComercioExteriorBAL.GetBookStructure(m_AssemblyName));
            defStruct.Add(oComplementoComercioExteriorBAL.GetBookStructure2(m_AssemblyName));
            defStruct.Add(oComplementoComercioExteriorBAL.GetBookStructure3(m_AssemblyName));
            saveLog("Articulo69BAL", "INFO");
            CLS_Articulo69BAL oClsArticulo69BAL = new CLS_Articulo69BAL();
            defStruct.Add(oClsArticulo69BAL.GetBookStructure(m_AssemblyName));

            // Any exception in this block is logged once with the fixed marker "Articulo69B_BAL"
            // and level ERROR, whichever step actually failed. It is then rethrown by the bare
            // throw, which keeps the original stack. The INFO entry just before the ERROR line
            // identifies the real failing step.
            try
            {
                saveLog("Articulo69B_BAL", "INFO");
                CLS_Articulo69B_BAL oClsArticulo69B_BAL = new CLS_Articulo69B_BAL();
                // ActualizacionNuevosEstatus is called for its own effect before this class's book
                // structure is requested, so building this list does more than describe
                // structures.
                oClsArticulo69B_BAL.ActualizacionNuevosEstatus();
                defStruct.Add(oClsArticulo69B_BAL.GetBookStructure(m_AssemblyName));
                saveLog("EstatusInvBA", "INFO");
                CLS_EstatusInvestigacionBAL oClsEstatusInvestigacionBAL = new CLS_EstatusInvestigacionBAL();
                defStruct.Add(oClsEstatusInvestigacionBAL.GetBookStructure(m_AssemblyName));
                saveLog("HistorialVerf", "INFO");
                CLS_HistorialVerificacionArticulo69BAL oClsHistorialVerificacionArticulo69BAL = new CLS_HistorialVerificacionArticulo69BAL();
                defStruct.Add(oClsHistorialVerificacionArticulo69BAL.GetBookStructure(m_AssemblyName));
                saveLog("HistorialEstatus", "INFO");
                CLS_HistorialEstatusInvestigacionArticulo69BAL oClsHistorialEstatusInvestigacionArticulo69BAL = new CLS_HistorialEstatusInvestigacionArticulo69BAL();
                defStruct.Add(oClsHistorialEstatusInvestigacionArticulo69BAL.GetBookStructure(m_AssemblyName));
                saveLog("WSSolicitud", "INFO");
                CLS_Solicitud_BAL oClsSolicitudSAT_BAL = new CLS_Solicitud_BAL();
                defStruct.Add(oClsSolicitudSAT_BAL.GetBookStructure(m_AssemblyName));
                saveLog("WSVerificacion", "INFO");
                CLS_Verificacion_BAL oClsVerificacionSAT_BAL = new CLS_Verificacion_BAL();
                defStruct.Add(oClsVerificacionSAT_BAL.GetBookStructure(m_AssemblyName));
                saveLog("WSDescarga", "INFO");
                CLS_Descarga_BAL oClsDescargaSAT_BAL = new CLS_Descarga_BAL();
                defStruct.Add(oClsDescargaSAT_BAL.GetBookStructure(m_AssemblyName));
                saveLog("CFDIDiarioBAL", "INFO");
                CLS_SatCfdiDiario_BAL oClsSatCfdiDiarioSAT_BAL = new CLS_SatCfdiDiario_BAL();
                defStruct.Add(oClsSatCfdiDiarioSAT_BAL.GetBookStructure(m_AssemblyName));

                //ERP
                saveLog("ConfigERPBAL", "INFO");
                CLS_ConfigERP_BAL oConfigERPBAL = new CLS_ConfigERP_BAL();
                defStruct.Add(oConfigERPBAL.GetBookStructure(m_AssemblyName));
                // Added without its own log line, so a failure here is logged under the preceding
                // "ConfigERPBAL" entry.
                CLS_PagosERP_BAL oPagosERPBAL = new CLS_PagosERP_BAL();
                defStruct.Add(oPagosERPBAL.GetBookStructure(m_AssemblyName));

                saveLog("SupplierERPBAL", "INFO");
                CLS_SupplierERP_BAL oProveedoresERPBAL = new CLS_SupplierERP_BAL();
                defStruct.Add(oProveedoresERPBAL.GetBookStructure(m_AssemblyName));

                saveLog("DigitalizadorBAL", "INFO");
                // The digitizer BAL is qualified with the Articulo69.Digitalizador namespace; the
                // observations BAL below uses the Guardata.Core.BusinessLayer prefix for the same
                // reason.
                Articulo69.Digitalizador.CLS_Digitalizador_BAL oDigitalizador_BAL = new Articulo69.Digitalizador.CLS_Digitalizador_BAL();
                defStruct.Add(oDigitalizador_BAL.GetBookStructure(m_AssemblyName));

                saveLog("gMaestraObservacionesBal", "INFO");
                Guardata.Core.BusinessLayer.CLS_gMaestraObservaciones_BAL oMaestraObservacionesBAL = new Guardata.Core.BusinessLayer.CLS_gMaestraObservaciones_BAL();
                defStruct.Add(oMaestraObservacionesBAL.GetBookStructure(m_AssemblyName));

                saveLog("conf_SP", "INFO");
                CLS_Conf_Import_SPBAL oCLS_Conf_SP = new CLS_Conf_Import_SPBAL();
                defStruct.Add(oCLS_Conf_SP.GetBookStructure(m_AssemblyName));

                saveLog("PagoConciliadoBAL", "INFO");
                ERP.CLS_PagoConciliado_BAL oCLS_PagoConciliado_BAL = new ERP.CLS_PagoConciliado_BAL();
                defStruct.Add(oCLS_PagoConciliado_BAL.GetBookStructure(m_AssemblyName));

                saveLog("AudExclusionesREPBAL", "INFO");
                CLS_ExclusionesREP_BAL oClsAudExclusionesREPBAL = new CLS_ExclusionesREP_BAL();
                defStruct.Add(oClsAudExclusionesREPBAL.GetBookStructure(m_AssemblyName));
            }
            catch (Exception)
            {
                // Only the fixed marker is written, not the exception text. The details travel
                // with the rethrown exception to the caller.
                saveLog("Articulo69B_BAL", "ERROR");
                throw;
            }
            // The second block follows the same pattern as the first, with marker
            // "AudProveedoresFactorajeERPBAL". Its level text is "Error", so a search of the log
            // for "ERROR" that is case-sensitive finds only the first block's failures.
            try
            {
                saveLog("AudProveedoresFactorajeERPBAL", "INFO");
                CLS_ProveedoresFactorajeERP_BAL oClsAudProveedoresFacterajeERPBAL = new CLS_ProveedoresFactorajeERP_BAL();
                defStruct.Add(oClsAudProveedoresFacterajeERPBAL.GetBookStructure(m_AssemblyName));

                // CONTABILIDAD ELECTRONICA.
                saveLog("BalanzaComprobacionBAL", "INFO");
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ContabilidadElectronica.CLS_BalanzaComprobacion_BAL oCLS_BalanzaComprobacion_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ContabilidadElectronica.CLS_BalanzaComprobacion_BAL();
                defStruct.Add(oCLS_BalanzaComprobacion_BAL.GetBookStructure(m_AssemblyName));
                saveLog("Book de Catalogo de Cuentas SAT", "INFO");
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ContabilidadElectronica.CLS_CatalogoCuenta_BAL oClsCatalogoCuentaBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ContabilidadElectronica.CLS_CatalogoCuenta_BAL();
                defStruct.Add(oClsCatalogoCuentaBAL.GetBookStructure(m_AssemblyName));

                saveLog("conciliacionManualREPBAL", "INFO");
                CLS_ConciliacionManualREP_BAL oPagosConciliadosManuales = new CLS_ConciliacionManualREP_BAL();
                defStruct.Add(oPagosConciliadosManuales.GetBookStructure(m_AssemblyName));

                //CALCULO DIESEL.
                saveLog("ClavesDieselBAL", "INFO");
                CalculoDiesel.CLS_ClavesDiesel_BAL clsClavesDieselBal = new CalculoDiesel.CLS_ClavesDiesel_BAL();
                defStruct.Add(clsClavesDieselBal.GetBookStructure(m_AssemblyName));
                saveLog("Book de cuota anual diesel", "INFO");
                CalculoDiesel.CLS_CuotaAnualDiesel_BAL clsCuotaAnualDieselBal = new CalculoDiesel.CLS_CuotaAnualDiesel_BAL();
                defStruct.Add(clsCuotaAnualDieselBal.GetBookStructure(m_AssemblyName));
                saveLog("Book de cuota diesel", "INFO");
                CalculoDiesel.CLS_CuotaDiesel_BAL clsCuotaDieselBal = new CalculoDiesel.CLS_CuotaDiesel_BAL();
                defStruct.Add(clsCuotaDieselBal.GetBookStructure(m_AssemblyName));
                saveLog("Book de forma de pago diesel", "INFO");
                CalculoDiesel.CLS_FormaDePagoDiesel_BAL clsFormaDePagoDiesel = new CalculoDiesel.CLS_FormaDePagoDiesel_BAL();
                defStruct.Add(clsFormaDePagoDiesel.GetBookStructure(m_AssemblyName));

                saveLog("AddendaNumOrdenBAL", "INFO");
                CLS_AddendaNumOrden_BAL AddendaNumOrdenSAT = new CLS_AddendaNumOrden_BAL();
                defStruct.Add(AddendaNumOrdenSAT.GetBookStructure(m_AssemblyName));

                #region CONTROL DE COMBUSTIBLE.

                saveLog("ValesDeDespensaBAL", "INFO");
                CLS_ValesDeDespensa_BAL oClsValesDespensaSATBAL = new CLS_ValesDeDespensa_BAL();
                defStruct.Add(oClsValesDespensaSATBAL.GetBookStructure(m_AssemblyName));

                saveLog("EstadoDeCuentaCombustibleBAL", "INFO");
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BussinesLayer.CLS_EstadoDeCuentaCombustibleBAL oClsEstadoCuentaCombustibleSATBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BussinesLayer.CLS_EstadoDeCuentaCombustibleBAL();
                defStruct.Add(oClsEstadoCuentaCombustibleSATBAL.GetBookStructure(m_AssemblyName));

                #endregion

                saveLog("CLS_ACuentaTerceros_BAL", "INFO");
                // From here on most entries are built inline with a fresh instance whose result is
                // added directly, without keeping a local.
                defStruct.Add(new CLS_ACuentaTerceros_BAL().GetBookStructure(m_AssemblyName));

                //CSV CFDI 33
                saveLog(" CLS_FieldsImport_BAL", "INFO");
                defStruct.Add(new SATProcess.CLS_FieldsImport_BAL().GetBookStructure(m_AssemblyName));
                saveLog("CLS_TipoRelacionCFDI_BAL", "INFO");
                defStruct.Add(new CLS_TipoRelacionCFDI_BAL().GetBookStructure(m_AssemblyName));
                saveLog("CLS_UUIDRelacionadoCFDI_BA", "INFO");
                defStruct.Add(new CLS_UUIDRelacionadoCFDI_BAL().GetBookStructure(m_AssemblyName));
                saveLog("CLS_FailsImport_BAL()", "INFO");

                defStruct.Add(new SATProcess.CLS_FailsImport_BAL("").GetBookStructure(m_AssemblyName));
                //impuestos locales
                Complementos.ImpLocal.CLS_ImpuestosLocalesBAL ImpuestosLocalesBAL = new Complementos.ImpLocal.CLS_ImpuestosLocalesBAL();
                saveLog("CLS_ImpuestosLocalesBAL()", "INFO");
                defStruct.Add(ImpuestosLocalesBAL.GetBookStructure(m_AssemblyName));
                Complementos.ImpLocal.CLS_RetencionesLocalesBAL RetencionesLocalesBAL = new Complementos.ImpLocal.CLS_RetencionesLocalesBAL();
                saveLog("CLS_RetencionesLocalesBAL()", "INFO");
                defStruct.Add(RetencionesLocalesBAL.GetBookStructure(m_AssemblyName));
                Complementos.ImpLocal.CLS_TrasladosLocalesBAL TrasladosLocalesBAL = new Complementos.ImpLocal.CLS_TrasladosLocalesBAL();
                saveLog("CLS_TrasladosLocalesBAL()", "INFO");
                defStruct.Add(TrasladosLocalesBAL.GetBookStructure(m_AssemblyName));

            }
            catch (Exception)
            {
                saveLog("AudProveedoresFactorajeERPBAL", "Error");
                throw;
            }
            // Reached only when every addition succeeded. An exception anywhere leaves the caller
            // with no list at all rather than a partial one.
            return defStruct;
        }

        /// <summary>
        /// Runs the whole installation inside one CLS_CHKConnections unit. CloseWithCommit is
        /// reached only if every step returns normally, and the first exception from any step goes
        /// to the catch, which closes the splash, rolls back and rethrows. The value returned is
        /// the base class's result; later steps only affect the outcome by throwing. Many steps
        /// depend on earlier ones, so keep their order when inserting new ones.
        /// </summary>
        public override int ExecuteAssemblyBookStructure()
        {
            CLS_CHKConnections TheCHKConnections = new CLS_CHKConnections();
            int Result = 0;

            try
            {
                // Opened before anything else so that every later step, including the base book
                // check, runs while the connections and transactions are active.
                TheCHKConnections.StartConnectionsAndTransactions();

                bool justCheck = false;
                if (justCheck == false)
                {
                    // Published on the static SqlHelper.CHKConnections. The catch tests this
                    // property, not the local, when deciding whether to roll back. If
                    // StartConnectionsAndTransactions throws before this assignment, the rollback
                    // is skipped unless the property was already set.
                    SqlHelper.CHKConnections = TheCHKConnections;

                    // The splash gets a new, never-shown Form as its parent, fades in and out, and
                    // the final false stops an already-open wait form from raising an exception.
                    // CreaIndicesATablas repeats this same call later on.
                    SplashScreenManager.ShowForm(new System.Windows.Forms.Form(), typeof(WaitForm1), true, true, false);
                    SplashScreenManager.Default.SetWaitFormDescription("Verificando estructuras...");

                    saveLog("Book  Columnas que deben existir en minetra", "INFO");
                    // Must run before the base verification: it adds the BackupFrecuency column to
                    // dbCONFIG99 through the Estuder connection string when the column is missing.
                    RequiredColumns();

                    saveLog("Book Ejecuta la verificación estandar de los books...", "INFO");
                    // The only value this method returns on success. Nothing after this line
                    // changes Result.
                    Result = base.ExecuteAssemblyBookStructure();

                    saveLog("Book QRCODE", "INFO");

                    // Static call placed right after the base check and before any default rows
                    // are written by fillDefaultDataSource.
                    CLS_QRCodeBAL.AlterTableFieldQRCode();

                    saveLog("Book  TEST/Registros Default", "INFO");
                    // Default catalog rows are filled before reports, subsets and integrators are
                    // built, so those later steps run against populated tables.
                    fillDefaultDataSource();

                    saveLog("Book Reportes", "INFO");
                    verifyDefaultReport();

                    saveLog("Book Subconjuntos", "INFO");
                    // Subsets are built before integrators because verifyDefaultIntegrador reads
                    // the "eSubconjuntoEmployee" subset configuration and uses its Id without a
                    // null check.
                    verifyDefaultSubsets();

                    saveLog("Book Integradores", "INFO");
                    verifyDefaultIntegrador();

                    saveLog("Book Procedimientos almacenados", "INFO");
                    verifyDefaultStoredProcedures();

                    saveLog("/Funciones SQL", "INFO");
                    verifyDefaultFunctions();

                    saveLog("Book creaProcedimiento_gMaestraVSeSupplier();", "INFO");
                    // Creates the supplier-gap report, its read-only subset, the stored process
                    // that inserts missing suppliers and the maintenance button that runs it, each
                    // only if absent.
                    creaProcedimiento_gMaestraVSeSupplier();

                    saveLog("Book SATProcesBAL", "INFO");
                    CLS_SATProcess_BAL SATProcNormalBal = new CLS_SATProcess_BAL();
                    // The following alter calls each use a fresh BAL instance; the SAT-suffixed
                    // class and its Guardata.Core counterpart are altered in pairs, maestra first,
                    // then bitacora.
                    SATProcNormalBal.CreateTablesSATProcess();

                    saveLog("Book gMaestraBAAL", "INFO");
                    CLS_gMaestraSAT_BAL gMaestraSATBAL = new CLS_gMaestraSAT_BAL();
                    gMaestraSATBAL.AltergMaestra();

                    saveLog("Book gMaestra", "INFO");
                    CLS_gMaestraBAL gMaestraGuardataBAL = new CLS_gMaestraBAL();
                    gMaestraGuardataBAL.AltergMaestra();

                    saveLog("Book bitacoraBAL", "INFO");
                    CLS_Bitacora_BAL bitacoraSATBAL = new CLS_Bitacora_BAL();
                    bitacoraSATBAL.AltergBitacora();

                    saveLog("Book bitacora", "INFO");
                    CLS_BitacoraBAL bitacoraGuardataBAL = new CLS_BitacoraBAL();
                    bitacoraGuardataBAL.AltergBitacora();

                    // Reopens the wait form if it is no longer visible, then sets the description
                    // only when it is visible, so neither call acts on a closed form.
                    if (!SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.ShowWaitForm();
                    }
                    if (SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.SetWaitFormDescription("Alterando gComprobanteENC...");
                    }
                    saveLog("Book gComprobante", "INFO");
                    CLS_gComproanteSAT_BAL gComprobanteSATBAL = new CLS_gComproanteSAT_BAL();
                    gComprobanteSATBAL.AltergComprobanteENC();

                    saveLog("Book CreaIndicesATablas()", "INFO");
                    // CreaIndicesATablas closes the wait form in its finally block. After it
                    // returns, the IsSplashFormVisible checks below find the form closed and skip
                    // their descriptions unless something reopens it.
                    CreaIndicesATablas();

                    saveLog("Book EstatusInvestigacion", "INFO");
                    CLS_EstatusInvestigacionBAL oClsEstatusInvestigacionBAL = new CLS_EstatusInvestigacionBAL();
                    // Default investigation statuses are installed before their history defaults,
                    // in that order.
                    oClsEstatusInvestigacionBAL.InstallDefaultValues();


                    saveLog("Book HistorialEstatusInvestigacion", "INFO");
                    CLS_HistorialEstatusInvestigacionArticulo69BAL oClsHistorialEstatusInvestigacionArticulo69BAL = new CLS_HistorialEstatusInvestigacionArticulo69BAL();
                    oClsHistorialEstatusInvestigacionArticulo69BAL.InstallDefaultValues();


                    saveLog("Book verifyAuditaNETMenu();", "INFO");
                    if (SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.SetWaitFormDescription("Verificando el menú...");
                    }
                    // Runs after verifyDefaultIntegrador because it reads the
                    // "eIntegradorEmployee" integrador and dereferences its Id when creating the
                    // Trabajadores option.
                    verifyAuditaNETMenu();

                    saveLog("/Book Verificar Ribbon", "INFO");
                    // Runs after the menu because the ribbon groups list menu captions verbatim.
                    verifyAuditaNETRibbon();

                    saveLog("Book Instalar la imagen de fondo...", "INFO");
                    InstallBackgroundImage();

                    saveLog("Book Se instalan los permisivos básicos de Guardata...", "INFO");
                    CLS_PermissionBAL permissionBAL = new CLS_PermissionBAL();
                    permissionBAL.VerifyAuditaNetPermissions();

                    saveLog("Book Registrar para que el explorador emule ie9 por default...", "INFO");
                    // Writes to the current user's registry hive, so it applies only to the
                    // account running this installation.
                    FixIEBrowserEmulator();

                    saveLog("Book VerificacionBAL", "INFO");
                    CLS_Verificacion_BAL verificacionBal = new CLS_Verificacion_BAL();
                    verificacionBal.AlterFieldsBySQL();


                    // Closes the splash before the remaining steps, which run without a progress
                    // form.
                    if (DevExpress.XtraSplashScreen.SplashScreenManager.Default != null)
                    {
                        if (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                        {
                            DevExpress.XtraSplashScreen.SplashScreenManager.CloseForm();
                        }
                    }

                    saveLog("Book SetMenuOptionInClientConfig();", "INFO");
                    // Depends on the LISTA menu option created near the end of
                    // verifyAuditaNETMenu; it points the client configuration at that entry.
                    SetMenuOptionInClientConfig();

                    saveLog("Book ConfigBal", "INFO");
                    CLS_GeneralConfig_BAL configBAL = new CLS_GeneralConfig_BAL();
                    // Sets the resumen-visualization flag to true on every run, overwriting
                    // whatever value was stored before.
                    configBAL.UpdateFieldVisualizarResumen(true);

                    saveLog("Book VerificacionTemplateCorreoart69BAL", "INFO");
                    // TEMPLATE ARTICULO 69
                    CLS_Articulo69BAL oClsArticulo69BAL = new CLS_Articulo69BAL();
                    // Each Articulo69 BAL verifies its mail template and then gets or creates its
                    // template. The same two instances serve both steps.
                    oClsArticulo69BAL.VerifyMailTemplate();
                    saveLog("Book VerificacionTemplateCorreoart69B_BAL", "INFO");
                    CLS_Articulo69B_BAL oClsArticulo69B_BAL = new CLS_Articulo69B_BAL();
                    oClsArticulo69B_BAL.VerifyMailTemplate();

                    saveLog("Book GetOrCreateTemplateArticulo69()", "INFO");
                    oClsArticulo69BAL.GetOrCreateTemplateArticulo69();

                    saveLog("Book GetOrCreateTemplateArticulo69b()", "INFO");
                    oClsArticulo69B_BAL.GetOrCreateTemplateArticulo69B();

                    saveLog("Book ExclusionesREPBAL", "INFO");
                    // The instance is created under one log entry and used under the next, so a
                    // constructor failure is logged as "Book ExclusionesREPBAL".
                    CLS_ExclusionesREP_BAL oClsAudExclusionesREPBAL = new CLS_ExclusionesREP_BAL();

                    saveLog("Book ExclusionesREPBAL.AlterColumns();", "INFO");
                    oClsAudExclusionesREPBAL.AlterColumns();

                    // Five separate instances run the payment-complement column checks, with no
                    // log lines between them. A failure here is reported after the
                    // "ExclusionesREPBAL.AlterColumns();" entry.
                    new CLS_ComplementosPagosSATBAL().AlterTipoFactorANDTasaOCuota();
                    new CLS_ComplementosPagosSATBAL().CheckFieldsPagosPagosSAT();
                    new CLS_ComplementosPagosSATBAL().CheckFieldsDoctoRelacionadoSAT();
                    new CLS_ComplementosPagosSATBAL().CheckFieldsPagosRetencionSAT();
                    new CLS_ComplementosPagosSATBAL().CheckFieldsPagosTrasladoSAT();

                    // Final schema check before the commit; it covers invoice detail, foreign
                    // trade and payment fields.
                    VerifyFields();

                    saveLog("Book CHKConnections.CloseWithCommit();", "INFO");
                    // The commit happens only here. Anything written by the steps above stays
                    // uncommitted until this call.
                    TheCHKConnections.CloseWithCommit();

                    saveLog("Book Result;", "INFO");
                    return Result;
                }
            }
            catch (Exception ex)
            {
                // Default is checked for null first because the failure may have happened before
                // any splash was shown.
                if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                {
                    SplashScreenManager.CloseForm(false);
                }

                if (SqlHelper.CHKConnections != null)
                {
                    saveLog("CHKConnections", "ERROR");
                    // Rolls back through the local instance, which is the same object assigned to
                    // SqlHelper.CHKConnections earlier in this call.
                    TheCHKConnections.CloseWithRollBack();
                }

                // Only the message text survives, prefixed with the method name. The original
                // exception is not attached as the inner exception.
                throw new Exception(String.Format("ExecuteAssemblyBookStructure: {0}", ex.Message));
            }

            return Result;
        }
        /// <summary>
        /// Appends one line "timestamp [type]:message" to a per-user, per-project, per-day file
        /// under a Temp folder relative to the process's current directory. Every exception,
        /// including I/O and null-configuration errors, is swallowed, so logging can never abort
        /// the installation. Only the file state shows whether a write succeeded.
        /// </summary>
        public void saveLog(string Message, string type)
        {
            try
            {
                // Format index 0 is the date but is placed last. For a user "u1" and project "P1"
                // the name becomes "Temp/Log-u1-P1-" followed by the yyyyMMdd date and ".txt". A
                // null Username or ProjectCode formats as empty text.
                String logfilename = String.Format("Temp/Log-{1}-{2}-{0}.txt", DateTime.Now.ToString("yyyyMMdd"), CONFIG.Username, CONFIG.ProjectCode);
                if (!System.IO.Directory.Exists("Temp"))
                    System.IO.Directory.CreateDirectory("Temp");
                if (!System.IO.File.Exists(logfilename))
                    System.IO.File.Create(logfilename).Dispose();

                System.IO.StreamWriter writer = System.IO.File.AppendText(logfilename);

                // DateTime.Now is formatted with the current culture's default pattern, so the
                // timestamp layout varies with machine settings.
                writer.Write(String.Format("{0} [{1}]:{2}", DateTime.Now, type, Message));

                writer.WriteLine();
                writer.Flush();
                writer.Close();
            }
            catch (Exception)
            {

            }
        }

        /// <summary>
        /// Makes the ALTER conditional on a sys.columns lookup, so repeated runs do nothing once
        /// the column exists. The DEFAULT(1) gives existing rows a value, which a NOT NULL column
        /// added to a populated table requires.
        /// </summary>
        private void RequiredColumns()
        {
            try
            {
                String script = "IF NOT EXISTS(SELECT 1 FROM sys.columns WHERE Name = N'BackupFrecuency' AND Object_ID = Object_ID(N'dbCONFIG99')) BEGIN ALTER TABLE[dbCONFIG99] ADD[BackupFrecuency] INT NOT NULL DEFAULT(1) END";
                SqlHelper.ExecuteNonQuery(script, CONFIG.EstuderConnectionString);
            }
            catch (Exception ex)
            {
                // Errors are rewrapped with the method name; only the message is kept.
                throw new Exception(String.Format("RequiredColumns: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Creates or fetches the default subsets for the bitácora, product, worker, employee,
        /// payment, payroll, process-result, factoring and diesel books, in that order.
        /// </summary>
        private void verifyDefaultSubsets()
        {
            CLS_Bitacora_BAL oBitacoraSAT = new CLS_Bitacora_BAL();
            oBitacoraSAT.GetOrCreateBitacoraSubset(0);

            CLS_BitacoraBAL oBitacoraGuardata = new CLS_BitacoraBAL();
            oBitacoraGuardata.GetOrCreateBitacoraSubset(1);


            Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eProductSupplier oProductSupplier = new Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eProductSupplier();
            oProductSupplier.GetOrCreateDefaultSubset();

            Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eProduct oProduct = new Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eProduct();
            oProduct.GetOrCreateDefaultSubset();

            Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eProductTrabajador oProductTrabajador = new Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eProductTrabajador();
            oProductTrabajador.GetOrCreateDefaultSubset();

            Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eTrabajador oTrabajador = new Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eTrabajador();
            oTrabajador.GetOrCreateDefaultSubset();

            CLS_EmployeeBAL oEmployee = new CLS_EmployeeBAL();
            oEmployee.GetOrCreateDefaultSubset();

            Guardata.Core.BusinessLayer.Complementos.CLS_RecepcionPagosBAL BALComplementos = new Guardata.Core.BusinessLayer.Complementos.CLS_RecepcionPagosBAL();
            // Two generic payment subsets are keyed by the literals "Proveedores" and "Clientes".
            // The returned objects are used below without a null check, so a null result throws on
            // the .Id access.
            CLS_SubsetInfo subsetProveedores = BALComplementos.GetOrCreateSubsetGenericPagosProveedoresClientes(1, "Proveedores");
            CLS_SubsetInfo subsetClientes = BALComplementos.GetOrCreateSubsetGenericPagosProveedoresClientes(1, "Clientes");

            BALComplementos.AddBotonesVisualesToSubsetPagosProveedoresClientes(subsetProveedores.Id, 1);
            BALComplementos.AddBotonesVisualesToSubsetPagosProveedoresClientes(subsetClientes.Id, 1);

            // crear subconjunto de nomina por trabajador
            CLS_EmployeeSAT_BAL oCLS_EmployeeSAT_BAL = new CLS_EmployeeSAT_BAL();
            // Gets or creates the per-worker payroll subset and immediately adds a button to it.
            // If the returned subset is null, the nested .Id access throws.
            oCLS_EmployeeSAT_BAL.addButontoSubset(oCLS_EmployeeSAT_BAL.GetOrCreateDefaultSubsetNominaXTrabajador().Id);

            // subconjunto ejecutivo resumen de pagos, primer pestaña
            Core.BusinessLayer.SATProcess.CLS_ResultSATProcess_BAL oCLS_ResultSATProcess_BAL = new Core.BusinessLayer.SATProcess.CLS_ResultSATProcess_BAL();
            oCLS_ResultSATProcess_BAL.GetOrCreateDefaultSubset();

            //Subset para proveedores factoraje
            Core.BusinessLayer.ERP.CLS_ProveedoresFactorajeERP_BAL oProveedoresFactorajeERP_BAL = new Core.BusinessLayer.ERP.CLS_ProveedoresFactorajeERP_BAL();
            oProveedoresFactorajeERP_BAL.GetOrCreateDefaultSubset();

            //Calculo Diesel
            Core.BusinessLayer.CalculoDiesel.CLS_ClavesDiesel_BAL oClsClavesDieselBal = new Core.BusinessLayer.CalculoDiesel.CLS_ClavesDiesel_BAL();
            // The same four diesel GetOrCreateDefaultSubset calls are repeated in
            // verifyDefaultIntegrador, which runs right after this method.
            oClsClavesDieselBal.GetOrCreateDefaultSubset();
            Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL oClsCuotaAnualDieselBal = new Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL();
            oClsCuotaAnualDieselBal.GetOrCreateDefaultSubset();
            Core.BusinessLayer.CalculoDiesel.CLS_CuotaDiesel_BAL oClsCuotaDieselBal = new Core.BusinessLayer.CalculoDiesel.CLS_CuotaDiesel_BAL();
            oClsCuotaDieselBal.GetOrCreateDefaultSubset();
            Core.BusinessLayer.CalculoDiesel.CLS_FormaDePagoDiesel_BAL oClsFormaDePagoDiesel = new Core.BusinessLayer.CalculoDiesel.CLS_FormaDePagoDiesel_BAL();
            oClsFormaDePagoDiesel.GetOrCreateDefaultSubset();
        }

        /// <summary>
        /// Wires supplier, client and employee integradores: default views and subsets with
        /// buttons, integrador and detail buttons, then product subsets. The diesel default subsets
        /// are requested again at the end.
        /// </summary>
        private void verifyDefaultIntegrador()
        {
            CLS_Proveedores_BAL oProveedores = new CLS_Proveedores_BAL();
            oProveedores.getOrCreateDefaultView();
            // createDefaultSubset's result is dereferenced inline, so its Id is the target of the
            // button. A null return throws here.
            oProveedores.addButontoSubset(oProveedores.createDefaultSubset().Id);

            CLS_Clientes_BAL oClientes = new CLS_Clientes_BAL();
            oClientes.getOrCreateDefaultView();
            oClientes.addButontoSubset(oClientes.createDefaultSubset().Id);


            Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eSupplier oProveedor = new Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eSupplier();
            // GetOrCreateDefaultIntegrador is called again for each of the four buttons, so each
            // call fetches the integrador again. All four buttons are attached through the
            // oProveedores BAL to that integrador and its detail.
            oProveedores.addButon2Integrador(oProveedor.GetOrCreateDefaultIntegrador().Id);
            oProveedores.addButon2IntegradorDetalle(oProveedor.GetOrCreateDefaultIntegrador().Id);
            oProveedores.addProductsSupplierButon2Integrador(oProveedor.GetOrCreateDefaultIntegrador().Id);
            oProveedores.addProductsSupplierButon2IntegradorDetalle(oProveedor.GetOrCreateDefaultIntegrador().Id);

            Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eClient oCliente = new Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eClient();
            oClientes.addButon2Integrador(oCliente.GetOrCreateDefaultIntegrador().Id);
            oClientes.addButon2IntegradorDetalle(oCliente.GetOrCreateDefaultIntegrador().Id);
            oClientes.addProductsClientButon2Integrador(oCliente.GetOrCreateDefaultIntegrador().Id);
            oClientes.addProductsClientButon2IntegradorDetalle(oCliente.GetOrCreateDefaultIntegrador().Id);

            CLS_EmployeeSAT_BAL oEmployee = new CLS_EmployeeSAT_BAL();

            CLS_IntegradorConfigInfo t = oEmployee.GetOrCreateDefaultIntegrador();
            // When the employee integrador cannot be obtained, both employee buttons are skipped
            // and the method continues with the product subsets.
            if (t != null)
            {
                CLS_SubSet oSubSet = new CLS_SubSet();
                // The subset configuration is used without a null check. "eSubconjuntoEmployee"
                // must already exist, otherwise the .Id access throws and the whole installation
                // rolls back.
                CLS_SubsetInfo EmployeeSubset = oSubSet.GetSubSetConfiguration("eSubconjuntoEmployee");
                oEmployee.AddButtonNominaToSubset(EmployeeSubset.Id);

                oEmployee.AddButtonEmployeeToIntegrador(t.Id);
            }

            // Product subsets for clients and suppliers are requested after their integradores are
            // wired.
            oClientes.getOrCreateProductClientSubset();
            oProveedores.getOrCreateProductSupplierSubset();

            //Calculo Diesel
            Core.BusinessLayer.CalculoDiesel.CLS_ClavesDiesel_BAL oClsClavesDieselBal = new Core.BusinessLayer.CalculoDiesel.CLS_ClavesDiesel_BAL();
            oClsClavesDieselBal.GetOrCreateDefaultSubset();
            Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL oClsCuotaAnualDieselBal = new Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL();
            oClsCuotaAnualDieselBal.GetOrCreateDefaultSubset();
            Core.BusinessLayer.CalculoDiesel.CLS_CuotaDiesel_BAL oClsCuotaDieselBal = new Core.BusinessLayer.CalculoDiesel.CLS_CuotaDiesel_BAL();
            oClsCuotaDieselBal.GetOrCreateDefaultSubset();
            Core.BusinessLayer.CalculoDiesel.CLS_FormaDePagoDiesel_BAL oClsFormaDePagoDiesel = new Core.BusinessLayer.CalculoDiesel.CLS_FormaDePagoDiesel_BAL();
            oClsFormaDePagoDiesel.GetOrCreateDefaultSubset();
        }

        /// <summary>
        /// Fills default rows table by table on fresh instances, logging before each step. The
        /// order runs origins, voucher types, groupings, general and paper configuration, ERP
        /// config, diesel keys and payment forms, then the CSV import.
        /// </summary>
        private void fillDefaultDataSource()
        {
            saveLog("fillDefaultDataSource() TipoOrigen", "INFO");
            CLS_gOrigen oCLS_gOrigin = new CLS_gOrigen();
            oCLS_gOrigin.FillDefaulDataBase();

            saveLog("fillDefaultDataSource() TipoCOmprobanteBAL", "INFO");
            CLS_gTipoComprobante oCLS_gTipoComprobanteSAT = new CLS_gTipoComprobante();
            oCLS_gTipoComprobanteSAT.FillDefaulDataBase();

            saveLog("fillDefaultDataSource() agrupacionesBAL", "INFO");
            CLS_AgrupacionesSAT_BAL oCLS_AgrupacionesSAT_BAL = new CLS_AgrupacionesSAT_BAL();
            oCLS_AgrupacionesSAT_BAL.FillDefaulDataBase();

            saveLog("fillDefaultDataSource() agrupaciones", "INFO");
            CLS_AgrupacionesBAL oCLS_AgrupacionesBAL = new CLS_AgrupacionesBAL();
            oCLS_AgrupacionesBAL.FillDefaulDataBase();

            saveLog("fillDefaultDataSource() generaLCOnfigBAL", "INFO");
            CLS_GeneralConfig_BAL oCLS_GeneralConfigBAL = new CLS_GeneralConfig_BAL();
            oCLS_GeneralConfigBAL.FillDefaultDAtabase();

            saveLog("fillDefaultDataSource() GeneralPaper", "INFO");
            Core.BusinessLayer.Paper.CLS_ConfPaper_BAL oConfPaper_BAL = new Core.BusinessLayer.Paper.CLS_ConfPaper_BAL();
            oConfPaper_BAL.FillDefaultDAtabase();

            saveLog("fillDefaultDataSource() ConfigERP_BAL", "INFO");
            ERP.CLS_ConfigERP_BAL oCLS_ConfigRP_BAL = new ERP.CLS_ConfigERP_BAL();
            oCLS_ConfigRP_BAL.FillDefaultDatabase();

            //Calculo Diesel
            saveLog("fillDefaultDataSource() ConfigClavesDieselBAL", "INFO");
            Core.BusinessLayer.CalculoDiesel.CLS_ClavesDiesel_BAL oClsClavesDieselBal = new Core.BusinessLayer.CalculoDiesel.CLS_ClavesDiesel_BAL();
            oClsClavesDieselBal.FillDefaultDatabase();

            saveLog("fillDefaultDataSource() FormaPagoDIeselBAL", "INFO");
            Core.BusinessLayer.CalculoDiesel.CLS_FormaDePagoDiesel_BAL oClsFormaDePagoDiesel = new Core.BusinessLayer.CalculoDiesel.CLS_FormaDePagoDiesel_BAL();
            oClsFormaDePagoDiesel.FillDefaultDatabase();

            saveLog("fillDefaultDataSource() ImportarCSV", "INFO");
            CLS_FieldsImport_BAL oImport = new CLS_FieldsImport_BAL();
            // The CSV import runs last, after all catalog defaults exist.
            oImport.ImportarCSV();
        }

        /// <summary>
        /// Builds the module's menu tree under a root named m_AssemblyName. The root holds
        /// Configuración (Inicializa Sistema, Configuración Básica), Operación (Diaria with its
        /// Descarga Masiva WS folder), Reportes (with Pagos and Nómina folders) and Procesos. Each
        /// entry goes through the local helpers, which return an existing Id instead of creating a
        /// duplicate.
        /// </summary>
        private void verifyAuditaNETMenu()
        {
            try
            {
                CLS_MenuInfo MenuInfo = new CLS_MenuInfo();
                MenuInfo.ParentId = 0;
                MenuInfo.ProgramCode = m_AssemblyName;
                CLS_MENU m_MenuBAL = new CLS_MENU();

                // Loaded once, before any item is created. The helpers match against this list
                // only, so items created earlier in this same run are not found by later lookups.
                List<CLS_MenuInfo> m_MenuData = m_MenuBAL.FindBy(MenuInfo);

                CLS_Book oBook = new CLS_Book();
                CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet oSubSet = new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet();
                CLS_IntegradorConfigBAL oIntegradorConfig = new CLS_IntegradorConfigBAL();
                // Fetched by code and dereferenced without a null check when the Trabajadores
                // option is built. verifyDefaultIntegrador, which runs earlier, requests this
                // integrador.
                CLS_IntegradorConfigInfo oEmployeeIntegrador = oIntegradorConfig.GetEntityObject("eIntegradorEmployee");

                // A parent of 0 places the root at the top level. Each child below takes its
                // parent's returned Id, so the tree is built top-down.
                int MenuOption = CreateMenuItem(m_MenuBAL, m_MenuData, 0, m_AssemblyName, "", m_AssemblyName);
                int MenuCofiguration = CreateMenuItem(m_MenuBAL, m_MenuData, MenuOption, "Configuración", "", m_AssemblyName);
                int MenuConfigInitialization = CreateMenuItem(m_MenuBAL, m_MenuData, MenuCofiguration, "Inicializa Sistema", "", m_AssemblyName);
                // EXE options take the option type "EXE", the executable, a parameter string, a
                // PNG icon converted to bytes, an empty documentation URL and the program code.
                int MenuConfigGeneral = CreateMenuOption(m_MenuBAL, m_MenuData, MenuConfigInitialization, "Configuración General", "", "EXE", String.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAD", CLS_Image.ConvertImageToByteArray(Properties.Resources.Configuration_Wizard, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuConfigData = CreateMenuOption(m_MenuBAL, m_MenuData, MenuConfigInitialization, "Datos de la Empresa", "", "EXE", String.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAC", CLS_Image.ConvertImageToByteArray(Properties.Resources.Company_icon2, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuConfigSat = CreateMenuOption(m_MenuBAL, m_MenuData, MenuConfigInitialization, "Catalogo de Clasificaciones SAT", "", "EXE", String.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANCH", CLS_Image.ConvertImageToByteArray(Properties.Resources.content_tree_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);

                int MenuConfigBasic = CreateMenuItem(m_MenuBAL, m_MenuData, MenuCofiguration, "Configuración Básica", "", m_AssemblyName);
                int MenuConfigBasicData = CreateMenuOption(m_MenuBAL, m_MenuData, MenuConfigBasic, "Datos de la Empresa", "", "EXE", String.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAC", CLS_Image.ConvertImageToByteArray(Properties.Resources.Company_icon2, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuConfigClientes = CreateMenuOption(m_MenuBAL, m_MenuData, MenuConfigBasic, "Clientes", "", "EXE", String.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAM", CLS_Image.ConvertImageToByteArray(Properties.Resources.Group, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuConfigProveedores = CreateMenuOption(m_MenuBAL, m_MenuData, MenuConfigBasic, "Proveedores", "", "EXE", String.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAK", CLS_Image.ConvertImageToByteArray(Properties.Resources.Group, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuConfigProductos = CreateMenuOption(m_MenuBAL, m_MenuData, MenuConfigBasic, "Productos", "", "EXE", String.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAN", CLS_Image.ConvertImageToByteArray(Properties.Resources.Order, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuConfigProductoProveedor = CreateMenuOption(m_MenuBAL, m_MenuData, MenuConfigBasic, "Prod-Proveedores", "", "EXE", String.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAÑ", CLS_Image.ConvertImageToByteArray(Properties.Resources.Order, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                // An INTEGRADOR option: the assembly-path slot carries the integrador code, and
                // the parameters append its numeric Id after the same "&USR &PASS " prefix. An Id
                // of 12 gives "&USR &PASS 12".
                int MenuConfigTrabajadores = CreateMenuOption(m_MenuBAL, m_MenuData, MenuConfigBasic, "Trabajadores", "", "INTEGRADOR", "eIntegradorEmployee", String.Format("&USR &PASS {0}", oEmployeeIntegrador.Id.ToString()), CLS_Image.ConvertImageToByteArray(Properties.Resources.Group, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuConfigNominaTrabajador = CreateMenuOption(m_MenuBAL, m_MenuData, MenuConfigBasic, "Per-Ded-Trabajador", "", "EXE", String.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAO", CLS_Image.ConvertImageToByteArray(Properties.Resources.Order, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);

                int MenuConfigBasicFiel = CreateMenuOption(m_MenuBAL, m_MenuData, MenuConfigBasic, "Configuración FIEL", "", "EXE", String.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANBF", CLS_Image.ConvertImageToByteArray(Properties.Resources.Company_icon2, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuOperation = CreateMenuItem(m_MenuBAL, m_MenuData, MenuOption, "Operación", "", m_AssemblyName);
                int MenuDaily = CreateMenuItem(m_MenuBAL, m_MenuData, MenuOperation, "Diaria", "", m_AssemblyName);
                int MenuOperationImport = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDaily, "Importación de xml SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAA", CLS_Image.ConvertImageToByteArray(Properties.Resources.browser, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuOperationImport5000 = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDaily, "Importación <2000 SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBL", CLS_Image.ConvertImageToByteArray(Properties.Resources.Globe_Download_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                // Unlike its neighbours, this option launches Guardata.exe instead of
                // m_DefaultGuardataExe.
                int MenuOperationImport50002 = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDaily, "Importación de Comprobantes Empresa", "", "EXE", "Guardata.exe", "&USR &PASS GAB", CLS_Image.ConvertImageToByteArray(Properties.Resources.Globe_Download_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuOperationCFDIImported = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDaily, "Comprobantes Importados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAB", CLS_Image.ConvertImageToByteArray(Properties.Resources.Cloud, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuOperationCFDIPaymentImported = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDaily, "Nóminas Importadas SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANFD 1", CLS_Image.ConvertImageToByteArray(Properties.Resources.Cloud, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuOperationCFDIPaymentImported2 = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDaily, "Comprobantes con pagos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBR 1", CLS_Image.ConvertImageToByteArray(Properties.Resources.Cloud, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuOperationAudit = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDaily, "Auditar", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAI", CLS_Image.ConvertImageToByteArray(Properties.Resources.pic_balance, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuOperationNominaAudit = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDaily, "Auditar Nómina", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANEJ", CLS_Image.ConvertImageToByteArray(Properties.Resources.pic_balance, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuOperationLog = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDaily, "Bitácora", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAF", CLS_Image.ConvertImageToByteArray(Properties.Resources.Bitacora, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuOperationLog2 = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDaily, "Bitácora Empresa", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAJ", CLS_Image.ConvertImageToByteArray(Properties.Resources.Bitacora, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuOperationMENSUAL = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDaily, "Resumen de descargas", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCA", CLS_Image.ConvertImageToByteArray(Properties.Resources.Bitacora, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int reporteComplementoPagosEmisor = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDaily, "Complementos de Pagos Emitidos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBY", CLS_Image.ConvertImageToByteArray(Properties.Resources.stamp_up, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int reporteComplementoPagosReceptor = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDaily, "Complementos de Pagos Recibidos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBX", CLS_Image.ConvertImageToByteArray(Properties.Resources.stamp_up, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuOperationCanceled = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDaily, "Comprobantes Cancelados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCG 1", CLS_Image.ConvertImageToByteArray(Properties.Resources.Cancelled, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuOperationMetadata = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDaily, "Importación de Metadatos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCS", CLS_Image.ConvertImageToByteArray(Properties.Resources.Globe_Download_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuOperationCanceledeVerificate = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDaily, "Verificación Cancelados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBQ", CLS_Image.ConvertImageToByteArray(Properties.Resources.Cancelled, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);

                // A folder nested under Diaria. The mass-download options below are its children.
                int MenuDiaryMassiveDownload = CreateMenuItem(m_MenuBAL, m_MenuData, MenuDaily, "Descarga Masiva WS", "", m_AssemblyName);
                int MenuDiaryMassiveSendRequest = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDiaryMassiveDownload, "Envio de Solicitud", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCM", CLS_Image.ConvertImageToByteArray(Properties.Resources.if_application_get_35652, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuDiaryMassiveRequestWatcher = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDiaryMassiveDownload, "Monitor de Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCN 1 0", CLS_Image.ConvertImageToByteArray(Properties.Resources.monitorSat, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuDiaryMassiveDownloadPackage = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDiaryMassiveDownload, "Descarga e Importación", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCO 1 0", CLS_Image.ConvertImageToByteArray(Properties.Resources.ImportacionDescarga, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuDiaryMassiveResetManualDownload = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDiaryMassiveDownload, "Descarga Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANDA 1 0 1 0", CLS_Image.ConvertImageToByteArray(Properties.Resources.DownloadSmall, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuDiaryMassiveResetManualImport = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDiaryMassiveDownload, "Importación Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANDB 1 0 1 0 ", CLS_Image.ConvertImageToByteArray(Properties.Resources.Globe_Download_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuDiaryMassiveAnalysis = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDiaryMassiveDownload, "Análisis de Metadatos", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCT", CLS_Image.ConvertImageToByteArray(Properties.Resources.browser, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuDiaryMassiveAnalysisDate = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDiaryMassiveDownload, "Fechas Analizadas", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCU", CLS_Image.ConvertImageToByteArray(Properties.Resources.Tablita, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuDiaryMassiveHistoric = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDiaryMassiveDownload, "Historial de Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCQ", CLS_Image.ConvertImageToByteArray(Properties.Resources.HistoricalDownload, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuDiaryMassiveDownloadedPackages = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDiaryMassiveDownload, "Paquetes Descargados", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCV", CLS_Image.ConvertImageToByteArray(Properties.Resources.Globe_Download_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuDiaryMassiveWatcherM = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDiaryMassiveDownload, "Monitor Multiempresa", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCZ 1 0", CLS_Image.ConvertImageToByteArray(Properties.Resources.Multiempresa3, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuOperationLog3 = CreateMenuOption(m_MenuBAL, m_MenuData, MenuDiaryMassiveDownload, "Analisis Metadatos vs Descargados", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANDJ", CLS_Image.ConvertImageToByteArray(Properties.Resources.DownloadSmall, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);

                int MenuReportsFolder = CreateMenuItem(m_MenuBAL, m_MenuData, MenuOption, "Reportes", "", m_AssemblyName);
                int MenuReports = CreateMenuOption(m_MenuBAL, m_MenuData, MenuReportsFolder, "Resumen Anual SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAG", CLS_Image.ConvertImageToByteArray(Properties.Resources.Chart, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuReportProducts = CreateMenuOption(m_MenuBAL, m_MenuData, MenuReportsFolder, "Reporte Anual Cliente/Proveedor SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAR", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuReport8020customer = CreateMenuOption(m_MenuBAL, m_MenuData, MenuReportsFolder, "Reporte Clientes 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAS", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuReport8020Supplier = CreateMenuOption(m_MenuBAL, m_MenuData, MenuReportsFolder, "Reporte Proveedores 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAT", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuReportSaleAnual = CreateMenuOption(m_MenuBAL, m_MenuData, MenuReportsFolder, "Reporte Ventas Anual", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAU", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuReportBuyAnual = CreateMenuOption(m_MenuBAL, m_MenuData, MenuReportsFolder, "Reporte Compras Anual", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAV", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuReportCompareProfit = CreateMenuOption(m_MenuBAL, m_MenuData, MenuReportsFolder, "Reporte Ingresos vs. Egresos", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAW", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuReport8020ProductsSale = CreateMenuOption(m_MenuBAL, m_MenuData, MenuReportsFolder, "Reporte Ventas por Producto 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAX", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuReport8020ProductsBuy = CreateMenuOption(m_MenuBAL, m_MenuData, MenuReportsFolder, "Reporte Compras por Producto 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAY", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuReportProducts2 = CreateMenuOption(m_MenuBAL, m_MenuData, MenuReportsFolder, "Reporte Anual de Productos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBB", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);

                // Pagos and Nómina are sub-folders of Reportes, not of the root.
                int MenuPayments = CreateMenuItem(m_MenuBAL, m_MenuData, MenuReportsFolder, "Pagos", "", m_AssemblyName);
                int MenuReportPagos = CreateMenuOption(m_MenuBAL, m_MenuData, MenuPayments, "Resumen Anual de Pagos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBS 1", CLS_Image.ConvertImageToByteArray(Properties.Resources.Chart, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);

                int MenuNominaFolder = CreateMenuItem(m_MenuBAL, m_MenuData, MenuReportsFolder, "Nómina", "", m_AssemblyName);
                int MenuNominaDuplicateSAT = CreateMenuOption(m_MenuBAL, m_MenuData, MenuNominaFolder, "Recibos de Nóminas Duplicados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBV", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuNominaExcelSAT = CreateMenuOption(m_MenuBAL, m_MenuData, MenuNominaFolder, "Recibos de Nóminas Excel SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBW", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuNominaImportedSAT = CreateMenuOption(m_MenuBAL, m_MenuData, MenuNominaFolder, "Recibos de Nóminas Importadas SAT", "Busqueda por Fecha de Pago", "EXE", m_DefaultGuardataExe, "&USR &PASS ANEW", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuReportBillingGuardata = CreateMenuOption(m_MenuBAL, m_MenuData, MenuReportsFolder, "Reporte Comprobantes SAT", "", "EXE", "Guardata.exe", "&USR &PASS GBE 1", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);
                int MenuReportDashboardEmpresasAnualVsSATAnual = CreateMenuOption(m_MenuBAL, m_MenuData, MenuReportsFolder, "Reporte Empresa vs SAT Anual", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCX", CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);

                // REPORTE option built with the int overload. The report Id comes from a static
                // get-or-create that verifyDefaultReport has already called earlier in the run.
                int MenuReportevoluciónIVASAT = CreateMenuOption(m_MenuBAL, m_MenuData, MenuReportsFolder, "Reporte Devolución IVA SAT", "", "REPORTE", CLS_Reports_BAL.GetOrCreateReportedevoluciónIVASAT(), CLS_Image.ConvertImageToByteArray(Properties.Resources.Reports_icon, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyName);

                int MenuProcess = CreateMenuItem(m_MenuBAL, m_MenuData, MenuOption, "Procesos", "", m_AssemblyName);
                // Options with a null icon are stored without an image.
                int MenuProcessCheckTables = CreateMenuOption(m_MenuBAL, m_MenuData, MenuProcess, "Verificación de tablas", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAE", null, "", m_AssemblyName);
                // AQUI MENU PARA EJECUTAR LISTA LISTA DE TAREAS
                int MenuInitialTasksList = CreateMenuOption(m_MenuBAL, m_MenuData, MenuProcess, "Procesos Iniciales", "", "LISTA", CreateOrUpdateInitialTaskList(), null, "", m_AssemblyName);

                // Runs after all options exist so it can rewrite entries already in the menu
                // table.
                RepairMenu();
            }
            catch (Exception ex)
            {
                // Rewrapped with the same message text; the stack and the original exception are
                // not preserved.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// A single UPDATE that rewrites menu rows still carrying the old parameter string to the
        /// new parameter and executable. Once they are rewritten they no longer match, so later
        /// runs change nothing.
        /// </summary>
        private void RepairMenu()
        {
            try
            {
                StringBuilder sb = new StringBuilder();
                sb.AppendLine("update dbDBFILE01 set PARAM01='&USR &PASS ANFD 1', ARCHIVO01='AuditaNET.exe' where PARAM01='&USR &PASS GAW 1' and ProgramCode='Auditanet'");

                SqlHelper.ExecuteNonQuery(sb.ToString(), CONFIG.EstuderConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("RepairMenu: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Rebuilds the module's ribbon page: it adds the page, fixes the program code of its
        /// groups, removes the obsolete "Básico" and "Configuración" groups, fills six groups at
        /// positions 0 to 5 and finally drops empty groups.
        /// </summary>
        private void verifyAuditaNETRibbon()
        {
            CLS_RibbonConfiguration oRibbon = new CLS_RibbonConfiguration();
            try
            {
                // When CONFIG.LicenseSerial equals this literal, no ribbon page or group is
                // touched at all.
                if (CONFIG.LicenseSerial != "XXXX-XXXX-XXX0-0000")
                {
                    int pageId = oRibbon.RibbonAddPage(m_AssemblyName, m_AssemblyName);
                    oRibbon.RibbonFixGroupProgramCode(pageId, m_AssemblyName);

                    oRibbon.RibbonCleanObsoleteGroup(pageId, "Básico", m_AssemblyName);
                    oRibbon.RibbonCleanObsoleteGroup(pageId, "Configuración", m_AssemblyName);

                    // Each group follows the same pattern: add or get the group at its position,
                    // add the listed items, then remove items missing from that list. The item
                    // strings reuse menu captions from verifyAuditaNETMenu verbatim, for example
                    // "Importación <2000 SAT".
                    int configGroupId = oRibbon.RibbonAddGroup(pageId, 0, "Importación", m_AssemblyName);
                    List<String> items = new List<String>();
                    items.Add("Importación <2000 SAT");
                    items.Add("Envio de Solicitud");
                    items.Add("Analisis Metadatos vs Descargados");
                    oRibbon.RibbonAddItems(configGroupId, items, m_AssemblyName);
                    oRibbon.RibbonRemoveMissingItems(configGroupId, items);

                    //Grupo ribbon SAT
                    configGroupId = oRibbon.RibbonAddGroup(pageId, 1, "Consultas", m_AssemblyName);
                    items = new List<String>();
                    items.Add("Comprobantes Importados SAT");
                    items.Add("Historial de Solicitudes");
                    items.Add("Auditar");
                    oRibbon.RibbonAddItems(configGroupId, items, m_AssemblyName);
                    oRibbon.RibbonRemoveMissingItems(configGroupId, items);

                    configGroupId = oRibbon.RibbonAddGroup(pageId, 2, "Reportes", m_AssemblyName);
                    items = new List<String>();
                    items.Add("Resumen Anual SAT");
                    oRibbon.RibbonAddItems(configGroupId, items, m_AssemblyName);
                    oRibbon.RibbonRemoveMissingItems(configGroupId, items);

                    configGroupId = oRibbon.RibbonAddGroup(pageId, 3, "Pagos", m_AssemblyName);
                    items = new List<String>();
                    items.Add("Comprobantes con pagos SAT");
                    items.Add("Resumen Anual de Pagos SAT");
                    oRibbon.RibbonAddItems(configGroupId, items, m_AssemblyName);
                    oRibbon.RibbonRemoveMissingItems(configGroupId, items);

                    configGroupId = oRibbon.RibbonAddGroup(pageId, 4, "Nómina", m_AssemblyName);
                    items = new List<String>();
                    items.Add("Nóminas Importadas SAT");
                    oRibbon.RibbonAddItems(configGroupId, items, m_AssemblyName);
                    oRibbon.RibbonRemoveMissingItems(configGroupId, items);

                    configGroupId = oRibbon.RibbonAddGroup(pageId, 5, "Catálogos", m_AssemblyName);
                    items = new List<String>();
                    items.Add("Clientes");
                    items.Add("Proveedores");
                    items.Add("Trabajadores");
                    oRibbon.RibbonAddItems(configGroupId, items, m_AssemblyName);
                    oRibbon.RibbonRemoveMissingItems(configGroupId, items);

                    // Runs after all groups are filled so it sees their final contents.
                    oRibbon.RibbonRemoveEmptyGroups(pageId);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Writes the embedded background PNG next to the current working directory only when the
        /// file is absent, so an existing file is never overwritten. The image is registered only
        /// if the file exists afterwards. It returns true in every case, and the caller ignores the
        /// result.
        /// </summary>
        private bool InstallBackgroundImage()
        {
            string backgroundFilePath = "auditanetBackground.png";
            string resultBackgroundFilePath = System.IO.Path.Combine(Environment.CurrentDirectory, backgroundFilePath);
            if (!System.IO.File.Exists(resultBackgroundFilePath))
            {
                byte[] imageData = PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(Properties.Resources.auditanetBackground, System.Drawing.Imaging.ImageFormat.Png);
                PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(resultBackgroundFilePath, imageData);
            }

            // Checked again because the write above may not have produced the file; in that case
            // nothing is registered.
            if (System.IO.File.Exists(resultBackgroundFilePath))
            {
                CLS_ClientConfiguration oClientConfiguration = new CLS_ClientConfiguration();
                oClientConfiguration.InstallBackgroundImage(resultBackgroundFilePath);
            }
            return true;
        }

        /// <summary>
        /// Gets or creates print formats, report definitions, cubes and generic queries for
        /// vouchers, receipts, payments, ERP reconciliation, diesel and electronic accounting. The
        /// field-name objects are created once and shared by every BALMaestra call that needs them.
        /// </summary>
        private void verifyDefaultReport()
        {
            CLS_gComproanteSAT_BAL oCLS_gComproanteSAT_BAL = new CLS_gComproanteSAT_BAL();
            oCLS_gComproanteSAT_BAL.GetOrCreateDefaultFormatPrint();

            Guardata.Core.BusinessLayer.CLS_gComprobanteBAL GuardataBLLComprobante = new Guardata.Core.BusinessLayer.CLS_gComprobanteBAL();
            GuardataBLLComprobante.GetOrCreateDefaultFormatPrint();

            CLS_ReciboSAT_BAL oCLS_ReciboSAT_BAL = new CLS_ReciboSAT_BAL();
            oCLS_ReciboSAT_BAL.GetOrCreateDefaultFormatPrint();

            Guardata.Core.BusinessLayer.CLS_ReciboBAL GuardataBLLRecibo = new Guardata.Core.BusinessLayer.CLS_ReciboBAL();
            GuardataBLLRecibo.GetOrCreateDefaultFormatPrint();

            // resumen anual
            CLS_Reports_BAL m_Reports_BAL = new CLS_Reports_BAL();
            // Report-product definitions and the products cube are requested before the monthly
            // and annual summaries.
            m_Reports_BAL.getOrCreateReportProducts();
            m_Reports_BAL.CreateProductsCube();
            m_Reports_BAL.GetOrCreateResumenMensual();
            m_Reports_BAL.GetOrCreateResumenAnual();
            m_Reports_BAL.GetOrCreateResumenAnualPagos();
            m_Reports_BAL.GetOrCreateResumenAnualPagos2();
            m_Reports_BAL.GetOrCreateReporteAuditoria();
            m_Reports_BAL.getOrCreateReportComparativoClient();
            m_Reports_BAL.getOrCreateReportComparativoSupplier();
            m_Reports_BAL.GetOrCreateUpdatePaymentId();
            m_Reports_BAL.GetOrCreateReporteAuditoria2();
            m_Reports_BAL.GetOrCreateResumenMensualCancelados();

            Guardata.Core.BusinessLayer.CLS_gMaestraBAL BALMaestra = new Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
            BALMaestra.GetOrCreateGetGenericPayments(1);

            // These objects describe column names of the SAT tables. The same instances are passed
            // to each generic report builder below.
            Core.EntityObjects.CLS_gMaestraSATFieldNames oMaestraFieldNames = new Core.EntityObjects.CLS_gMaestraSATFieldNames();
            Core.EntityObjects.CLS_gComprobanteSATFieldNames oComprobanteFieldNames = new Core.EntityObjects.CLS_gComprobanteSATFieldNames();
            Core.EntityObjects.CLS_gComprobanteDetalleSATFieldNames oComprobanteDetalleFieldNames = new Core.EntityObjects.CLS_gComprobanteDetalleSATFieldNames();
            Core.EntityObjects.CLS_RecbioSATFieldNames oReciboFieldNames = new Core.EntityObjects.CLS_RecbioSATFieldNames();
            Core.EntityObjects.Complementos.Pagos.CLS_PagoSATFieldsName pagoFieldsName = new Core.EntityObjects.Complementos.Pagos.CLS_PagoSATFieldsName();
            Core.EntityObjects.Complementos.Pagos.CLS_DoctoRelacionadoSATFieldsName docFieldsName = new Core.EntityObjects.Complementos.Pagos.CLS_DoctoRelacionadoSATFieldsName();
            BALMaestra.GetOrCreateGetGenericRecibosDuplicados(1, oMaestraFieldNames, oComprobanteFieldNames, oReciboFieldNames);

            BALMaestra.GetOrCreateGetGenericGetNominaExcel(1, oMaestraFieldNames, oComprobanteFieldNames, oReciboFieldNames);
            BALMaestra.GetOrCreateGenericPagosProveedoresClientes(1, "Proveedores", oMaestraFieldNames, pagoFieldsName, docFieldsName);
            BALMaestra.GetOrCreateGenericPagosProveedoresClientes(1, "Clientes", oMaestraFieldNames, pagoFieldsName, docFieldsName);
            BALMaestra.GerCreateGenericComprobantes(1, oMaestraFieldNames, oComprobanteFieldNames);
            m_Reports_BAL.GetOrCreateReporteAuditoria3();

            BALMaestra.GetOrCreateGetReporteFacturasDetallado(1, oMaestraFieldNames, oComprobanteFieldNames, oComprobanteDetalleFieldNames);
            BALMaestra.GetOrCreateGetReporteFacturasResumen(1, oMaestraFieldNames, oComprobanteFieldNames);

            // 80 / 20
            BALMaestra.GetOrCreateGetReporteGetVentasCliente_100(1, oMaestraFieldNames, oComprobanteFieldNames);
            BALMaestra.GetOrCreateGetReporteGetComprasProveedor_100(1, oMaestraFieldNames, oComprobanteFieldNames);
            BALMaestra.GetOrCreateGetReporteGetComprasProducto_100(1, oMaestraFieldNames, oComprobanteFieldNames, oComprobanteDetalleFieldNames);
            BALMaestra.GetOrCreateGetReporteGetVentasProducto_100(1, oMaestraFieldNames);
            BALMaestra.GetOrCreateGetReporteGetFacturasDuplicadas(1, oMaestraFieldNames);
            // 80 / 20

            // reportes anuales
            BALMaestra.GetOrCreateGetReporteVentasAnualGeneric(1, oMaestraFieldNames, oComprobanteFieldNames);
            BALMaestra.GetOrCreateGetReporteComprasAnualGeneric(1, oMaestraFieldNames, oComprobanteFieldNames);
            BALMaestra.GetOrCreateReportVentasCliente8020Generic(1, oMaestraFieldNames);
            BALMaestra.GetOrCreateReportComprasProveedores8020Generic(1, oMaestraFieldNames, oComprobanteFieldNames);
            BALMaestra.GetOrCreateReportComprasProductos8020Generic(1, oMaestraFieldNames, oComprobanteFieldNames, oComprobanteDetalleFieldNames);
            BALMaestra.GetOrCreateReportIngresosVsEgresosGeneric(1);
            BALMaestra.GetOrCreateReportVentasProducto8020Generic(1, oMaestraFieldNames, oComprobanteDetalleFieldNames);
            BALMaestra.GetOrCreateReportProductsAnual2Generic(1, oMaestraFieldNames, oComprobanteFieldNames, oComprobanteDetalleFieldNames);

            // The client/supplier cube is requested after all the annual and 80/20 generic
            // reports.
            BALMaestra.GetCreateClientSupplierCube(1, oMaestraFieldNames);

            //informacion dashboard
            BALMaestra.GetOrCreateReportDashBoardEmpresasVsSATAnual();
            BALMaestra.GetOrCreateGenericFacturasPagosProveedoresClientes(1, "Proveedores", oMaestraFieldNames, pagoFieldsName, docFieldsName);
            BALMaestra.GetOrCreateGenericFacturasPagosProveedoresClientes(1, "Clientes", oMaestraFieldNames, pagoFieldsName, docFieldsName);

            m_Reports_BAL.GetOrCreateReporteAuditoriaFenreVik();
            m_Reports_BAL.GetOrCreateReporteComprobantesDetalladoSAT();
            m_Reports_BAL.GetOrCreateReporteAuditoriaNomina();
            m_Reports_BAL.GetOrCreateReporteAuditoriaConImpuestos();

            // Reuses the receipt BAL created at the top of this method for the imported-payroll
            // report.
            oCLS_ReciboSAT_BAL.GetOrCreateReportReporteNominasImportadasSAT();

            ERP.CLS_PagoConciliado_BAL oCLS_PagoConciliado_BAL = new ERP.CLS_PagoConciliado_BAL();
            // Four ERP reconciliation reports are requested from one instance, in this order.
            oCLS_PagoConciliado_BAL.GetOrCreateReportPagosERPConciliados();
            oCLS_PagoConciliado_BAL.GetOrCreateReportPagosERPNoEmitidos();
            oCLS_PagoConciliado_BAL.GetOrCreateReportPagosERPEstatusRFC();
            oCLS_PagoConciliado_BAL.GetOrCreateReportFacturasERPNoEmitidosComplementarios();

            Core.BusinessLayer.CalculoDiesel.CLS_CuotaDiesel_BAL oClsCuotaDieselBAL = new Core.BusinessLayer.CalculoDiesel.CLS_CuotaDiesel_BAL();
            Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL oClsCuotaDieselAnualBAL = new Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL();
            oClsCuotaDieselBAL.GetOrCreateReportCalculoDiesel();
            oClsCuotaDieselAnualBAL.GetOrCreateReportCalculoDieselAnual();

            // The same static get-or-create used for the REPORTE menu option. It runs here first,
            // so verifyAuditaNETMenu receives an existing report Id.
            CLS_Reports_BAL.GetOrCreateReportedevoluciónIVASAT();

            Satelites.AuditaNET.Core.BusinessLayer.ContabilidadElectronica.CLS_CatalogoCuenta_BAL oClsCatalogoCuentaBAL = new Core.BusinessLayer.ContabilidadElectronica.CLS_CatalogoCuenta_BAL();
            oClsCatalogoCuentaBAL.GetOrCreateReportCatalogoCuenta();

            Satelites.AuditaNET.Core.BusinessLayer.ContabilidadElectronica.CLS_BalanzaComprobacion_BAL oClsBalanzaComprobacionBAL = new Core.BusinessLayer.ContabilidadElectronica.CLS_BalanzaComprobacion_BAL();
            oClsBalanzaComprobacionBAL.GetOrCreateReportBalanzaComprobacion();

            BALMaestra.GetOrCreateGetGenericGetNomina(1, oMaestraFieldNames, oComprobanteFieldNames, oReciboFieldNames);

            BALMaestra.GetOrCreateGetGenericGetNominaExcelRFC(1, oMaestraFieldNames, oComprobanteFieldNames, oReciboFieldNames);
        }

        private void verifyDashboards()
        {
            CLS_DashboardDefaultBAL oCLS_DashboardDefaultBAL = new CLS_DashboardDefaultBAL();

            Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL oClsCuotaAnualDieselBAL = new Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL();
        }

        /// <summary>
        /// Verifies stored procedures for receipts, reports, ERP payments, payment reconciliation
        /// and SAT vouchers, each BAL on a fresh instance.
        /// </summary>
        private void verifyDefaultStoredProcedures()
        {
            CLS_ReciboSAT_BAL oCLS_ReciboSAT_BAL = new CLS_ReciboSAT_BAL();
            oCLS_ReciboSAT_BAL.VerifyDefaultStored();

            Guardata.Core.BusinessLayer.CLS_ReciboBAL GuardataBLLRecibo = new Guardata.Core.BusinessLayer.CLS_ReciboBAL();
            GuardataBLLRecibo.VerifyDefaultStored();

            CLS_Reports_BAL m_Reports_BAL = new CLS_Reports_BAL();
            m_Reports_BAL.VerifyDefaultProcedures();

            ERP.CLS_PagosERP_BAL oCLS_PagosERPBAL = new ERP.CLS_PagosERP_BAL();
            oCLS_PagosERPBAL.VerifyDefaultStored();
            // One ERP payments instance verifies all of its procedures in sequence.
            oCLS_PagosERPBAL.VerifyStoredProcedureComparativa();
            oCLS_PagosERPBAL.VerifyStoredProcedurePagosSAT();
            oCLS_PagosERPBAL.VerifyStoredProcedurePagosERPNoEmitidos();
            oCLS_PagosERPBAL.VerifyStoredProcedureFacturasNoEmitidosComplementarios();
            oCLS_PagosERPBAL.VerifyStoredProcedureResumidoAnualPagos();
            oCLS_PagosERPBAL.VerifyStoredProcedureERPPagosEjecutivo();

            ERP.CLS_PagoConciliado_BAL oCLS_PagoConciliado_BAL = new ERP.CLS_PagoConciliado_BAL();
            oCLS_PagoConciliado_BAL.VerifyStoredProcedureConciliacionPagosSAT();
            oCLS_PagoConciliado_BAL.VerifyStoredProcedureConciliacionPagosParcialidadSAT();
            oCLS_PagoConciliado_BAL.verifyDefaultStoredProcedures();
            CLS_gMaestraSAT_BAL oCLS_gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
            oCLS_gMaestraSAT_BAL.VerifyStoredProcedureComprobantesSAT();
        }

        /// <summary>
        /// Verifies SQL functions for the Guardata.Core receipt and maestra classes, in that order.
        /// </summary>
        private void verifyDefaultFunctions()
        {
            Guardata.Core.BusinessLayer.CLS_ReciboBAL GuardataBLLRecibo = new Guardata.Core.BusinessLayer.CLS_ReciboBAL();
            GuardataBLLRecibo.VerifyDefaultFunctions();

            Guardata.Core.BusinessLayer.CLS_gMaestraBAL GuardataBLLMaestra = new Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
            GuardataBLLMaestra.VerifyDefaultFunctions();
        }

        private void AltergMaestraSATNUM_DOCs()
        {
            try
            {
                SqlHelper.ExecuteDatatable(Properties.Resources.script_gMaestraSAT_NUM_DOCs, CONFIG.CONN_STRING_BOOK, 3600);
            }
            catch { }
        }

        /// <summary>
        /// Sets the Internet Explorer browser-emulation value for this program under the current
        /// user's hive, opening the key writable or creating it when missing, and always returns
        /// true.
        /// </summary>
        private bool FixIEBrowserEmulator()
        {
            RegistryKey regKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\\Microsoft\\Internet Explorer\\Main\\FeatureControl\\FEATURE_BROWSER_EMULATION", true);
            // OpenSubKey returns null when the key does not exist yet; CreateSubKey then creates
            // it, also writable.
            if (regKey == null)
            {
                regKey = Registry.CurrentUser.CreateSubKey("SOFTWARE\\Microsoft\\Internet Explorer\\Main\\FeatureControl\\FEATURE_BROWSER_EMULATION");
            }
            // The value name is the resource ProgramName plus ".exe", not m_AssemblyName. The
            // string "9000" is stored as a DWORD number, so it reads back as decimal 9000.
            regKey.SetValue(String.Format("{0}.exe", GetAssemblyName()), "9000", RegistryValueKind.DWord); // "9000" = IE9, otherwise requires hexadecimal value of the desired browser mode - see http://msdn.microsoft.com/en-us/library/ee330730(v=vs.85).aspx#browser_emulation
            regKey.Close();

            return true;
        }

        /// <summary>
        /// Creates the table indexes one after another while the wait form shows progress. Its
        /// finally block closes the wait form whether or not an index step throws.
        /// </summary>
        private void CreaIndicesATablas()
        {
            try
            {
                // The same ShowForm call as in ExecuteAssemblyBookStructure. Its last argument is
                // false, so calling it while a wait form is already open raises no exception.
                SplashScreenManager.ShowForm(new System.Windows.Forms.Form(), typeof(WaitForm1), true, true, false);
                if (SplashScreenManager.Default != null)
                {
                    if (!SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.ShowWaitForm();
                    }
                    SplashScreenManager.Default.SetWaitFormDescription("Creando los índices para las tablas...");
                }

                CLS_gComproanteSAT_BAL comproAnteBAL = new CLS_gComproanteSAT_BAL();
                // Index order: voucher link to maestra, related-CFDI index, receipt indexes, then
                // maestra year/month/origin, annual summary, imported vouchers, vouchers with
                // payment, and finally products.
                comproAnteBAL.CreateIdgMaestraIndex();

                if (SplashScreenManager.Default != null)
                {
                    if (SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.SetWaitFormDescription("Creando indice relacion NC...");
                    }
                }

                comproAnteBAL.CreateIndexComprobanteCFDIRelacionado();

                CLS_ReciboSAT_BAL parcialBAL = new CLS_ReciboSAT_BAL();
                parcialBAL.CreateIdComprobanteIndex();
                parcialBAL.CreateClaveNominaIndex();

                CLS_gMaestraSAT_BAL maestraBAL = new CLS_gMaestraSAT_BAL();
                LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL oProductBAL = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL();

                maestraBAL.CreateAnioMesOrigenIndex();

                if (SplashScreenManager.Default != null)
                {
                    if (SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Resumen Anual...");
                    }
                }

                maestraBAL.CreateResumenAnualIndex();

                if (SplashScreenManager.Default != null)
                {
                    if (SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Comprobantes Importados...");
                    }
                }

                maestraBAL.CreateComprobantesImportadosIndex();

                if (SplashScreenManager.Default != null)
                {
                    if (SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Comprobantes Con Pago...");
                    }
                }

                maestraBAL.CreateComprobantesConPagoIndex();


                // Creación de índice de productos de usuario

                if (SplashScreenManager.Default != null)
                {
                    if (SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Productos...");
                    }
                }

                // The product index is created through an explicit CONFIG.CONN_STRING_BOOK
                // connection string; the other index calls take no connection argument.
                oProductBAL.CreateIndexProductosNUM_DOCAndClave(CONFIG.CONN_STRING_BOOK);

                // Fin creación índice productos
            }
            catch (Exception oEx)
            {
                throw oEx;
            }
            finally
            {
                // Closes only the wait form, not the splash manager itself.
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
        /// Runs the field checks for voucher details, foreign trade and payments as the last step
        /// before the commit.
        /// </summary>
        private void VerifyFields()
        {
            CLS_gComproanteSAT_BAL oBAL = new CLS_gComproanteSAT_BAL();
            oBAL.VerifyDetailFields();

            Complementos.ComercioExterior.CLS_ComercioExteriorSAT_BAL oBAL2 = new Complementos.ComercioExterior.CLS_ComercioExteriorSAT_BAL();
            oBAL2.VerifyFieldsComercioExterior();

            CLS_ComplementosPagosSATBAL oBALPagos = new CLS_ComplementosPagosSATBAL();
            oBALPagos.VerifyFieldsPagos();
        }

        /// <summary>
        /// Loads or creates the task list coded "InitialProcesses" and ensures it holds two items:
        /// the client configuration's current menu option, unless that option is a list, and a
        /// fixed EXE step. It saves only when the list is new or an item was added, and returns its
        /// Id.
        /// </summary>
        private int CreateOrUpdateInitialTaskList()
        {
            try
            {
                CLS_TaskList oTaskList = new CLS_TaskList();
                CLS_TaskListInfo oTaskListInfo = new CLS_TaskListInfo();
                oTaskListInfo.Code = "InitialProcesses";
                // Searched by code only; when several lists match, the first one is used.
                List<CLS_TaskListInfo> oTaskListInfos = oTaskList.FindBy(oTaskListInfo);
                if (oTaskListInfos != null && oTaskListInfos.Count > 0)
                {
                    // Reloaded by Id so that the existing ListDetail items take part in the
                    // duplicate checks below.
                    oTaskList = new CLS_TaskList(oTaskListInfos[0].Id);
                }

                #region DEFINICIÓN DE LA LISTA DE TAREAS

                if (oTaskList.ListDetail == null)
                {
                    oTaskList.ListDetail = new List<CLS_TaskItemInfo>();
                }
                // Code, name, description and silent mode are overwritten on every run but do not
                // set isDirty. For an existing list with no new items these changes are therefore
                // never saved.
                oTaskList.Code = oTaskListInfo.Code;
                oTaskList.Name = "Procesos Iniciales";
                oTaskList.Description = "Lista de procesos que serán ejecutados al inicializar Minetra.";
                oTaskList.IsSilenceMode = true;
                #endregion

                bool isDirty = false;

                #region LIBRERIA ACTUAL

                CLS_ClientConfiguration oClientConfiguration = new CLS_ClientConfiguration();
                int MenuOptionInClientConfiguration = oClientConfiguration.GetOptionType();

                CLS_OptionType oOptionType = new CLS_OptionType();
                int optionTypeIdEXE = oOptionType.GetId("EXE");

                // A value of 0 or less means no option is configured, and this block is skipped.
                if (MenuOptionInClientConfiguration > 0)
                {
                    

                    CLS_TaskItemInfo oTaskItemInfo = new CLS_TaskItemInfo();

                    CLS_MENU_FILE oCLS_MENU_FILE = new CLS_MENU_FILE();
                    CLS_MenuOptionInfo oCLS_MenuOptionInfo = oCLS_MENU_FILE.GetMenuOption(MenuOptionInClientConfiguration);

                    oTaskItemInfo = new CLS_TaskItemInfo();
                    oTaskItemInfo.ItemTypeId = oCLS_MenuOptionInfo.ItemType;
                    // EXE options store their parameters as ItemParam and the executable path as
                    // ItemDescription. Other types use the long description as the parameter and
                    // the short description as the description.
                    oTaskItemInfo.ItemParam = (oTaskItemInfo.ItemTypeId == optionTypeIdEXE) ? oCLS_MenuOptionInfo.Parameters : oCLS_MenuOptionInfo.LongDescription;
                    oTaskItemInfo.ItemDescription = (oTaskItemInfo.ItemTypeId == optionTypeIdEXE) ? oCLS_MenuOptionInfo.FileFullPath : oCLS_MenuOptionInfo.ShortDescription;

                    int optionTypeIdLISTA = oOptionType.GetId("LISTA");
                    // The option is added only when its description differs from the list name,
                    // its parameter differs from the list's Id and its type is not LISTA. This
                    // keeps the list's own LISTA menu entry, which SetMenuOptionInClientConfig
                    // later stores in the client configuration, from becoming an item of itself.
                    if (oTaskItemInfo.ItemDescription.Trim() != oTaskList.Name.Trim() && oTaskItemInfo.ItemParam.Trim() != oTaskList.Id.ToString() && oTaskItemInfo.ItemTypeId != optionTypeIdLISTA)
                    {
                        // An item counts as a duplicate when type, parameter and description all
                        // match an existing item. On a repeat run nothing is added.
                        if (oTaskList.ListDetail.Find(x => x.ItemTypeId == oTaskItemInfo.ItemTypeId && x.ItemParam == oTaskItemInfo.ItemParam && x.ItemDescription == oTaskItemInfo.ItemDescription) == null)
                        {
                            oTaskList.ListDetail.Add(oTaskItemInfo);
                            isDirty = true;
                        }
                    }

                }

                #endregion

                #region ACTUALIZACIÓN DE DBs

                // Fixed EXE item that runs m_DefaultGuardataExe with "&USR &PASS ANDE 1". It is
                // added with the same triple-match duplicate check.
                CLS_TaskItemInfo oTaskItemInfoParam01 = new CLS_TaskItemInfo();
                oTaskItemInfoParam01.ItemTypeId = optionTypeIdEXE;
                oTaskItemInfoParam01.ItemParam = "&USR &PASS ANDE 1";
                oTaskItemInfoParam01.ItemDescription = m_DefaultGuardataExe;
                if (oTaskList.ListDetail.Find(x => x.ItemTypeId == oTaskItemInfoParam01.ItemTypeId && x.ItemParam == oTaskItemInfoParam01.ItemParam && x.ItemDescription == oTaskItemInfoParam01.ItemDescription) == null)
                {
                    oTaskList.ListDetail.Add(oTaskItemInfoParam01);
                    isDirty = true;
                }

                #endregion

                // A new list has Id 0 and is always saved. On a second run with both items already
                // present, Id is greater than 0 and isDirty is false, so the stored Id returns
                // without saving. Adding any item forces SaveTaskList.
                int savedId = (oTaskList.Id > 0 && !isDirty) ? oTaskList.Id : oTaskList.SaveTaskList();

                return savedId;
            }
            catch (Exception ex)
            {
                // Any failure, including a null menu option or description, is rewrapped with the
                // method name and message.
                throw new Exception(String.Format("CreateOrUpdateInitialTaskList: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Points the client configuration at the "Procesos Iniciales" LISTA menu option whose long
        /// description is the task list's Id. It saves only when the stored value differs.
        /// </summary>
        private void SetMenuOptionInClientConfig()
        {
            try
            {
                CLS_OptionType oOptionType = new CLS_OptionType();
                int optionTypeIdLISTA = oOptionType.GetId("LISTA");
                CLS_MENU_FILE oCLS_MENU = new CLS_MENU_FILE();
                // The task list helper runs a second time here. The items added during
                // verifyAuditaNETMenu are already present, so this call returns the Id without
                // saving again.
                CLS_MenuOptionInfo oCLS_MenuOptionListToProccess = new CLS_MenuOptionInfo() { ItemType = optionTypeIdLISTA, ShortDescription = "Procesos Iniciales", LongDescription = CreateOrUpdateInitialTaskList().ToString() };
                List<CLS_MenuOptionInfo> oCLS_MenuOptionInfos = new List<CLS_MenuOptionInfo>();
                oCLS_MenuOptionInfos = oCLS_MENU.FindBy(oCLS_MenuOptionListToProccess, false);
                CLS_ClientConfiguration oClientConfiguration = new CLS_ClientConfiguration();
                CLS_EstuderConfigurationInfo oCLS_EstuderConfigurationInfo = oClientConfiguration.GetConfig();
                if (oCLS_MenuOptionInfos != null && oCLS_MenuOptionInfos.Count > 0)
                {
                    // Only the first matching option is used, and its MenuId is stored in the
                    // OptionTypeId field. If nothing matches, the configuration is left unchanged.
                    if (oCLS_EstuderConfigurationInfo.OptionTypeId != oCLS_MenuOptionInfos[0].MenuId)
                    {
                        oCLS_EstuderConfigurationInfo.OptionTypeId = oCLS_MenuOptionInfos[0].MenuId;
                        oClientConfiguration.Save(oCLS_EstuderConfigurationInfo);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("SetMenuOptionInClientConfig: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Returns the Id of the first loaded menu whose OptionName equals MenuConfig.OptionName;
        /// only when there is none, or Menus is null, does it create one through MenuBAL. Matching
        /// ignores the parent.
        /// </summary>
        public int CreateMenuItem(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, CLS_MenuInfo MenuConfig, CLS_MenuOptionInfo OptionConfig)
        {
            if (Menus != null)
            {
                CLS_MenuInfo oMenuInfo = Menus.Find(x => x.OptionName == MenuConfig.OptionName);
                if (oMenuInfo != null)
                {
                    return oMenuInfo.Id;
                }
            }
            return MenuBAL.CreateMenuItem(MenuConfig, OptionConfig);
        }

        /// <summary>
        /// Matches on caption alone against the preloaded list, regardless of ParentId. An existing
        /// entry with the same caption anywhere in the list is returned instead of a new child.
        /// </summary>
        public int CreateMenuItem(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string ProgramCode)
        {
            if (Menus != null)
            {
                CLS_MenuInfo oMenuInfo = Menus.Find(x => x.OptionName == Caption);
                if (oMenuInfo != null)
                {
                    return oMenuInfo.Id;
                }
            }
            return MenuBAL.CreateMenuItem(ParentId, Caption, Description, ProgramCode);
        }

        /// <summary>
        /// The int overload carries a numeric target such as a report or task-list Id. Its lookup
        /// is the same caption-only match, and it passes an empty final argument to CLS_MENU.
        /// </summary>
        public int CreateMenuOption(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string OptionType, int OptionId, byte[] Icon, string UrlDocumentation, string ProgramCode)
        {
            if (Menus != null)
            {
                CLS_MenuInfo oMenuInfo = Menus.Find(x => x.OptionName == Caption);
                if (oMenuInfo != null)
                {
                    return oMenuInfo.Id;
                }
            }
            return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType, OptionId, Icon, UrlDocumentation, ProgramCode, "");
        }

        /// <summary>
        /// The string overload carries an executable or integrador code plus a parameter string.
        /// Its caption-only lookup matches the other helpers.
        /// </summary>
        public int CreateMenuOption(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string OptionType, string AssemblyPath, string Parameters, byte[] Icon, string UrlDocumentacion, string ProgramCode)
        {
            if (Menus != null)
            {
                CLS_MenuInfo oMenuInfo = Menus.Find(x => x.OptionName == Caption);
                if (oMenuInfo != null)
                {
                    return oMenuInfo.Id;
                }
            }
            return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType, AssemblyPath, Parameters, Icon, UrlDocumentacion, ProgramCode, "");
        }

        /// <summary>
        /// Sets up the supplier-gap feature in four get-or-create steps: a report listing RFCs in
        /// gMaestraSAT with no matching supplier, a read-only subset over that report, a stored
        /// process that inserts the missing suppliers, and a maintenance button that runs the
        /// process and refreshes the subset.
        /// </summary>
        private void creaProcedimiento_gMaestraVSeSupplier()
        {
            CLS_MAESTRA oCLS_DATA_MAESTRA = new CLS_MAESTRA();
            // Physical table names are resolved now and concatenated into the SQL below. Because
            // the report and procedure are saved only when absent, the stored SQL keeps the names
            // from their first creation.
            String tableMaestra = oCLS_DATA_MAESTRA.GetHeaderTableName("gComprobanteSATENC");
            String tableSupplier = oCLS_DATA_MAESTRA.GetHeaderTableName("eSupplier");
            int idReporte = 0;

            String programNameREP = "rpt_gMaestraVSeSupplier";

            CLS_ReportBAL oCLS_ReportBAL = new CLS_ReportBAL();
            CLS_ReportInfo oCLS_ReportInfo = new CLS_ReportInfo();
            // Fetched by program name. A new report is built only when the lookup returns null.
            oCLS_ReportInfo = oCLS_ReportBAL.GetReport(programNameREP);
            if (oCLS_ReportInfo == null)
            {
                // The SQL lists emitter RFCs from documents whose ORIGENSAT is 'PROVEEDORES' and
                // that have no supplier row with the same RFC. The LEFT JOIN keeps unmatched rows,
                // and ES.RFC IS NULL selects them. GROUP BY gives one row per RFC, and MAX over
                // ISNULL values picks one text per column. If one RFC has streets "A" and NULL,
                // the result is "A".
                String rep001 = "SELECT DISTINCT(GM.RFCEMISORSAT) RFCGMAESTRA, MAX(GM.RAZONSOCIALEMISORSAT) RAZONSOCIALEMISORSAT, MAX(ISNULL(GCOMP.EMISORCALLESAT, '')) EMISORCALLESAT, MAX(ISNULL(GCOMP.EMISORCOLONIASAT, '')) EMISORCOLONIASAT, MAX(ISNULL(GCOMP.EMISORNOEXTERIORSAT, '')) EMISORNOEXTERIORSAT, MAX(ISNULL(GCOMP.EMISORMUNICIPIOSAT, '')) EMISORMUNICIPIOSAT, MAX(ISNULL(GCOMP.RECEPTORCODIGOPOSTALSAT, '')) RECEPTORCODIGOPOSTALSAT, MAX(ISNULL(GCOMP.EMISORESTADOSAT, '')) EMISORESTADOSAT, MAX(ISNULL(GCOMP.EMISORPAISSAT, '')) EMISORPAISSAT FROM GMAESTRASAT GM INNER JOIN " + tableMaestra + " GCOMP ON (GCOMP.IDGMAESTRASAT = GM.NUM_DOC) LEFT JOIN " + tableSupplier + " ES ON (ES.RFC = GM.RFCEMISORSAT) AND ES.NUM_DOC > 0 WHERE GM.ORIGENSAT = 'PROVEEDORES' AND ES.RFC IS NULL AND GM.NUM_DOC > 0 GROUP BY GM.RFCEMISORSAT; ";
                oCLS_ReportInfo = new CLS_ReportInfo();
                oCLS_ReportInfo.Name = programNameREP;
                oCLS_ReportInfo.Description = "Reporte para mostrar que proveedores estando en gMaestraSAT no se encuentran en el Book eSupplier.";
                oCLS_ReportInfo.ReportType = CLS_ReportInfo.eReportType.SingleReport;
                oCLS_ReportInfo.SQLStatement = rep001.ToString();
                oCLS_ReportBAL.Save(oCLS_ReportInfo, null);

                // When the save produces no positive Id, idReporte stays 0, and the new subset is
                // then linked to source 0.
                if (oCLS_ReportInfo.Id > 0)
                    idReporte = oCLS_ReportInfo.Id;
            }
            else
                idReporte = oCLS_ReportInfo.Id;

            int subsetId = 0;
            String subsetCode = "subset_gMaestraVSeSupplier";

            // CONFIGURACION DE SUBCONJUNTOS
            CLS_SubSet oCLS_SubSet = new CLS_SubSet();
            // The subset is keyed by code. A new one is read-only with no editing or new rows,
            // shows the Excel and preview buttons but no e-mail button, and takes the report as
            // its source.
            CLS_SubsetInfo oCLS_SubsetInfo = oCLS_SubSet.GetSubSetConfiguration(subsetCode);
            if (oCLS_SubsetInfo == null)
            {
                oCLS_SubsetInfo = new CLS_SubsetInfo();
                oCLS_SubsetInfo.AllowEdit = false;
                oCLS_SubsetInfo.AllowNew = false;
                oCLS_SubsetInfo.ReadOnly = true;
                oCLS_SubsetInfo.Code = subsetCode;
                oCLS_SubsetInfo.DisplayEmailButton = false;
                oCLS_SubsetInfo.DisplayExcelButton = true;
                oCLS_SubsetInfo.DisplayPreviewButton = true;
                oCLS_SubsetInfo.SourceId = idReporte;
                oCLS_SubsetInfo.SourceType = CLS_SubsetInfo.eSubSetSourceType.Report;
                oCLS_SubsetInfo.Title = "PROVEEDORES FALTANTES";
                subsetId = oCLS_SubSet.Save(oCLS_SubsetInfo);
            }
            else
                subsetId = oCLS_SubsetInfo.Id;

            int procesosId = 0;

            // PROCEDURES db
            String programName = "process_gMaestraVSeSupplier";

            CLS_ProceduresDbBAL oCLS_ProceduresDbBAL = new CLS_ProceduresDbBAL();
            // Looked up by name. The procedure, its parameter and its base update are created only
            // when the lookup returns null.
            CLS_ProceduresDbInfo oCLS_ProceduresDbInfo = oCLS_ProceduresDbBAL.GetEntityObjectsByName(programName);
            CLS_ProgramParametersBAL oCLS_ProgramParametersBAL = new CLS_ProgramParametersBAL();
            List<CLS_ProgramParametersInfo> paramList = new List<CLS_ProgramParametersInfo>();

            if (oCLS_ProceduresDbInfo == null)
            {
                // For each missing RFC, inside its own transaction, the script reads FOL_ACT as
                // the new NUM_DOC, inserts the supplier and sets FOL_ACT to NUM_DOC + 1. A FOL_ACT
                // of 41 gives NUM_DOC 41 and leaves 42. Single quotes in values become spaces, so
                // A'B is stored as A B. Razón social fills both name columns. A failing row is
                // rolled back alone and the cursor moves on. @RESULT is not declared in the
                // script; it is the output parameter registered below.
                String storedProcedure = "/* OBTENEMOS EL CONTADOR MAXIMO DE ESUPPLIER */ DECLARE @CVE_BLOQ VARCHAR(10); SET @CVE_BLOQ = (SELECT CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ = 'ESUPPLIER'); /* DECLARACION DE VARIABLES PARA USARLAS MAS ADELANTE */ DECLARE @RFC VARCHAR(20), @RAZONSOCIAL NVARCHAR(300), @CALLE NVARCHAR(500), @COLONIA NVARCHAR(300), @NOEXTERIOR NVARCHAR(300), @MUNICIPIO NVARCHAR(300), @CODIGOPOSTAL VARCHAR(100), @ESTADO NVARCHAR(300), @PAIS NVARCHAR(300), @NUM_DOC VARCHAR(10), @SQLQUERY NVARCHAR(MAX),@SQLQUERY_SUPPLIER NVARCHAR(MAX); " +
                "/* CREAMOS Y EJECUTAMOS UN QUERY DINAMICO CON LOS NOMBRES DE TABLAS ENCONTRADOS ANTERIORMENTE */ SET @SQLQUERY = 'DECLARE ESUPPLIER_MISSING CURSOR FOR SELECT DISTINCT(GM.RFCEMISORSAT) RFCGMAESTRA, MAX(ISNULL(GM.RAZONSOCIALEMISORSAT, '''')) RAZONSOCIALEMISORSAT, MAX(ISNULL(GCOMP.EMISORCALLESAT, '''')) EMISORCALLESAT, MAX(ISNULL(GCOMP.EMISORCOLONIASAT, '''')) EMISORCOLONIASAT, MAX(ISNULL(GCOMP.EMISORNOEXTERIORSAT, '''')) EMISORNOEXTERIORSAT, MAX(ISNULL(GCOMP.EMISORMUNICIPIOSAT, '''')) EMISORMUNICIPIOSAT, MAX(ISNULL(GCOMP.RECEPTORCODIGOPOSTALSAT, '''')) RECEPTORCODIGOPOSTALSAT, MAX(ISNULL(GCOMP.EMISORESTADOSAT, '''')) EMISORESTADOSAT, MAX(ISNULL(GCOMP.EMISORPAISSAT, '''')) EMISORPAISSAT FROM GMAESTRASAT GM INNER JOIN " + tableMaestra + " GCOMP ON (GCOMP.IDGMAESTRASAT = GM.NUM_DOC) LEFT JOIN " + tableSupplier + " ES ON (ES.RFC = GM.RFCEMISORSAT) AND ES.NUM_DOC > 0 WHERE GM.ORIGENSAT = ''PROVEEDORES'' AND ES.RFC IS NULL AND GM.NUM_DOC > 0 GROUP BY GM.RFCEMISORSAT;'; EXEC SP_EXECUTESQL @SQLQUERY; " +
                "/* INICIAMOS EL CURSOR*/ OPEN ESUPPLIER_MISSING; FETCH NEXT FROM ESUPPLIER_MISSING INTO @RFC, @RAZONSOCIAL, @CALLE, @COLONIA, @NOEXTERIOR, @MUNICIPIO, @CODIGOPOSTAL, @ESTADO, @PAIS; WHILE @@FETCH_STATUS = 0 BEGIN BEGIN TRY BEGIN TRANSACTION; " +
                "/* OBTENEMOS EL MAX DE NUM_DOC*/ SET @NUM_DOC = (SELECT FOL_ACT FROM DBCONF_BLOQ WHERE DES_BLOQ = 'ESUPPLIER' AND ESTATUS = 'A'); " +
                "/* INSERTAMOS EN ESUPPLIER */ SET @SQLQUERY_SUPPLIER = 'INSERT INTO " + tableSupplier + " (CVE_BLOQ, NUM_DOC, USUARIO, RFC, NOMBRECOMERCIAL, RAZONSOCIAL, CALLE, COLONIA, NOEXTERIOR, MUNICIPIO, CODIGOPOSTAL, ESTADO, PAIS) VALUES (' + @CVE_BLOQ + ', ' + @NUM_DOC + ', ''LORVAVEX'', ''' + REPLACE(@RFC,'''',' ') + ''', ''' + REPLACE(@RAZONSOCIAL,'''',' ') + ''', ''' + REPLACE(@RAZONSOCIAL,'''',' ') + ''', ''' + REPLACE(@CALLE,'''',' ') + ''', ''' + REPLACE(@COLONIA,'''',' ') + ''', ''' + REPLACE(@NOEXTERIOR,'''',' ') + ''', ''' + REPLACE(@MUNICIPIO,'''',' ') + ''', ''' + REPLACE(@CODIGOPOSTAL,'''',' ') + ''', ''' + REPLACE(@ESTADO,'''',' ') + ''', ''' + REPLACE(@PAIS,'''',' ') + ''');'; EXEC SP_EXECUTESQL @SQLQUERY_SUPPLIER; " +
                "/* ACTUALIZAMOS DBCONF_BLOQ */ UPDATE DBCONF_BLOQ SET FOL_ACT = @NUM_DOC + 1 WHERE DES_BLOQ = 'ESUPPLIER' AND ESTATUS = 'A'; " +
                "COMMIT TRANSACTION; END TRY BEGIN CATCH ROLLBACK TRANSACTION; END CATCH " +
                "FETCH NEXT FROM ESUPPLIER_MISSING INTO @RFC, @RAZONSOCIAL, @CALLE, @COLONIA, @NOEXTERIOR, @MUNICIPIO, @CODIGOPOSTAL, @ESTADO, @PAIS; END; CLOSE ESUPPLIER_MISSING; DEALLOCATE ESUPPLIER_MISSING; " +
                "SET @RESULT = 'FINALIZADO';";

                oCLS_ProceduresDbInfo = new CLS_ProceduresDbInfo();
                oCLS_ProceduresDbInfo.Code = "gMaestraVSeSupplier";
                oCLS_ProceduresDbInfo.Description = "Inserta en el Book eSupplier, proveedores faltantes que se encuentren en gMaestraSAT.";
                oCLS_ProceduresDbInfo.Name = programName;
                oCLS_ProceduresDbInfo.StoredProcedure = storedProcedure;

                procesosId = oCLS_ProceduresDbBAL.Save(oCLS_ProceduresDbInfo);

                if (procesosId > 0)
                {
                    int paramId = 0;
                    // Registers @RESULT as a read-only, non-mandatory text output with default
                    // "INICIARPROCESO". The script overwrites it with 'FINALIZADO' when the cursor
                    // is done.
                    paramId = oCLS_ProgramParametersBAL.Save(new CLS_ProgramParametersInfo() { ProcedureId = procesosId, Name = "@RESULT", Description = "Mensaje de respuesta.", FieldType = "TEXTO", Comparator = "=", DefaultValue = "INICIARPROCESO", Type = "SALIDA", EnvironmentVariable = 0, Mandatory = false, Read_Only = true });

                    oCLS_ProceduresDbInfo = oCLS_ProceduresDbBAL.GetEntityObjects(procesosId);
                    paramList = oCLS_ProgramParametersBAL.GetEntityObjectsList(paramId);
                    // Called with the reloaded procedure after its parameter exists. If the
                    // procedure save returned 0, this block is skipped and procesosId stays 0.
                    oCLS_ProceduresDbBAL.UpdateBaseStoredProcedure(oCLS_ProceduresDbInfo);
                }
            }
            else
                procesosId = oCLS_ProceduresDbInfo.Id;

            string programName2 = CLS_ButtonInfo.eProgramName.wscnbtVerfyBook.ToString();
            string programSectionName2 = CLS_ButtonInfo.eSectionProgramName.Maintenance.ToString();
            string prompt = "Actualizar Proveedores";
            CLS_Button oCLS_ButtonBAL = new CLS_Button();
            // A button is identified by program name, section and prompt together. It is created
            // only when none matches all three.
            CLS_ButtonInfo oCLS_ButtonInfo = oCLS_ButtonBAL.GetEntityObject(programName2, programSectionName2, prompt);

            if (oCLS_ButtonInfo == null)
            {
                oCLS_ButtonInfo = new CLS_ButtonInfo();
                oCLS_ButtonInfo.ProgramName = programName2;
                oCLS_ButtonInfo.ProgramSectionName = programSectionName2;
                oCLS_ButtonInfo.Prompt = prompt;
                oCLS_ButtonInfo.Description = "Proceso para sincronizar los proveedores de gMaestraSAT con el Book eSupplier";
                oCLS_ButtonInfo.ProcessType = CLS_ButtonInfo.eType.Stored;
                oCLS_ButtonInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.SP;
                oCLS_ButtonInfo.UpdateAfterExecution = true;
                oCLS_ButtonInfo.Enabled = true;
                // Links the button to the stored process through its Id as text, and to the gap
                // subset through IdConfiguracion. UpdateAfterExecution refreshes the view after
                // the process runs.
                oCLS_ButtonInfo.OptionTypeId = procesosId.ToString();
                oCLS_ButtonInfo.IdConfiguracion = subsetId;
                oCLS_ButtonInfo.Id = oCLS_ButtonBAL.Save(oCLS_ButtonInfo);
            }
        }
    }
}
