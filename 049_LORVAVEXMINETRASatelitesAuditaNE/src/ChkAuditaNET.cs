/*
 * Registers the AuditaNET module with the book framework and installs its database objects and
 * screens. GetDefaultBookStruct collects book definitions from many business-layer classes.
 * ExecuteAssemblyBookStructure opens connections, publishes them on SqlHelper.CHKConnections and
 * runs the base installer. It then runs a fixed chain of private steps for seed data, reports,
 * subsets, integrators, stored procedures, indexes, menus, ribbon, registry and the initial task
 * list, and commits once at the end. On any exception it closes the wait form, rolls back when
 * connections were published, and rethrows. The supplier-sync region links a report, a subset, a
 * procedure and a button through the ids their saves return.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Reflection;
using System.IO;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.EVRERA.Clases;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using System.Drawing;
using System.Drawing.Imaging;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;
using Microsoft.Win32;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Overrides the CLS_AssemblyStructure identity, book-structure and installation members. The
    /// base class decides when these overrides are called, but ExecuteAssemblyBookStructure calls
    /// base.ExecuteAssemblyBookStructure itself, partway through its own sequence, so work placed
    /// before that call runs before the base structures are processed.
    /// </summary>
    public class ChkAuditaNET : CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure
    {
        /// <summary>
        /// Program code passed to every GetBookStructure call, used as the ProgramCode filter of
        /// the existing-menu lookup, stamped on each created menu entry, and used for the ribbon
        /// page and its groups. It is a separate value from GetAssemblyName, which reads a resource
        /// string instead.
        /// </summary>
        public const string m_AssemblyName = "AuditaNET";
        private const string m_AssemblyDescription = "";
        /// <summary>
        /// Executable named by almost every EXE menu option and by the default entry of the initial
        /// task list. One menu option, "Comprobantes por Rango SAT", names "Guardata.exe" directly
        /// instead.
        /// </summary>
        private const string m_DefaultGuardataExe = "AuditaNET.exe";
        private const string m_DefaultIntegradorCode = "eIntegradorTrabajadores";
        public ChkAuditaNET() { }

        /// <summary>
        /// Returns the ProgramName resource rather than m_AssemblyName. FixIEBrowserEmulator
        /// appends ".exe" to this value to build its registry value name, so a change to the
        /// resource changes that name too.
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
            return "www.vendor.example";
        }

        /// <summary>
        /// Builds a new list on each call and creates a fresh business-layer instance for every
        /// entry. Structures are appended in the order written: 84 entries, because some classes
        /// contribute several. The method is not read-only: one class updates statuses before its
        /// structure is added, so each call to this method repeats that update.
        /// </summary>
        public override List<CoreFoundation.eBook.BusinessLayer.CLS_BookStructure> GetDefaultBookStruct()
        {
            List<CoreFoundation.eBook.BusinessLayer.CLS_BookStructure> BookStruct = new List<CoreFoundation.eBook.BusinessLayer.CLS_BookStructure>();

            // From here on, most SAT-side classes are followed by a class of the same role from
            // Guardata.Core.BusinessLayer, for example gComprobante, Bitacora, gMaestra, Recibo,
            // Agrupaciones and the group books. Both members of each pair are asked for their
            // structure under the same program code.
            CLS_gComproanteSAT_BAL gComprobanteSAT = new CLS_gComproanteSAT_BAL();
            BookStruct.Add(gComprobanteSAT.GetBookStructure(m_AssemblyName));

            Guardata.Core.BusinessLayer.CLS_gComprobanteBAL gComprobante = new Guardata.Core.BusinessLayer.CLS_gComprobanteBAL();
            BookStruct.Add(gComprobante.GetBookStructure(m_AssemblyName));

            CLS_Bitacora_BAL Bitacora = new CLS_Bitacora_BAL();
            BookStruct.Add(Bitacora.GetBookStructure(m_AssemblyName));

            Guardata.Core.BusinessLayer.CLS_BitacoraBAL BitacoraGuardata = new Guardata.Core.BusinessLayer.CLS_BitacoraBAL();
            BookStruct.Add(BitacoraGuardata.GetBookStructure(m_AssemblyName));

            CLS_gMaestraSAT_BAL gMaestraSAT = new CLS_gMaestraSAT_BAL();
            BookStruct.Add(gMaestraSAT.GetBookStructure(m_AssemblyName));

            Guardata.Core.BusinessLayer.CLS_gMaestraBAL gMaestraGuardata = new Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
            BookStruct.Add(gMaestraGuardata.GetBookStructure(m_AssemblyName));

            // Several default-book classes expose their structure under their own method names,
            // such as GetCompanyInfoBookStructure, GetClientsBookStructure,
            // GetEmployeeBookStructure, GetSucursalesBookStructure and GetSeriesBookStructure,
            // instead of GetBookStructure. A new entry therefore has to call whatever method its
            // class actually provides.
            CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL Compania = new CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
            BookStruct.Add(Compania.GetCompanyInfoBookStructure(m_AssemblyName));

            CLS_ReciboSAT_BAL gReciboSAT = new CLS_ReciboSAT_BAL();
            BookStruct.Add(gReciboSAT.GetBookStructure(m_AssemblyName));

            Guardata.Core.BusinessLayer.CLS_ReciboBAL gRecibo = new Guardata.Core.BusinessLayer.CLS_ReciboBAL();
            BookStruct.Add(gRecibo.GetBookStructure(m_AssemblyName));

            Guardata.Core.BusinessLayer.CLS_gTipoComprobante gTipoComprobante = new Guardata.Core.BusinessLayer.CLS_gTipoComprobante();
            BookStruct.Add(gTipoComprobante.GetBookStructure(m_AssemblyName));

            Guardata.Core.BusinessLayer.CLS_gOrigen gOrigen = new Guardata.Core.BusinessLayer.CLS_gOrigen();
            BookStruct.Add(gOrigen.GetBookStructure(m_AssemblyName));

            CLS_GeneralConfig_BAL GeneralConfig = new CLS_GeneralConfig_BAL();
            BookStruct.Add(GeneralConfig.GetBookStructure(m_AssemblyName));

            CLS_AgrupacionesSAT_BAL AgrupacionSAT = new CLS_AgrupacionesSAT_BAL();
            BookStruct.Add(AgrupacionSAT.GetBookStructure(m_AssemblyName));

            Guardata.Core.BusinessLayer.CLS_AgrupacionesBAL Agrupacion = new Guardata.Core.BusinessLayer.CLS_AgrupacionesBAL();
            BookStruct.Add(Agrupacion.GetBookStructure(m_AssemblyName));

            CLS_GruposComprobantesSAT_BAL GrupoComprobantesSAT = new CLS_GruposComprobantesSAT_BAL();
            BookStruct.Add(GrupoComprobantesSAT.GetBookStructure(m_AssemblyName));

            Guardata.Core.BusinessLayer.CLS_GruposComprobantesBAL GrupoComprobantes = new Guardata.Core.BusinessLayer.CLS_GruposComprobantesBAL();
            BookStruct.Add(GrupoComprobantes.GetBookStructure(m_AssemblyName));

            CLS_GruposNombresSAT_BAL GrupoNombreSAt = new CLS_GruposNombresSAT_BAL();
            BookStruct.Add(GrupoNombreSAt.GetBookStructure(m_AssemblyName));

            Guardata.Core.BusinessLayer.CLS_GruposNombresBAL GrupoNombre = new Guardata.Core.BusinessLayer.CLS_GruposNombresBAL();
            BookStruct.Add(GrupoNombre.GetBookStructure(m_AssemblyName));

            CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client Cliente = new CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client();
            BookStruct.Add(Cliente.GetClientsBookStructure(m_AssemblyName));

            CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL Product = new CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL();
            BookStruct.Add(Product.GetBookStructure(m_AssemblyName));

            CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL Supplier = new CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL();
            BookStruct.Add(Supplier.GetBookStructure(m_AssemblyName));

            CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductSupplier ProductSupplier = new CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductSupplier();
            BookStruct.Add(ProductSupplier.GetBookStructure(m_AssemblyName));

            CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_EmployeeBAL Employee = new CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_EmployeeBAL();
            BookStruct.Add(Employee.GetEmployeeBookStructure(m_AssemblyName));

            CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL ProductTrabajador = new CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL();
            BookStruct.Add(ProductTrabajador.GetBookStructure(m_AssemblyName));

            CLS_RegistroComprobantesDescargados_BAL RegCompo = new CLS_RegistroComprobantesDescargados_BAL();
            BookStruct.Add(RegCompo.GetBookStructure(m_AssemblyName));

            CLS_ImpuestosTrasladosBAL gImpuestosTraslados = new CLS_ImpuestosTrasladosBAL();
            BookStruct.Add(gImpuestosTraslados.GetBookStructure(m_AssemblyName));

            CLS_ImpuestosRetencionesBAL gImpuestosRetenciones = new CLS_ImpuestosRetencionesBAL();
            BookStruct.Add(gImpuestosRetenciones.GetBookStructure(m_AssemblyName));

            CLS_SucursalBAL Sucursal = new CLS_SucursalBAL();
            BookStruct.Add(Sucursal.GetSucursalesBookStructure(m_AssemblyName));

            CLS_SerieBAL Serie = new CLS_SerieBAL();
            BookStruct.Add(Serie.GetSeriesBookStructure(m_AssemblyName));

            // The two classes from the Restricciones namespace add the user-to-series and
            // user-to-branch books next to the branch and series structures added just above.
            Satelites.AuditaNET.Core.BusinessLayer.Restricciones.CLS_UserSerieBAL UserSeries = new Satelites.AuditaNET.Core.BusinessLayer.Restricciones.CLS_UserSerieBAL();
            BookStruct.Add(UserSeries.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.Restricciones.CLS_UserSucursalBAL UserSucursal = new Satelites.AuditaNET.Core.BusinessLayer.Restricciones.CLS_UserSucursalBAL();
            BookStruct.Add(UserSucursal.GetBookStructure(m_AssemblyName));

            CLS_FielTemporal_BAL FielTemp = new CLS_FielTemporal_BAL();
            BookStruct.Add(FielTemp.GetBookStructure(m_AssemblyName));

            // One instance supplies seven separate structures through GetBookStructure and
            // GetBookStructure2 to GetBookStructure7. They are added in that numeric order, so the
            // list keeps a stable position for each of them.
            CLS_ComplementosPagosSATBAL ComplementosPagosSAT = new CLS_ComplementosPagosSATBAL();
            BookStruct.Add(ComplementosPagosSAT.GetBookStructure(m_AssemblyName));
            BookStruct.Add(ComplementosPagosSAT.GetBookStructure2(m_AssemblyName));
            BookStruct.Add(ComplementosPagosSAT.GetBookStructure3(m_AssemblyName));
            BookStruct.Add(ComplementosPagosSAT.GetBookStructure4(m_AssemblyName));
            BookStruct.Add(ComplementosPagosSAT.GetBookStructure5(m_AssemblyName));
            BookStruct.Add(ComplementosPagosSAT.GetBookStructure6(m_AssemblyName));
            BookStruct.Add(ComplementosPagosSAT.GetBookStructure7(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_ResultSATProcess_BAL SATProcess = new Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_ResultSATProcess_BAL();
            BookStruct.Add(SATProcess.GetBookStructure(m_AssemblyName));

            Guardata.Core.BusinessLayer.CLS_QRCodeBAL qrCode = new CLS_QRCodeBAL();
            BookStruct.Add(qrCode.GetBookStructure(m_AssemblyName));

            // The foreign-trade complement class likewise contributes three structures from a
            // single instance, appended in numeric order.
            Satelites.AuditaNET.Core.BusinessLayer.Complementos.ComercioExterior.CLS_ComercioExteriorSAT_BAL Comextsat = new Satelites.AuditaNET.Core.BusinessLayer.Complementos.ComercioExterior.CLS_ComercioExteriorSAT_BAL();
            BookStruct.Add(Comextsat.GetBookStructure(m_AssemblyName));
            BookStruct.Add(Comextsat.GetBookStructure2(m_AssemblyName));
            BookStruct.Add(Comextsat.GetBookStructure3(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69BAL articulo69BAL = new Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69BAL();
            BookStruct.Add(articulo69BAL.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69B_BAL articulo69B_BAL = new Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69B_BAL();
            // ActualizacionNuevosEstatus runs before this class's structure is taken, so every
            // call to GetDefaultBookStruct performs that status update as a side effect of
            // gathering definitions.
            articulo69B_BAL.ActualizacionNuevosEstatus();
            BookStruct.Add(articulo69B_BAL.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_EstatusInvestigacionBAL estatusInvestigacion = new Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_EstatusInvestigacionBAL();
            BookStruct.Add(estatusInvestigacion.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_HistorialVerificacionArticulo69BAL historialVerA69 = new Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_HistorialVerificacionArticulo69BAL();
            BookStruct.Add(historialVerA69.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_HistorialEstatusInvestigacionArticulo69BAL historialEstatus = new Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_HistorialEstatusInvestigacionArticulo69BAL();
            BookStruct.Add(historialEstatus.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_Solicitud_BAL SATWSSolicitud = new Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_Solicitud_BAL();
            BookStruct.Add(SATWSSolicitud.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_Verificacion_BAL SATWSVerificacion = new Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_Verificacion_BAL();
            BookStruct.Add(SATWSVerificacion.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_Descarga_BAL SATWSDescarga = new Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_Descarga_BAL();
            BookStruct.Add(SATWSDescarga.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_SatCfdiDiario_BAL Sat_Cfdi = new Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_SatCfdiDiario_BAL();
            BookStruct.Add(Sat_Cfdi.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_ConfigERP_BAL ConfigERP = new Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_ConfigERP_BAL();
            BookStruct.Add(ConfigERP.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagosERP_BAL PagosERP = new Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagosERP_BAL();
            BookStruct.Add(PagosERP.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_SupplierERP_BAL SupplierERP = new Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_SupplierERP_BAL();
            BookStruct.Add(SupplierERP.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.Articulo69.Digitalizador.CLS_Digitalizador_BAL Digitalizador_BAL = new Satelites.AuditaNET.Core.BusinessLayer.Articulo69.Digitalizador.CLS_Digitalizador_BAL();
            BookStruct.Add(Digitalizador_BAL.GetBookStructure(m_AssemblyName));

            Guardata.Core.BusinessLayer.CLS_gMaestraObservaciones_BAL GMaestraObservaciones = new Guardata.Core.BusinessLayer.CLS_gMaestraObservaciones_BAL();
            BookStruct.Add(GMaestraObservaciones.GetBookStructure(m_AssemblyName));

            Guardata.Core.BusinessLayer.CLS_Conf_Import_SPBAL Confim = new Guardata.Core.BusinessLayer.CLS_Conf_Import_SPBAL();
            BookStruct.Add(Confim.GetBookStructure(m_AssemblyName));

            CLS_ImpuestoProductoBAL ImpuestoProducto = new CLS_ImpuestoProductoBAL();
            BookStruct.Add(ImpuestoProducto.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagoConciliado_BAL PagoConciliado = new Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagoConciliado_BAL();
            BookStruct.Add(PagoConciliado.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_ExclusionesREP_BAL ExclusionesREP = new Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_ExclusionesREP_BAL();
            BookStruct.Add(ExclusionesREP.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_ProveedoresFactorajeERP_BAL ProveedoresFactoraje_BAL = new Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_ProveedoresFactorajeERP_BAL();
            BookStruct.Add(ProveedoresFactoraje_BAL.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.ContabilidadElectronica.CLS_BalanzaComprobacion_BAL BalanzaComprobacion_BAL = new Satelites.AuditaNET.Core.BusinessLayer.ContabilidadElectronica.CLS_BalanzaComprobacion_BAL();
            BookStruct.Add(BalanzaComprobacion_BAL.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.ContabilidadElectronica.CLS_CatalogoCuenta_BAL CatalogoCuenta_BAL = new Satelites.AuditaNET.Core.BusinessLayer.ContabilidadElectronica.CLS_CatalogoCuenta_BAL();
            BookStruct.Add(CatalogoCuenta_BAL.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_ConciliacionManualREP_BAL ConciliacionManualRep_BAL = new Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_ConciliacionManualREP_BAL();
            BookStruct.Add(ConciliacionManualRep_BAL.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_ClavesDiesel_BAL ClavesDiesel_BAL = new Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_ClavesDiesel_BAL();
            BookStruct.Add(ClavesDiesel_BAL.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL CuotaAnualDiesel_BAL = new Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL();
            BookStruct.Add(CuotaAnualDiesel_BAL.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaDiesel_BAL CuotaDiesel_BAL = new Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaDiesel_BAL();
            BookStruct.Add(CuotaDiesel_BAL.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_FormaDePagoDiesel_BAL FormaDePagoDiesel_BAL = new Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_FormaDePagoDiesel_BAL();
            BookStruct.Add(FormaDePagoDiesel_BAL.GetBookStructure(m_AssemblyName));

            CLS_AddendaNumOrden_BAL AddendaNumOrden_BAL = new CLS_AddendaNumOrden_BAL();
            BookStruct.Add(AddendaNumOrden_BAL.GetBookStructure(m_AssemblyName));

            CLS_ValesDeDespensa_BAL ValesDeDespensa_BAL = new CLS_ValesDeDespensa_BAL();
            BookStruct.Add(ValesDeDespensa_BAL.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BussinesLayer.CLS_EstadoDeCuentaCombustibleBAL EstadoDeCuentaCombustible_Bal = new Satelites.AuditaNET.Core.BussinesLayer.CLS_EstadoDeCuentaCombustibleBAL();
            BookStruct.Add(EstadoDeCuentaCombustible_Bal.GetBookStructure(m_AssemblyName));

            CLS_ACuentaTerceros_BAL ACuentaTerceros_BAL = new CLS_ACuentaTerceros_BAL();
            BookStruct.Add(ACuentaTerceros_BAL.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_FieldsImport_BAL FieldsImport_BAL = new Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_FieldsImport_BAL();
            BookStruct.Add(FieldsImport_BAL.GetBookStructure(m_AssemblyName));

            CLS_TipoRelacionCFDI_BAL TipoRelacionCFDI_BAL = new CLS_TipoRelacionCFDI_BAL();
            BookStruct.Add(TipoRelacionCFDI_BAL.GetBookStructure(m_AssemblyName));

            CLS_UUIDRelacionadoCFDI_BAL UUIDRelacionadoCFDI_BAL = new CLS_UUIDRelacionadoCFDI_BAL();
            BookStruct.Add(UUIDRelacionadoCFDI_BAL.GetBookStructure(m_AssemblyName));

            // This class and CLS_BloqueoDescargas_BAL further down take a constructor string; an
            // empty string is passed because only their structure definition is needed here.
            Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_FailsImport_BAL FailsImport_BAL = new Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_FailsImport_BAL("");
            BookStruct.Add(FailsImport_BAL.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.Complementos.ImpLocal.CLS_ImpuestosLocalesBAL ImpLoc_BAL = new Satelites.AuditaNET.Core.BusinessLayer.Complementos.ImpLocal.CLS_ImpuestosLocalesBAL();
            BookStruct.Add(ImpLoc_BAL.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.Complementos.ImpLocal.CLS_RetencionesLocalesBAL RetLoc_BAL = new Satelites.AuditaNET.Core.BusinessLayer.Complementos.ImpLocal.CLS_RetencionesLocalesBAL();
            BookStruct.Add(RetLoc_BAL.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.Complementos.ImpLocal.CLS_TrasladosLocalesBAL TraLoc_BAL = new Satelites.AuditaNET.Core.BusinessLayer.Complementos.ImpLocal.CLS_TrasladosLocalesBAL();
            BookStruct.Add(TraLoc_BAL.GetBookStructure(m_AssemblyName));

            CLS_BloqueoDescargas_BAL BloqueoDescargas_BAL = new CLS_BloqueoDescargas_BAL("");
            BookStruct.Add(BloqueoDescargas_BAL.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.CatalogosCFDI.CLS_CFDIClaveProdServBAL CFDIClaveProdServBAL = new Satelites.AuditaNET.Core.BusinessLayer.CatalogosCFDI.CLS_CFDIClaveProdServBAL();
            BookStruct.Add(CFDIClaveProdServBAL.GetBookStructure(m_AssemblyName));

            Satelites.AuditaNET.Core.BusinessLayer.CatalogosCFDI.CLS_CFDIUsoCfdiBAL CLS_CFDIUsoCfdiBAL = new Satelites.AuditaNET.Core.BusinessLayer.CatalogosCFDI.CLS_CFDIUsoCfdiBAL();
            BookStruct.Add(CLS_CFDIUsoCfdiBAL.GetBookStructure(m_AssemblyName));
            // The caller receives the complete list. Entries that a later step expects, such as
            // the gMaestra, Bitacora and comprobante books altered in
            // ExecuteAssemblyBookStructure, come from this list.
            return BookStruct;
        }

        /// <summary>
        /// Returns the base installer's result only after every later step has succeeded and the
        /// connections are committed. Any failure becomes an exception prefixed
        /// "ExecuteAssemblyBookStructure:". The return of 0 at the end is reached only when the
        /// connection check finds nothing opened.
        /// </summary>
        public override int ExecuteAssemblyBookStructure()
        {
            CLS_CHKConnections CHKConnections = new CLS_CHKConnections();
            int result = 0;
            try
            {
                // Opening connections inside the try means a failure here also lands in the catch.
                // However, the rollback there depends on SqlHelper.CHKConnections, which is
                // assigned only after this call returns.
                CHKConnections.StartConnectionsAndTransactions();
                // Reflection reads every public instance property of the connection holder. All
                // returns true when each value is null, and also when the type has no public
                // properties, so the block runs only when at least one property holds a value. For
                // example, with two properties where one is set and the other is null, All is
                // false, the negation is true, and the setup proceeds.
                if (!CHKConnections.GetType().GetProperties().All(p => p.GetValue(CHKConnections) == null))
                {
                    // Publishes the opened connections on the static SqlHelper.CHKConnections. The
                    // catch block tests this static field before calling CloseWithRollBack on the
                    // local instance.
                    SqlHelper.CHKConnections = CHKConnections;


                    // Opens the DevExpress wait form over a new hidden Form. The final false
                    // argument tells DevExpress not to throw if a wait form is already open.
                    // CreaIndicesATablas makes the same call again later.
                    DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(new System.Windows.Forms.Form(), typeof(WaitForm1), true, true, false);
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Verificando estructuras...");
                    // Adds the BackupFrecuency column before the base installer runs. The method
                    // rethrows with a "RequiredColumns:" prefix, so a failure here aborts the
                    // whole setup and rolls it back.
                    RequiredColumns();
                    // This value is what the method returns on success; every step after it
                    // affects only side effects and whether an exception is thrown.
                    result = base.ExecuteAssemblyBookStructure();

                    // The QR-code column change runs right after the base structures are processed
                    // and before the default data is seeded.
                    Guardata.Core.BusinessLayer.CLS_QRCodeBAL.AlterTableFieldQRCode();
                    //Metodo para agregar nuevos datos por default.
                    fillDefaultDataSource();

                    // Runs a single helper in CLS_Funciones; any exception from it propagates to
                    // the catch block below.
                    Ayudas();

                    //Funciones estandarizadas.
                    verifyDefaultReport();
                    // Runs after the first verifyDefaultReport pass. Subsets are set up before
                    // integrators, stored procedures and functions, in that fixed order.
                    verifyDefaultSubsets();
                    verifyDefaultIntegrador();
                    // verifyDefaultStoredProcedures runs here and again after AltergComprobanteENC
                    // further down. Every procedure check in it is therefore requested twice per
                    // setup run.
                    verifyDefaultStoredProcedures();//verifica los pre y post procesos.
                    verifyDefaultFunctions();

                    // Dashboards are set up before the menu is built. verifyAuditaNETMenu later
                    // looks them up by name to create its DASHBOARD options.
                    verifyDashboards();
                    // Stores the missing-suppliers report, subset, procedure and button; see the
                    // region at the end of the class.
                    creaProcedimiento_gMaestraVSeSupplier();

                    // Second call to verifyDefaultReport in the same run. It requests the same
                    // reports again after dashboards and the supplier-sync objects exist.
                    verifyDefaultReport();
                    //Metodo verifica estructuras
                    Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_SATProcess_BAL SATProcessBAL = new Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_SATProcess_BAL();
                    // Creates the SAT process tables before the gMaestra and Bitacora alterations
                    // that follow.
                    SATProcessBAL.CreateTablesSATProcess();

                    /*Alteraciones del book gMaestra*/
                    new CLS_gMaestraSAT_BAL().AltergMaestra();
                    // The SAT-side and Guardata-side gMaestra and Bitacora alterations run as
                    // pairs, SAT first in each pair.
                    new Guardata.Core.BusinessLayer.CLS_gMaestraBAL().AltergMaestra();
                    new CLS_Bitacora_BAL().AltergBitacora();
                    new Guardata.Core.BusinessLayer.CLS_BitacoraBAL().AltergBitacora();
                    // The wait form may have been closed by this point, so it is shown again if
                    // needed. The next check then only sets the description when the form is
                    // actually visible.
                    if (!DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        DevExpress.XtraSplashScreen.SplashScreenManager.Default.ShowWaitForm();
                    }

                    if (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Alterando gComprobanteENC...");
                    }
                    CLS_gComproanteSAT_BAL m_CLS_gComproanteSAT_BAL = new CLS_gComproanteSAT_BAL();
                    // Alters the comprobante header table. Stored procedures are checked again
                    // right after this, once the header has its new shape.
                    m_CLS_gComproanteSAT_BAL.AltergComprobanteENC();
                    //Metodo que verifica la existen los procesos pre/post.
                    verifyDefaultStoredProcedures();

                    // Shows its own wait form and, in its finally block, closes the wait form if
                    // it is visible. After this returns, the later description updates apply only
                    // when some form is visible again.
                    CreaIndicesATablas();

                    Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_EstatusInvestigacionBAL estatusInvestigacionBAL = new Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_EstatusInvestigacionBAL();
                    // Default investigation statuses are installed before the status history
                    // defaults on the next lines.
                    estatusInvestigacionBAL.InstallDefaultValues();

                    Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_HistorialEstatusInvestigacionArticulo69BAL historialEstatus = new Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_HistorialEstatusInvestigacionArticulo69BAL();
                    historialEstatus.InstallDefaultValues();

                    //Metodo que verifica y crea el menu del sistema
                    if (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Verificando el menú...");
                    }
                    // The menu is built after reports and dashboards because several options store
                    // their ids. The ribbon follows because its groups refer to menu captions
                    // created here.
                    verifyAuditaNETMenu();
                    verifyAuditaNETRibbon();
                    // The boolean result is ignored; InstallBackgroundImage returns true whenever
                    // it completes.
                    InstallBackgroundImage();
                    new Guardata.Core.BusinessLayer.CLS_PermissionBAL().VerifyAuditaNetPermissions();
                    // Writes to the current user's registry. An access failure throws and rolls
                    // back all the database work done so far.
                    FixIEBrowserEmulator();

                    Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_ResultSATProcess_BAL Result = new Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_ResultSATProcess_BAL();
                    // Creates the mail template through the SAT process result class;
                    // CLS_Articulo69BAL and CLS_Articulo69B_BAL check their own templates further
                    // down.
                    Result.CreateMailTemplate();
                    // Errors from the gMaestraSAT script are swallowed inside the method, so this
                    // step never stops the setup.
                    AltergMaestraSATNUM_DOCs();

                    Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_Verificacion_BAL Verificacion_BAL = new Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_Verificacion_BAL();
                    Verificacion_BAL.AlterFieldsBySQL();

                    // Closes the wait form before the remaining steps. Those steps run without
                    // progress text, and the catch checks again before closing anything.
                    if (DevExpress.XtraSplashScreen.SplashScreenManager.Default != null)
                    {
                        if (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                        {
                            DevExpress.XtraSplashScreen.SplashScreenManager.CloseForm();
                        }
                    }


                    // Must run after verifyAuditaNETMenu, because it searches for the "Procesos
                    // Iniciales" LISTA option that the menu step creates.
                    SetMenuOptionInClientConfig();

                    CLS_GeneralConfig_BAL GCBal = new CLS_GeneralConfig_BAL();


                    // Called with true unconditionally on every setup run, regardless of the value
                    // currently stored.
                    GCBal.UpdateFieldVisualizarResumen(true);


                    new Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69BAL().VerifyMailTemplate();

                    new Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69B_BAL().VerifyMailTemplate();

                    // The Articulo69 and Articulo69B template calls come after their mail-template
                    // checks, one class at a time.
                    new Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69BAL().GetOrCreateTemplateArticulo69();

                    new Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69B_BAL().GetOrCreateTemplateArticulo69B();

                    Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_ExclusionesREP_BAL ExclusionesREP = new Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_ExclusionesREP_BAL();
                    // Alters the REP exclusion columns, which belong to the ERP books added in
                    // GetDefaultBookStruct.
                    ExclusionesREP.AlterColumns();

                    // Each payment-complement check uses a new CLS_ComplementosPagosSATBAL
                    // instance. The tax-factor alteration runs before the four field checks for
                    // payments, related documents, retentions and transfers.
                    new CLS_ComplementosPagosSATBAL().AlterTipoFactorANDTasaOCuota();
                    new CLS_ComplementosPagosSATBAL().CheckFieldsPagosPagosSAT();
                    new CLS_ComplementosPagosSATBAL().CheckFieldsDoctoRelacionadoSAT();
                    new CLS_ComplementosPagosSATBAL().CheckFieldsPagosRetencionSAT();
                    new CLS_ComplementosPagosSATBAL().CheckFieldsPagosTrasladoSAT();

                    // Imports the CFDI-use catalog from Excel on every run; any import failure
                    // aborts and rolls back the setup.
                    new Satelites.AuditaNET.Core.BusinessLayer.CatalogosCFDI.CLS_CFDIUsoCfdiBAL().ImportFromExcel();

                    // The last database step before commit; its field checks run after every
                    // alteration above.
                    VerifyFields();


                    // The single commit point. Nothing done since StartConnectionsAndTransactions
                    // is committed unless every step above returned normally.
                    CHKConnections.CloseWithCommit();
                    return result;
                }
            }
            catch (Exception Ex)
            {
                // Closes the wait form on failure only if DevExpress reports one visible, so an
                // error that happens after it was already closed does not try to close it twice.
                if (DevExpress.XtraSplashScreen.SplashScreenManager.Default != null && DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                {
                    DevExpress.XtraSplashScreen.SplashScreenManager.CloseForm();
                }

                // Tests the static field but rolls back the local instance. If connections were
                // never published, no rollback is attempted here.
                if (SqlHelper.CHKConnections != null) { CHKConnections.CloseWithRollBack(); }
                // Only the message is carried forward, prefixed with the method name; the original
                // exception is not attached as InnerException, so its stack trace is lost to
                // callers.
                throw new Exception(string.Format("ExecuteAssemblyBookStructure: {0}", Ex.Message));
            }
            // Reached only when the property check above finds every value null. The success path
            // returns inside the try and the failure path throws, so here the result is still 0.
            return result;
        }

        public void Ayudas()
        {
            Satelites.AuditaNET.Core.Funciones.CLS_Funciones funciones = new Funciones.CLS_Funciones();
            // Public so that code outside this class can rerun the filtered-origin help setup on
            // its own; it opens no connection of its own.
            funciones.AyudaOrigenFiltradoSinNomina();
        }

        private void RequiredColumns()
        {
            try
            {
                //Se valida que la tabla dbCONFIG99 cuente con la columna 'BackupFrecuency' que ha
                //sido creada recientemente.
                SqlHelper.ExecuteNonQuery("IF NOT EXISTS(SELECT 1 FROM sys.columns WHERE Name = N'BackupFrecuency' AND Object_ID = Object_ID(N'dbCONFIG99')) BEGIN ALTER TABLE[dbCONFIG99] ADD[BackupFrecuency] INT NOT NULL DEFAULT(1) END",
                                              LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString);
            }
            catch (Exception Ex)
            {
                throw new Exception(string.Format("RequiredColumns: {0}", Ex.Message));
            }
        }
        //Metodo que verifica los subsets por defaults.
        private void verifyDefaultSubsets()
        {
            //Subconjunto de Bitacora de comprobantes.
            new CLS_Bitacora_BAL().GetOrCreateBitacoraSubset(0);
            //Subconjunto de Bitacora de Recibos.
            new Guardata.Core.BusinessLayer.CLS_BitacoraBAL().GetOrCreateBitacoraSubset(1);

            // Default subsets for product-supplier, product, product-worker, worker and employee
            // books are requested in this order. Each uses a new instance of a
            // CLS_AdditionalComponentsBAL nested class or of CLS_EmployeeBAL.
            new Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eProductSupplier().GetOrCreateDefaultSubset();
            new Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eProduct().GetOrCreateDefaultSubset();
            new Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eProductTrabajador().GetOrCreateDefaultSubset();
            new Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eTrabajador().GetOrCreateDefaultSubset();
            new CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_EmployeeBAL().GetOrCreateDefaultSubset();

            Guardata.Core.BusinessLayer.Complementos.CLS_RecepcionPagosBAL BalRecepcionPagos = new Guardata.Core.BusinessLayer.Complementos.CLS_RecepcionPagosBAL();
            // Two payment subsets are requested with the same first argument 1, one for
            // "Proveedores" and one for "Clientes". The returned objects are used immediately on
            // the next lines, so each call must return a non-null subset.
            CLS_SubsetInfo m_subsetInfo1 = BalRecepcionPagos.GetOrCreateSubsetGenericPagosProveedoresClientes(1, "Proveedores");
            CLS_SubsetInfo m_subsetInfo2 = BalRecepcionPagos.GetOrCreateSubsetGenericPagosProveedoresClientes(1, "Clientes");
            // Visual buttons are attached using the ids just returned, so supplier and client
            // payment subsets each receive their own button set.
            BalRecepcionPagos.AddBotonesVisualesToSubsetPagosProveedoresClientes(m_subsetInfo1.Id, 1);
            BalRecepcionPagos.AddBotonesVisualesToSubsetPagosProveedoresClientes(m_subsetInfo2.Id, 1);

            CLS_EmployeeSAT_BAL Employee = new CLS_EmployeeSAT_BAL();
            // The nómina-by-worker subset is fetched or created first, and its Id is passed
            // straight to addButontoSubset.
            Employee.addButontoSubset(Employee.GetOrCreateDefaultSubsetNominaXTrabajador().Id);

            Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_ResultSATProcess_BAL resultSATProcess_BAL = new Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_ResultSATProcess_BAL();
            resultSATProcess_BAL.GetOrCreateDefaultSubset();

            Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_ProveedoresFactorajeERP_BAL proveedoresFactoraje = new Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_ProveedoresFactorajeERP_BAL();
            proveedoresFactoraje.GetOrCreateDefaultSubset();

            Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_ClavesDiesel_BAL clavesDiesel_BAL = new Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_ClavesDiesel_BAL();
            // The four diesel subset calls here are repeated at the end of
            // verifyDefaultIntegrador, which runs right after this method. Each diesel subset is
            // therefore requested twice per setup run.
            clavesDiesel_BAL.GetOrCreateDefaultSubset();

            Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL cuotaAnualDiesel_BAL = new Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL();
            cuotaAnualDiesel_BAL.GetOrCreateDefaultSubset();

            Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaDiesel_BAL cuotaDiesel_BAL = new Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaDiesel_BAL();
            cuotaDiesel_BAL.GetOrCreateDefaultSubset();

            Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_FormaDePagoDiesel_BAL formaDePagoDiesel_BAL = new Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_FormaDePagoDiesel_BAL();
            formaDePagoDiesel_BAL.GetOrCreateDefaultSubset();


        }
        //Metodo que verifica los integradores por defaults.
        private void verifyDefaultIntegrador()
        {
            /*Configuracion para el integrador Proveedores*/
            CLS_Proveedores_BAL supplier = new CLS_Proveedores_BAL();
            // The supplier integrador setup runs in order: view, then default subset with buttons,
            // and then, further down, integrador buttons. The client setup follows the same order.
            supplier.getOrCreateDefaultView();


            // The Id of the subset returned by createDefaultSubset receives the supplier buttons;
            // the client branch does the same with its own subset.
            supplier.addButontoSubset(supplier.createDefaultSubset().Id);

            CLS_Clientes_BAL client = new CLS_Clientes_BAL();
            client.getOrCreateDefaultView();


            client.addButontoSubset(client.createDefaultSubset().Id);


            // The supplier component is typed as the base CLS_SupplierBAL but created as the
            // eSupplier nested class. GetOrCreateDefaultIntegrador is called once per button
            // method, four times for suppliers and four for clients.
            CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL supplierComponent = new Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eSupplier();
            supplier.addButon2Integrador(supplierComponent.GetOrCreateDefaultIntegrador().Id);
            supplier.addButon2IntegradorDetalle(supplierComponent.GetOrCreateDefaultIntegrador().Id);
            supplier.addProductsSupplierButon2Integrador(supplierComponent.GetOrCreateDefaultIntegrador().Id);
            supplier.addProductsSupplierButon2IntegradorDetalle(supplierComponent.GetOrCreateDefaultIntegrador().Id);
            /*Configuracion para el integrador Clientes*/
            CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client client1 = new Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eClient();
            client.addButon2Integrador(client1.GetOrCreateDefaultIntegrador().Id);
            client.addButon2IntegradorDetalle(client1.GetOrCreateDefaultIntegrador().Id);
            client.addProductsClientButon2Integrador(client1.GetOrCreateDefaultIntegrador().Id);
            client.addProductsClientButon2IntegradorDetalle(client1.GetOrCreateDefaultIntegrador().Id);


            CLS_EmployeeSAT_BAL Employee = new CLS_EmployeeSAT_BAL();
            // The employee buttons are added only when an integrador comes back. Inside that
            // branch, the subset looked up by the code "eSubconjuntoEmployee" has its Id read
            // without a null check.
            CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo Integrador = Employee.GetOrCreateDefaultIntegrador();
            if (Integrador != null)
            {
                Employee.AddButtonNominaToSubset(new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet().GetSubSetConfiguration("eSubconjuntoEmployee").Id);
                Employee.AddButtonEmployeeToIntegrador(Integrador.Id);
            }
            // Product subsets for clients and suppliers are requested after the integrador
            // buttons, using the same instances created at the start of this method.
            client.getOrCreateProductClientSubset();
            supplier.getOrCreateProductSupplierSubset();

            Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_ClavesDiesel_BAL clavesDiesel_BAL = new Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_ClavesDiesel_BAL();
            clavesDiesel_BAL.GetOrCreateDefaultSubset();

            Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL cuotaAnualDiesel_BAL = new Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL();
            cuotaAnualDiesel_BAL.GetOrCreateDefaultSubset();

            Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaDiesel_BAL cuotaDiesel_BAL = new Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaDiesel_BAL();
            cuotaDiesel_BAL.GetOrCreateDefaultSubset();

            Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_FormaDePagoDiesel_BAL formaDePagoDiesel_BAL = new Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_FormaDePagoDiesel_BAL();
            formaDePagoDiesel_BAL.GetOrCreateDefaultSubset();
        }
        private void fillDefaultDataSource()
        {
            // Seeds default rows for origins, comprobante types, both grouping books, general
            // configuration, paper configuration, ERP configuration and two diesel catalogs. It
            // runs after the base structure step in ExecuteAssemblyBookStructure.
            new CLS_gOrigen().FillDefaulDataBase();
            new CLS_gTipoComprobante().FillDefaulDataBase();
            new CLS_AgrupacionesSAT_BAL().FillDefaulDataBase();
            new Guardata.Core.BusinessLayer.CLS_AgrupacionesBAL().FillDefaulDataBase();
            CLS_GeneralConfig_BAL GeneralConfig = new CLS_GeneralConfig_BAL();

            GeneralConfig.FillDefaultDAtabase();

            Satelites.AuditaNET.Core.BusinessLayer.Paper.CLS_ConfPaper_BAL ConfPaper_BAL = new Satelites.AuditaNET.Core.BusinessLayer.Paper.CLS_ConfPaper_BAL();
            ConfPaper_BAL.FillDefaultDAtabase();

            Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_ConfigERP_BAL ConfigERP = new Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_ConfigERP_BAL();
            ConfigERP.FillDefaultDatabase();

            Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_ClavesDiesel_BAL clavesDiesel_BAL = new Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_ClavesDiesel_BAL();
            clavesDiesel_BAL.FillDefaultDatabase();

            Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_FormaDePagoDiesel_BAL formaDePagoDiesel_BAL = new Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_FormaDePagoDiesel_BAL();
            formaDePagoDiesel_BAL.FillDefaultDatabase();

            // The import-fields CSV and the product/service key defaults come last in the seeding
            // order; the key index is created later in CreaIndicesATablas.
            new Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_FieldsImport_BAL().ImportarCSV();

            new Satelites.AuditaNET.Core.BusinessLayer.CatalogosCFDI.CLS_CFDIClaveProdServBAL().InsertDefaultRecords();
        }

        private void verifyAuditaNETMenu()
        {
            try
            {
                // A single lookup, filtered by ParentId 0 and this module's program code, supplies
                // the Menus list that every CreateMenuItem and CreateMenuOption call below
                // searches. Entries created during this run are not added to that list.
                CLS_MenuInfo Query = new CLS_MenuInfo();
                Query.ParentId = 0;
                Query.ProgramCode = m_AssemblyName;
                CLS_MENU MenuBAL = new CLS_MENU();

                List<CLS_MenuInfo> Menus = MenuBAL.FindBy(Query);
                CoreFoundation.eBOOK.BusinessLayer.CLS_Book BookBAL = new CoreFoundation.eBOOK.BusinessLayer.CLS_Book();
                CLS_SubSet SubsetBAL = new CLS_SubSet();
                // Subset.Id is read when building the "Trabajadores" option, so this lookup must
                // return a configuration. A null here throws, and the catch at the end rethrows
                // with only the message.
                CLS_IntegradorConfigInfo Subset = new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL().GetEntityObject("eIntegradorEmployee");
                // Builds the tree top-down: each call returns the id of a found or created entry,
                // and that id becomes the ParentId of the next level. For example, the root id
                // feeds "Configuración", whose id feeds "Inicializa Sistema", under which the
                // wizard option is placed.
                int AuditaNetMenuId = CreateMenuItem(MenuBAL, Menus, 0, m_AssemblyName, "", m_AssemblyName);
                //Configuracion
                int MenuId = CreateMenuItem(MenuBAL, Menus, AuditaNetMenuId, "Configuración", "", m_AssemblyName);

                int InitSystem_OptionId = CreateMenuItem(MenuBAL, Menus, MenuId, "Inicializa Sistema", "", m_AssemblyName);
                // EXE options store the executable in m_DefaultGuardataExe and a parameter string
                // that begins "&USR &PASS" followed by an option code. These strings are saved
                // exactly as written here, so an unchanged option on an existing install keeps its
                // stored parameters.
                int Wizard_OptionId = CreateMenuOption(MenuBAL, Menus, InitSystem_OptionId, "Asistente de Configuración", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAD",
                                                       Properties.Resources.Configuration_Wizard.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);

                int SetupData_OptionId = CreateMenuItem(MenuBAL, Menus, MenuId, "Configuración Básica", "", m_AssemblyName);
                int CompanyData_OptionId = CreateMenuOption(MenuBAL, Menus, SetupData_OptionId, "Datos de la Empresa", "", "EXE", string.Format("{0}", m_DefaultGuardataExe),
                                                            "&USR &PASS ANAC", Properties.Resources.datos_dela_empresa.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int ConfigGeneral = CreateMenuOption(MenuBAL, Menus, SetupData_OptionId, "Configuración General", "", "EXE", string.Format("{0}", m_DefaultGuardataExe),
                                                              "&USR &PASS ANAD", Properties.Resources.configuracion_general.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);

                int AdvanceSetupData_OptionId = CreateMenuItem(MenuBAL, Menus, MenuId, "Configuración Avanzada", "", m_AssemblyName);
                // Options are matched by caption alone, regardless of parent. An existing entry
                // with the same caption anywhere in the fetched list is returned instead of a new
                // option being created under this parent.
                int SatClassification_OptionId = CreateMenuOption(MenuBAL, Menus, AdvanceSetupData_OptionId, "Catalogo de Clasificaciones SAT", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANCH", Properties.Resources.catalogode_clasificacion_sat.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int ConfigFiel_OptionId = CreateMenuOption(MenuBAL, Menus, AdvanceSetupData_OptionId, "Configuración FIEL", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANBF", Properties.Resources.configuracion_fiel.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);

                //Operacion
                int OperationMenuItem = CreateMenuItem(MenuBAL, Menus, AuditaNetMenuId, "Operación", "", m_AssemblyName);
                int DailyMenuItem = CreateMenuItem(MenuBAL, Menus, OperationMenuItem, "Diaria", "", m_AssemblyName);
                int DownloadMenuItem = CreateMenuItem(MenuBAL, Menus, DailyMenuItem, "Descarga", "", m_AssemblyName);
                int AnalysisMetadataOptionId = CreateMenuOption(MenuBAL, Menus, DownloadMenuItem, "Analisis Metadatos vs Descargados", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANDJ", Properties.Resources.analisis_metados_descargados.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int DownloadNavigatorOptionId = CreateMenuOption(MenuBAL, Menus, DownloadMenuItem, "Descarga por navegador SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAA", Properties.Resources.descarga_por_navegador.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int Import2000OptionId = CreateMenuOption(MenuBAL, Menus, DownloadMenuItem, "Importación <2000 SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBL", Properties.Resources.importacion_2000.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int DowloadResumeItem = CreateMenuOption(MenuBAL, Menus, DownloadMenuItem, "Resumen de descargas", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCA", Properties.Resources.resumen_de_descargas.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);

                int HugeDownload_MenuID = CreateMenuItem(MenuBAL, Menus, DailyMenuItem, "Descarga Masiva", "", m_AssemblyName);
                int SendSolicitudOptionId = CreateMenuOption(MenuBAL, Menus, HugeDownload_MenuID, "Envio de Solicitud", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCM", Properties.Resources.envio_de_solicitud.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                // Some parameter strings carry trailing numeric arguments after the code, such as
                // " 1 0" or " 1 0 1 0". One ends with a space; it is stored with that space.
                int MonitorSolicitudOptionId = CreateMenuOption(MenuBAL, Menus, HugeDownload_MenuID, "Monitor de Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCN 1 0", Properties.Resources.monitor_solicitudes.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int MonitorMultiCforSolicitudOptionId = CreateMenuOption(MenuBAL, Menus, HugeDownload_MenuID, "Monitor Multiempresa", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCZ 1 0", Properties.Resources.monitor_multiempresa.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int DownloadImportSolicitudOptionId = CreateMenuOption(MenuBAL, Menus, HugeDownload_MenuID, "Descarga e Importación", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCO 1 0", Properties.Resources.Descarga_e_importacion.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int DowloadSolicitudOptionId = CreateMenuOption(MenuBAL, Menus, HugeDownload_MenuID, "Descarga Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANDA 1 0 1 0", Properties.Resources.descarga_de_solicitudes.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int ImportSolictudOptionId = CreateMenuOption(MenuBAL, Menus, HugeDownload_MenuID, "Importación Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANDB 1 0 1 0 ", Properties.Resources.importacion_solicitudes.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int DowloadPackageOptionId = CreateMenuOption(MenuBAL, Menus, HugeDownload_MenuID, "Paquetes Descargados", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCV", Properties.Resources.paq_down.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);

                // "Historial de Solicitudes" is placed under the Descarga item, not under Descarga
                // Masiva, even though it is created after the Descarga Masiva options.
                int ProccessmonitorMenuItem = CreateMenuOption(MenuBAL, Menus, DownloadMenuItem, "Historial de Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCQ", Properties.Resources.historial_de_solicitudes.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);

                int MetadataMenuItem = CreateMenuItem(MenuBAL, Menus, DailyMenuItem, "Metadatos", "", m_AssemblyName);
                int AnalysisMetadataOption = CreateMenuOption(MenuBAL, Menus, MetadataMenuItem, "Análisis de Metadatos", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCT", Properties.Resources.analisis_de_metadatos.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int DownloadStatusOptionid = CreateMenuOption(MenuBAL, Menus, MetadataMenuItem, "Fechas Analizadas", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCU", Properties.Resources.fechas_analizadas.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);

                int CancellationMenuItem = CreateMenuItem(MenuBAL, Menus, DailyMenuItem, "Cancelaciones", "", m_AssemblyName);
                int VerifyCancellationOptionId = CreateMenuOption(MenuBAL, Menus, CancellationMenuItem, "Verificación Cancelados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBQ", Properties.Resources.verificacion_cancelados_sat.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);

                int CatalogosMenuItem = CreateMenuItem(MenuBAL, Menus, OperationMenuItem, "Catálogos", "", m_AssemblyName);
                int SupplierCatalog = CreateMenuOption(MenuBAL, Menus, CatalogosMenuItem, "Clientes", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAM", Properties.Resources.clientes.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int ClientCatalog = CreateMenuOption(MenuBAL, Menus, CatalogosMenuItem, "Proveedores", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAK", Properties.Resources.proveedores.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                // This option is of type INTEGRADOR: its path is the integrador code
                // "eIntegradorEmployee" and its parameters end with the integrador configuration
                // id, turned into text.
                int IntregradorTrabajadores = CreateMenuOption(MenuBAL, Menus, CatalogosMenuItem, "Trabajadores", "", "INTEGRADOR", "eIntegradorEmployee", string.Format("&USR &PASS {0}", Subset.Id.ToString()), Properties.Resources.trabajadores.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int ProductCatalog = CreateMenuOption(MenuBAL, Menus, CatalogosMenuItem, "Productos", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAN", Properties.Resources.productos.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int SupplierProductCatalog = CreateMenuOption(MenuBAL, Menus, CatalogosMenuItem, "Rel. productos por Proveedor", "Relación productos por proveedor", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAÑ", Properties.Resources.productos_por_proveedor.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int EmployeePercepDeductionCatalog = CreateMenuOption(MenuBAL, Menus, CatalogosMenuItem, "Perc. y Ded. por Trabajador", "Percepciones y deducciones por trabajador", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAO", Properties.Resources.percepciones_y_deducciones.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);

                //Reportes
                int ReportMenuId = CreateMenuItem(MenuBAL, Menus, AuditaNetMenuId, "Reportes", "", m_AssemblyName);
                //Items de submenu reportes operativos.
                int ReportOperationalItem = CreateMenuItem(MenuBAL, Menus, ReportMenuId, "Operativos", "", m_AssemblyName);

                // The caption "Auditoría" is also used under Gerenciales below. The item overload
                // matches on caption and parent, so the two stay distinct entries.
                int AuditMenuItem = CreateMenuItem(MenuBAL, Menus, ReportOperationalItem, "Auditoría", "", m_AssemblyName);
                int AuditOption = CreateMenuOption(MenuBAL, Menus, AuditMenuItem, "Auditar", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAI", Properties.Resources.Auditar.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int OptionOption = CreateMenuOption(MenuBAL, Menus, AuditMenuItem, "Auditar Nómina", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANEJ", Properties.Resources.auditar_nomina.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);

                int CFDIMenuId = CreateMenuItem(MenuBAL, Menus, ReportOperationalItem, "CFDI", "", m_AssemblyName);
                int CFDIReportOption_1 = CreateMenuOption(MenuBAL, Menus, CFDIMenuId, "Comprobantes Importados SAT", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAB", Properties.Resources.comprobantes_importados_sat.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                // Only this option targets "Guardata.exe" with a "GBE" code, instead of the
                // module's own executable.
                int CFDIReportRangoOption = CreateMenuOption(MenuBAL, Menus, CFDIMenuId, "Comprobantes por Rango SAT", "", "EXE", "Guardata.exe", "&USR &PASS GBE 1", Properties.Resources.comprobantes_rango.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int CFDIReportCanceladosOption = CreateMenuOption(MenuBAL, Menus, CFDIMenuId, "Comprobantes Cancelados SAT", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANCG 1", Properties.Resources.comprobantes_cancelados.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int CFDIReportAnualOption = CreateMenuOption(MenuBAL, Menus, CFDIMenuId, "Resumen Anual SAT", "", "EXE", string.Format("{0}", m_DefaultGuardataExe), "&USR &PASS ANAG", Properties.Resources.resumen_anual_sat.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                // Uses the integer overload: a REPORTE option stores the id that
                // CLS_ReportBAL.GetId returns for "AuditaNET_FacturasDetallado". That report is
                // requested earlier in the setup sequence, before the menu is built.
                int CFDIReportFacturasDetalladoOption = CreateMenuOption(MenuBAL, Menus, CFDIMenuId, "Facturas Detallado", "", "REPORTE", new CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL().GetId("AuditaNET_FacturasDetallado"), Properties.Resources.reporte_anual_productos_sat.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);

                int CFDIReportPagosOption = CreateMenuItem(MenuBAL, Menus, ReportOperationalItem, "Pagos", "", m_AssemblyName);
                int CFDIComprobantesPagosOption = CreateMenuOption(MenuBAL, Menus, CFDIReportPagosOption, "Comprobantes con pagos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBR 1", Properties.Resources.comprobantes_de_pago.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int CFDIComplementosDePagoEmitidosOption = CreateMenuOption(MenuBAL, Menus, CFDIReportPagosOption, "Complementos de Pagos Emitidos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBY", Properties.Resources.complementos_pago_emitidos.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int CFDIComplementosDePagoRecibidosOption = CreateMenuOption(MenuBAL, Menus, CFDIReportPagosOption, "Complementos de Pagos Recibidos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBX", Properties.Resources.complementos_pago_recibidos.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int CFDIResumenAnualPagosOption = CreateMenuOption(MenuBAL, Menus, CFDIReportPagosOption, "Resumen Anual de Pagos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBS 1", Properties.Resources.resumenanual_de_pagos.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);

                int CFDINominaMenuItem = CreateMenuItem(MenuBAL, Menus, ReportOperationalItem, "Nómina", "", m_AssemblyName);
                int CFDINominaImportada = CreateMenuOption(MenuBAL, Menus, CFDINominaMenuItem, "Nóminas Importadas SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANFD 1", Properties.Resources.nominas_importadas_sat.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int CFDIReportRecibosDuplicadosOption = CreateMenuOption(MenuBAL, Menus, CFDINominaMenuItem, "Recibos de Nóminas Duplicados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBV", Properties.Resources.recibo_de_nomina_duplicados.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int CFDIReportRecibosOption = CreateMenuOption(MenuBAL, Menus, CFDINominaMenuItem, "Recibos de Nóminas Detallados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBW", Properties.Resources.recibos_nomina_detallados.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int PercepcionDeduccionSumarizados = CreateMenuOption(MenuBAL, Menus, CFDINominaMenuItem, "Per. y Ded. sumarizados", "Percepciones y deducciones, Busqueda Fecha Pago", "EXE", m_DefaultGuardataExe, "&USR &PASS ANEW", Properties.Resources.per_ded_sumarizados.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);

                int CalculosFiscalesMenuItem = CreateMenuItem(MenuBAL, Menus, ReportOperationalItem, "Impuestos", "", m_AssemblyName);
                // Gets or creates the IVA refund report inline and stores its id.
                // verifyDefaultReport also calls the same static method earlier in the run.
                int OptionCalculoDevIVA = CreateMenuOption(MenuBAL, Menus, CalculosFiscalesMenuItem, "Reporte Devolución IVA SAT", "", "REPORTE", CLS_Reports_BAL.GetOrCreateReportedevoluciónIVASAT(), Properties.Resources.reporte_devolucion_iva_sar.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);


                //Reportes gerenciales
                int ManagementReportMenuId = CreateMenuItem(MenuBAL, Menus, ReportMenuId, "Gerenciales", "", m_AssemblyName);

                int DashboardMenuItemId = CreateMenuItem(MenuBAL, Menus, ManagementReportMenuId, "Auditoría", "", m_AssemblyName);
                // DASHBOARD options store ids looked up by dashboard name. verifyDashboards runs
                // before this method in ExecuteAssemblyBookStructure and requests those dashboards
                // first.
                int ClaveProductoServicioOption = CreateMenuOption(MenuBAL, Menus, DashboardMenuItemId, "Dashboard Clave Producto Servicio", "Claves de producto/servicio SAT", "DASHBOARD", new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DashboardBAL().GetId("Dashboard_AN_ClaveProductoServicio"), Properties.Resources.product_service.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int TotalUsoCFDIOption = CreateMenuOption(MenuBAL, Menus, DashboardMenuItemId, "Dashboard Usos de CFDI General", "Dashboard sobre Uso CFDI", "DASHBOARD", new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DashboardBAL().GetId("Dashboard_AN_Uso_CFDI_General"), Properties.Resources.cfdi_general.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int IncidenciasUsoCFDIOption = CreateMenuOption(MenuBAL, Menus, DashboardMenuItemId, "Dashboard Uso de CFDI Incidencias", "Dashboard sobre Uso CFDI & Regimen Fiscal", "DASHBOARD", new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DashboardBAL().GetId("Dashboard_AN_Uso_CFDI_Incidencias"), Properties.Resources.cfdi_incidencias.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int ResumenParcialidadesIngOption = CreateMenuOption(MenuBAL, Menus, DashboardMenuItemId, "Dashboard CFDI Ingreso Parci...", "Resumen de Parcialidades - Ingreso", "DASHBOARD", new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DashboardBAL().GetId("Dashboard_AN_CFDI_Parcialidades_Ingreso"), Properties.Resources.cfdi_recibido.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int ResumenParcialidadesEgrOption = CreateMenuOption(MenuBAL, Menus, DashboardMenuItemId, "Dashboard CFDI Egreso Parcia...", "Resumen de Parcialidades - Egreso", "DASHBOARD", new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DashboardBAL().GetId("Dashboard_AN_CFDI_Parcialidades_Egreso"), Properties.Resources.cfdi_emitido.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);

                int CFDIReportMenuItem = CreateMenuItem(MenuBAL, Menus, ManagementReportMenuId, "CFDI", "", m_AssemblyName);
                int OptionReporteEmpVsSatAnual = CreateMenuOption(MenuBAL, Menus, CFDIReportMenuItem, "Reporte Empresa vs SAT Anual", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCX", Properties.Resources.reporte_empresa_vs_sat_anual.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int OptionReportAnualClienteProveedor = CreateMenuOption(MenuBAL, Menus, CFDIReportMenuItem, "Reporte Anual Cliente/Proveedor SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAR", Properties.Resources.reporte_anual_clienteproveedor.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int CFDIReporte8020Client = CreateMenuOption(MenuBAL, Menus, CFDIReportMenuItem, "Reporte Clientes 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAS", Properties.Resources.client_80_20.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int CFDIReporte8020Supplier = CreateMenuOption(MenuBAL, Menus, CFDIReportMenuItem, "Reporte Proveedores 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAT", Properties.Resources.reporte_proveedores8020.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int CFDIReporteVentas = CreateMenuOption(MenuBAL, Menus, CFDIReportMenuItem, "Reporte Ventas Anual", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAU", Properties.Resources.report_vent.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int CFDIReporteCompras = CreateMenuOption(MenuBAL, Menus, CFDIReportMenuItem, "Reporte Compras Anual", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAV", Properties.Resources.reporte_compras_anual.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int CFDIReporteIngresosVsEgresos = CreateMenuOption(MenuBAL, Menus, CFDIReportMenuItem, "Reporte Ingresos vs. Egresos", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAW", Properties.Resources.ingr_egre.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int CFDIReporteVentasxProducto = CreateMenuOption(MenuBAL, Menus, CFDIReportMenuItem, "Reporte Ventas por Producto 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAX", Properties.Resources.report_ven_80.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int CFDIReporteComprasxProducto = CreateMenuOption(MenuBAL, Menus, CFDIReportMenuItem, "Reporte Compras por Producto 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAY", Properties.Resources.report_comp_80.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);
                int CFDIReporteProductosAnual = CreateMenuOption(MenuBAL, Menus, CFDIReportMenuItem, "Reporte Anual de Productos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBB", Properties.Resources.reporte_anual_productos_sat.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);

                // These three gerencial items are created with no options under them.
                int CFDIReportPagosMenuItem = CreateMenuItem(MenuBAL, Menus, ManagementReportMenuId, "Pagos", "", m_AssemblyName);
                int CFDINominaMenuItemg = CreateMenuItem(MenuBAL, Menus, ManagementReportMenuId, "Nómina", "", m_AssemblyName);
                int CalculosFiscalesMenuItemg = CreateMenuItem(MenuBAL, Menus, ManagementReportMenuId, "Impuestos", "", m_AssemblyName);

                //Procesos
                int ProccessMenuItem = CreateMenuItem(MenuBAL, Menus, AuditaNetMenuId, "Procesos", "", m_AssemblyName);
                int OptionTablesItem = CreateMenuOption(MenuBAL, Menus, ProccessMenuItem, "Verificación de tablas", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAE", Properties.Resources.verificacion_tablas.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);

                // The task list is created or updated first, and its id becomes the target of the
                // LISTA option. SetMenuOptionInClientConfig later finds that option through this
                // id.
                int InitialProccessItem = CreateOrUpdateInitialTaskList();
                int OptionInitialProccessItem = CreateMenuOption(MenuBAL, Menus, ProccessMenuItem, "Procesos Iniciales", "", "LISTA", InitialProccessItem, Properties.Resources.procesos_iniciales.ConvertImageToByteArray(ImageFormat.Png), "", m_AssemblyName);

                // Runs after the tree is built, so the parameter rewrite covers entries created in
                // this run as well as older ones.
                RepairMenu();
            }
            catch (Exception Ex)
            {
                // Rethrows with the message alone, without a method prefix or InnerException.
                // ExecuteAssemblyBookStructure then wraps it again.
                throw new Exception(Ex.Message);
            }
        }
        private void RepairMenu()
        {
            try
            {
                StringBuilder SQLStatement = new StringBuilder();
                // Rewrites only rows whose PARAM01 is exactly "&USR &PASS GAW 1" and whose
                // ProgramCode is 'Auditanet'. For example, such a row ends up with "&USR &PASS
                // ANFD 1" and AuditaNET.exe, the same parameters the "Nóminas Importadas SAT"
                // option is created with. Rows already rewritten no longer match, so a rerun
                // changes nothing.
                SQLStatement.AppendLine("update dbDBFILE01 set PARAM01='&USR &PASS ANFD 1', ARCHIVO01='AuditaNET.exe' where PARAM01='&USR &PASS GAW 1' and ProgramCode='Auditanet'");
                SqlHelper.ExecuteNonQuery(SQLStatement.ToString(), LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString);
            }
            catch (Exception Ex)
            {
                throw new Exception(string.Format("RepairMenu: {0}", Ex.Message));
            }
        }
        private void verifyAuditaNETRibbon()
        {
            int tabId, grpId;
            List<string> ItemsName;
            CLS_RibbonConfiguration RibbonBAL = new CLS_RibbonConfiguration();

            try
            {
                // All ribbon work is skipped when CONFIG.LicenseSerial equals the literal compared
                // here; with any other serial the page and groups are rebuilt on each run.
                if (LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseSerial != "AAAA-BBBB-CCC0-0000")
                {
                    tabId = RibbonBAL.RibbonAddPage(m_AssemblyName, m_AssemblyName);
                    // The page id returned on the previous line is reused for every group
                    // operation below; groups named "Básico" and "Configuración" are removed from
                    // it first.
                    RibbonBAL.RibbonFixGroupProgramCode(tabId, m_AssemblyName);

                    RibbonBAL.RibbonCleanObsoleteGroup(tabId, "Básico", m_AssemblyName);
                    RibbonBAL.RibbonCleanObsoleteGroup(tabId, "Configuración", m_AssemblyName);

                    // The second argument sets the group's position: 0 for "Descarga" and 1 for
                    // "Reportes".
                    grpId = RibbonBAL.RibbonAddGroup(tabId, 0, "Descarga", m_AssemblyName);
                    ItemsName = new List<string>();
                    // Item names must match menu captions created in verifyAuditaNETMenu, for
                    // example "Envio de Solicitud" and "Resumen Anual SAT". Renaming a menu
                    // caption needs the same change here.
                    ItemsName.Add("Analisis Metadatos vs Descargados");
                    ItemsName.Add("Importación <2000 SAT");
                    ItemsName.Add("Envio de Solicitud");
                    RibbonBAL.RibbonAddItems(grpId, ItemsName, m_AssemblyName);
                    // The same ItemsName list is passed to RibbonRemoveMissingItems for the group
                    // just filled. Each group's list is built fresh before its own calls.
                    RibbonBAL.RibbonRemoveMissingItems(grpId, ItemsName);

                    grpId = RibbonBAL.RibbonAddGroup(tabId, 1, "Reportes", m_AssemblyName);
                    ItemsName = new List<string>();
                    ItemsName.Add("Auditar");
                    ItemsName.Add("Comprobantes Importados SAT");
                    ItemsName.Add("Resumen Anual SAT");
                    ItemsName.Add("Resumen Anual de Pagos SAT");
                    RibbonBAL.RibbonAddItems(grpId, ItemsName, m_AssemblyName);
                    RibbonBAL.RibbonRemoveMissingItems(grpId, ItemsName);

                    // Empty groups are removed last, after both groups have had items added and
                    // pruned.
                    RibbonBAL.RibbonRemoveEmptyGroups(tabId);
                }
            }
            catch (Exception Ex)
            {
                throw new Exception(Ex.Message);
            }
        }
        private bool InstallBackgroundImage()
        {
            // The image is written next to the current working directory, not the executable
            // folder, so launching from another directory writes and installs a second copy there.
            const string FileName = "auditanetBackgroundv001.png";
            string BackgroundPath = System.IO.Path.Combine(Environment.CurrentDirectory, FileName);
            CLS_ClientConfiguration ConfigurationBAL = new CLS_ClientConfiguration();
            CLS_EstuderConfigurationInfo ConfigurationInfo = ConfigurationBAL.GetConfig();
            bool changeConfigFile = false;
            if (ConfigurationInfo != null)
            {
                // The client configuration's ImageName is compared against these older file names.
                // For example, "auditanetBackgroundv001.png" does not contain
                // "auditanetBackground.png" because "v001" comes before ".png". The current name
                // therefore never triggers a rewrite, but a path holding "minetra.jpg" does.
                string[] configFile = { "minetra.jpg", "auditanetBackground.png" };
                // An empty or "Basic" theme is replaced and saved before the image check,
                // independent of whether the image changes.
                if (string.IsNullOrWhiteSpace(ConfigurationInfo.Theme) || ConfigurationInfo.Theme.Equals("Basic"))
                {
                    ConfigurationInfo.Theme = "Office 2019 White";
                    ConfigurationBAL.Save(ConfigurationInfo);
                }
                foreach (string item in configFile)
                {
                    if (!string.IsNullOrWhiteSpace(ConfigurationInfo.ImageName))
                    {
                        if (ConfigurationInfo.ImageName.Contains(item))
                        {
                            changeConfigFile = true;
                            break;
                        }
                    }
                }
            }
            // The single | evaluates both operands. The resource image is written when the file is
            // missing or the configured name matched an old file; otherwise an existing file is
            // left as it is.
            if (!File.Exists(BackgroundPath) | changeConfigFile)
            {
                byte[] Image = Properties.Resources.auditanetBackground.ConvertImageToByteArray(ImageFormat.Png);
                LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(BackgroundPath, Image);
            }
            // Installs the image whenever the file exists, including when it was already present
            // and nothing was rewritten.
            if (File.Exists(BackgroundPath))
            {
                ConfigurationBAL.InstallBackgroundImage(BackgroundPath);
            }
            return true;
        }
        //Metodo que verifica los reporter por defaults.
        private void verifyDefaultReport()
        {
            // The print formats for SAT and Guardata comprobantes and receipts are requested
            // first; the CLS_Reports_BAL calls that follow each use a new instance.
            new CLS_gComproanteSAT_BAL().GetOrCreateDefaultFormatPrint();
            new Guardata.Core.BusinessLayer.CLS_gComprobanteBAL().GetOrCreateDefaultFormatPrint();
            new CLS_ReciboSAT_BAL().GetOrCreateDefaultFormatPrint();
            new Guardata.Core.BusinessLayer.CLS_ReciboBAL().GetOrCreateDefaultFormatPrint();
            new CLS_Reports_BAL().getOrCreateReportProducts();
            new CLS_Reports_BAL().CreateProductsCube();
            new CLS_Reports_BAL().GetOrCreateResumenMensual();
            new CLS_Reports_BAL().GetOrCreateResumenAnual();
            new CLS_Reports_BAL().GetOrCreateResumenAnualPagos();
            new CLS_Reports_BAL().GetOrCreateResumenAnualPagos2();
            new CLS_Reports_BAL().GetOrCreateReporteAuditoria();
            new CLS_Reports_BAL().getOrCreateReportComparativoClient();
            new CLS_Reports_BAL().getOrCreateReportComparativoSupplier();
            new CLS_Reports_BAL().GetOrCreateUpdatePaymentId();
            new CLS_Reports_BAL().GetOrCreateReporteAuditoria2();
            new CLS_Reports_BAL().GetOrCreateResumenMensualCancelados();

            CLS_gMaestraBAL gMaestraBAL = new CLS_gMaestraBAL();
            // The same gMaestraBAL instance serves every generic report request below, and the
            // first argument passed to each of them is 1.
            gMaestraBAL.GetOrCreateGetGenericPayments(1);

            // These field-name objects are created once and passed to the generic builders that
            // accept them, so each builder receives the same set of column-name holders.
            Satelites.AuditaNET.Core.EntityObjects.CLS_gMaestraSATFieldNames gMaestraFields = new Satelites.AuditaNET.Core.EntityObjects.CLS_gMaestraSATFieldNames();
            Satelites.AuditaNET.Core.EntityObjects.CLS_gComprobanteSATFieldNames gComprobanteFields = new Satelites.AuditaNET.Core.EntityObjects.CLS_gComprobanteSATFieldNames();
            Satelites.AuditaNET.Core.EntityObjects.CLS_gComprobanteDetalleSATFieldNames gComprobanteDetalleFields = new Satelites.AuditaNET.Core.EntityObjects.CLS_gComprobanteDetalleSATFieldNames();
            Satelites.AuditaNET.Core.EntityObjects.CLS_RecbioSATFieldNames gReciboeFields = new Satelites.AuditaNET.Core.EntityObjects.CLS_RecbioSATFieldNames();
            Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_PagoSATFieldsName PagosFields = new Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_PagoSATFieldsName();
            Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_DoctoRelacionadoSATFieldsName DoctoFields = new Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_DoctoRelacionadoSATFieldsName();

            gMaestraBAL.GetOrCreateGetGenericRecibosDuplicados(1, gMaestraFields, gComprobanteFields, gReciboeFields);
            gMaestraBAL.GetOrCreateGetGenericGetNominaExcel(1, gMaestraFields, gComprobanteFields, gReciboeFields);
            // Payment reports are requested twice with the same field objects: once for
            // "Proveedores" and once for "Clientes". The facturas-pagos pair further down follows
            // the same pattern.
            gMaestraBAL.GetOrCreateGenericPagosProveedoresClientes(1, "Proveedores", gMaestraFields, PagosFields, DoctoFields);
            gMaestraBAL.GetOrCreateGenericPagosProveedoresClientes(1, "Clientes", gMaestraFields, PagosFields, DoctoFields);
            gMaestraBAL.GerCreateGenericComprobantes(1, gMaestraFields, gComprobanteFields);
            new CLS_Reports_BAL().GetOrCreateReporteAuditoria3();
            gMaestraBAL.GetOrCreateGetReporteFacturasDetallado(1, gMaestraFields, gComprobanteFields, gComprobanteDetalleFields);
            gMaestraBAL.GetOrCreateGetReporteFacturasResumen(1, gMaestraFields, gComprobanteFields);
            gMaestraBAL.GetOrCreateGetReporteGetVentasCliente_100(1, gMaestraFields, gComprobanteFields);
            gMaestraBAL.GetOrCreateGetReporteGetComprasProveedor_100(1, gMaestraFields, gComprobanteFields);
            gMaestraBAL.GetOrCreateGetReporteGetComprasProducto_100(1, gMaestraFields, gComprobanteFields, gComprobanteDetalleFields);
            gMaestraBAL.GetOrCreateGetReporteGetVentasProducto_100(1, gMaestraFields);
            gMaestraBAL.GetOrCreateGetReporteGetFacturasDuplicadas(1, gMaestraFields);
            gMaestraBAL.GetOrCreateGetReporteVentasAnualGeneric(1, gMaestraFields, gComprobanteFields);
            gMaestraBAL.GetOrCreateGetReporteComprasAnualGeneric(1, gMaestraFields, gComprobanteFields);
            gMaestraBAL.GetOrCreateReportVentasCliente8020Generic(1, gMaestraFields);
            gMaestraBAL.GetOrCreateReportComprasProveedores8020Generic(1, gMaestraFields, gComprobanteFields);
            gMaestraBAL.GetOrCreateReportComprasProductos8020Generic(1, gMaestraFields, gComprobanteFields, gComprobanteDetalleFields);
            gMaestraBAL.GetOrCreateReportIngresosVsEgresosGeneric(1);
            gMaestraBAL.GetOrCreateReportVentasProducto8020Generic(1, gMaestraFields, gComprobanteDetalleFields);
            gMaestraBAL.GetOrCreateReportProductsAnual2Generic(1, gMaestraFields, gComprobanteFields, gComprobanteDetalleFields);
            gMaestraBAL.GetCreateClientSupplierCube(1, gMaestraFields);
            gMaestraBAL.GetOrCreateReportDashBoardEmpresasVsSATAnual();
            gMaestraBAL.GetOrCreateGenericFacturasPagosProveedoresClientes(1, "Proveedores", gMaestraFields, PagosFields, DoctoFields);
            gMaestraBAL.GetOrCreateGenericFacturasPagosProveedoresClientes(1, "Clientes", gMaestraFields, PagosFields, DoctoFields);
            new CLS_Reports_BAL().GetOrCreateReporteAuditoriaFenreVik();
            new CLS_Reports_BAL().GetOrCreateReporteComprobantesDetalladoSAT();
            new CLS_Reports_BAL().GetOrCreateReporteAuditoriaNomina();
            new CLS_Reports_BAL().GetOrCreateReporteAuditoriaConImpuestos();
            new CLS_ReciboSAT_BAL().GetOrCreateReportReporteNominasImportadasSAT();

            Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagoConciliado_BAL pagoConciliado = new Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagoConciliado_BAL();
            // The four ERP payment reports come from one CLS_PagoConciliado_BAL instance; its
            // conciliation procedures are checked in verifyDefaultStoredProcedures.
            pagoConciliado.GetOrCreateReportPagosERPConciliados();
            pagoConciliado.GetOrCreateReportPagosERPNoEmitidos();
            pagoConciliado.GetOrCreateReportPagosERPEstatusRFC();
            pagoConciliado.GetOrCreateReportFacturasERPNoEmitidosComplementarios();

            Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaDiesel_BAL cuotaDiesel_BAL = new Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaDiesel_BAL();
            Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL cuotaIVA = new Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL();
            cuotaDiesel_BAL.GetOrCreateReportCalculoDiesel();
            cuotaIVA.GetOrCreateReportCalculoDieselAnual();

            // A static call on CLS_Reports_BAL. The menu step calls it again to obtain the report
            // id for the "Reporte Devolución IVA SAT" option.
            CLS_Reports_BAL.GetOrCreateReportedevoluciónIVASAT();

            Satelites.AuditaNET.Core.BusinessLayer.ContabilidadElectronica.CLS_CatalogoCuenta_BAL CatalogoCuenta_BAL = new Satelites.AuditaNET.Core.BusinessLayer.ContabilidadElectronica.CLS_CatalogoCuenta_BAL();
            CatalogoCuenta_BAL.GetOrCreateReportCatalogoCuenta();

            Satelites.AuditaNET.Core.BusinessLayer.ContabilidadElectronica.CLS_BalanzaComprobacion_BAL BalanzaComprobacion_BAL = new Satelites.AuditaNET.Core.BusinessLayer.ContabilidadElectronica.CLS_BalanzaComprobacion_BAL();
            BalanzaComprobacion_BAL.GetOrCreateReportBalanzaComprobacion();

            // The dashboard source reports are requested at the end. On the first pass they come
            // before verifyDashboards; the second pass repeats them afterwards.
            new CLS_Reports_BAL().GetOrCreateReportDashboardCFDIParcialidades();
            new CLS_Reports_BAL().GetOrCreateReportDashboardUsoCFDI();
            new CLS_Reports_BAL().GetOrCreateReporteDashBoardReporteClaveProductoServicio();
        }
        private void verifyDashboards()
        {
            ///Metodo para generar Dashboards basicos.
            CLS_DashboardDefaultBAL DashboardDefault = new CLS_DashboardDefaultBAL();

            //Accion para Visualizar PDF o XML cuando se da clic a un UUID en el reporte.
            DashboardDefault.AddProcessVisualizarPDFandXMLxUUID(DashboardDefault.GetOrCreateDashCFDIParcialidades("Clientes"));
            // Each dashboard is fetched or created and its result passed straight to
            // AddProcessVisualizarPDFandXMLxUUID. Both the "Clientes" and "Proveedores"
            // parcialidades dashboards and both UsoCFDI variants, "1" and "2", are handled.
            DashboardDefault.AddProcessVisualizarPDFandXMLxUUID(DashboardDefault.GetOrCreateDashCFDIParcialidades("Proveedores"));
            DashboardDefault.AddProcessVisualizarPDFandXMLxUUID(DashboardDefault.GetOrCreateDashUsoCFDI("1"));
            DashboardDefault.AddProcessVisualizarPDFandXMLxUUID(DashboardDefault.GetOrCreateDashUsoCFDI("2"));
            DashboardDefault.AddProcessVisualizarPDFandXMLxUUID(DashboardDefault.GetOrCreateIngresosxClaveProductoServicio());

            new Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL();
        }
        //Metodo que verifica los stored procedures por default.
        private void verifyDefaultStoredProcedures()
        {
            // Receipt procedures are checked on the SAT side first, then on the Guardata side,
            // then the report procedures.
            new CLS_ReciboSAT_BAL().VerifyDefaultStored();
            new Guardata.Core.BusinessLayer.CLS_ReciboBAL().VerifyDefaultStored();
            new CLS_Reports_BAL().VerifyDefaultProcedures();

            Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagosERP_BAL pagoerp = new Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagosERP_BAL();
            // One CLS_PagosERP_BAL instance checks its default stored procedures plus six named
            // ones in a fixed sequence.
            pagoerp.VerifyDefaultStored();
            pagoerp.VerifyStoredProcedureComparativa();
            pagoerp.VerifyStoredProcedurePagosSAT();
            pagoerp.VerifyStoredProcedurePagosERPNoEmitidos();
            pagoerp.VerifyStoredProcedureFacturasNoEmitidosComplementarios();
            pagoerp.VerifyStoredProcedureResumidoAnualPagos();
            pagoerp.VerifyStoredProcedureERPPagosEjecutivo();

            Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagoConciliado_BAL pagoconciliado = new Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagoConciliado_BAL();
            // The conciliation procedures for payments and partial payments are checked before the
            // class's own default set.
            pagoconciliado.VerifyStoredProcedureConciliacionPagosSAT();
            pagoconciliado.VerifyStoredProcedureConciliacionPagosParcialidadSAT();
            pagoconciliado.verifyDefaultStoredProcedures();

            CLS_gMaestraSAT_BAL gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
            // The gMaestraSAT comprobantes procedure is checked last, after the ERP and
            // conciliation procedures.
            gMaestraSAT_BAL.VerifyStoredProcedureComprobantesSAT();
        }
        private void verifyDefaultFunctions()
        {
            // Function checks for receipts come before gMaestra; both use the Guardata business
            // layer.
            new Guardata.Core.BusinessLayer.CLS_ReciboBAL().VerifyDefaultFunctions();
            new Guardata.Core.BusinessLayer.CLS_gMaestraBAL().VerifyDefaultFunctions();
        }
        private void AltergMaestraSATNUM_DOCs()
        {
            try
            {
                // Runs the script held in the resources against the book connection string,
                // passing 3600 as the third argument. Any exception is caught and dropped, so a
                // failing script leaves no trace and the setup continues.
                SqlHelper.ExecuteDatatable(Properties.Resources.script_gMaestraSAT_NUM_DOCs, LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK, 3600);
            }
            catch (Exception)
            {
            }
        }
        private bool FixIEBrowserEmulator()
        {
            // Opens the current user's FEATURE_BROWSER_EMULATION key for writing and creates it
            // when OpenSubKey returns null. That way SetValue below always has a key to write to.
            RegistryKey oKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\\Microsoft\\Internet Explorer\\Main\\FeatureControl\\FEATURE_BROWSER_EMULATION", true);

            if (oKey == null)
            {
                oKey = Registry.CurrentUser.CreateSubKey("SOFTWARE\\Microsoft\\Internet Explorer\\Main\\FeatureControl\\FEATURE_BROWSER_EMULATION");
            }
            // Writes 9000 as a DWORD under the value name GetAssemblyName() plus ".exe". The
            // method returns true whenever it completes; registry errors throw to the caller.
            oKey.SetValue(string.Format("{0}.exe", GetAssemblyName()), 9000, RegistryValueKind.DWord);
            oKey.Close();
            return true;
        }
        private void CreaIndicesATablas()
        {
            try
            {
                // Opens the wait form again; the false argument avoids an exception if one is
                // already open. Each later description update is guarded by checks on Default and
                // visibility.
                DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(new System.Windows.Forms.Form(), typeof(WaitForm1), true, true, false);
                if (DevExpress.XtraSplashScreen.SplashScreenManager.Default != null)
                {
                    if (!DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        DevExpress.XtraSplashScreen.SplashScreenManager.Default.ShowWaitForm();
                    }
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Creando los índices para las tablas...");
                }
                CLS_gComproanteSAT_BAL GcompSAT = new CLS_gComproanteSAT_BAL();
                // Index creation order: gMaestra id index, CFDI relation index, two receipt
                // indexes, four gMaestraSAT indexes, the product index, and the product/service
                // key index.
                GcompSAT.CreateIdgMaestraIndex();

                if (DevExpress.XtraSplashScreen.SplashScreenManager.Default != null)
                {
                    if (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Creando indice relacion NC...");
                    }
                }
                GcompSAT.CreateIndexComprobanteCFDIRelacionado();

                CLS_ReciboSAT_BAL ReciboSAT = new CLS_ReciboSAT_BAL();
                ReciboSAT.CreateIdComprobanteIndex();
                ReciboSAT.CreateClaveNominaIndex();

                CLS_gMaestraSAT_BAL GmaestraSAT = new CLS_gMaestraSAT_BAL();
                CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL _Producto = new CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL();
                GmaestraSAT.CreateAnioMesOrigenIndex();
                if (DevExpress.XtraSplashScreen.SplashScreenManager.Default != null)
                {
                    if (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Resumen Anual...");
                    }
                }
                GmaestraSAT.CreateResumenAnualIndex();
                if (DevExpress.XtraSplashScreen.SplashScreenManager.Default != null)
                {
                    if (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Comprobantes Importados...");
                    }
                }
                GmaestraSAT.CreateComprobantesImportadosIndex();
                if (DevExpress.XtraSplashScreen.SplashScreenManager.Default != null)
                {
                    if (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Comprobantes Con Pago...");
                    }
                }
                GmaestraSAT.CreateComprobantesConPagoIndex();

                if (DevExpress.XtraSplashScreen.SplashScreenManager.Default != null)
                {
                    if (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Productos...");
                    }
                }

                // The product index receives CONN_STRING_BOOK explicitly as its connection string.
                _Producto.CreateIndexProductosNUM_DOCAndClave(LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK);

                Satelites.AuditaNET.Core.BusinessLayer.CatalogosCFDI.CLS_CFDIClaveProdServBAL ClaveProdServ_BAL = new Satelites.AuditaNET.Core.BusinessLayer.CatalogosCFDI.CLS_CFDIClaveProdServBAL();
                ClaveProdServ_BAL.CreateClaveProductoServicioIndex();

            }
            catch (Exception ex)
            {

                // throw ex rethrows the same exception object but resets its stack trace to this
                // point. The finally block still runs first.
                throw ex;
            }
            finally
            {
                if (DevExpress.XtraSplashScreen.SplashScreenManager.Default != null)
                {
                    if (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        // Closes the wait form whether indexing succeeded or failed.
                        // ExecuteAssemblyBookStructure therefore shows it again before its next
                        // progress text.
                        DevExpress.XtraSplashScreen.SplashScreenManager.Default.CloseWaitForm();
                    }
                }
            }
        }
        private void VerifyFields()
        {
            // The detail fields, the foreign-trade fields and the payment fields are checked in
            // that order, at the end of the setup just before commit.
            new CLS_gComproanteSAT_BAL().VerifyDetailFields();
            new Satelites.AuditaNET.Core.BusinessLayer.Complementos.ComercioExterior.CLS_ComercioExteriorSAT_BAL().VerifyFieldsComercioExterior();
            new CLS_ComplementosPagosSATBAL().AlterFieldsPagos();
        }
        private int CreateOrUpdateInitialTaskList()
        {
            try
            {
                CLS_TaskList taskListBAL = new CLS_TaskList();
                CLS_TaskListInfo filter = new CLS_TaskListInfo();
                List<CLS_TaskListInfo> taskListInfo;
                // The list is identified by Code "InitialProcesses". When a match exists, the BAL
                // is rebuilt from the first match's Id; otherwise the new empty BAL is kept.
                filter.Code = "InitialProcesses";
                taskListInfo = taskListBAL.FindBy(filter);
                if (taskListInfo != null && taskListInfo.Count > 0)
                {
                    taskListBAL = new CLS_TaskList(taskListInfo[0].Id);
                }
                if (taskListBAL.ListDetail == null)
                {
                    // ListDetail is guaranteed non-null from here on, so the Find calls below
                    // never run on a null list.
                    taskListBAL.ListDetail = new List<CLS_TaskItemInfo>();
                }
                //Change data of task list.
                taskListBAL.Code = filter.Code;
                // Name, description and silent mode are overwritten on every run. Changing them
                // alone does not mark the list for saving; only an added item does.
                taskListBAL.Name = "Procesos Iniciales";
                taskListBAL.Description = "Lista de procesos que serán ejecutados al inicializar Minetra.";
                taskListBAL.IsSilenceMode = true;
                // Despite its name, this flag becomes true only when an item is added to
                // ListDetail, and it decides whether the list is saved below.
                bool bRecordExists = false;

                int currentOptionId = new CLS_ClientConfiguration().GetOptionType();
                CLS_OptionType m_ItemTypeBAL = new CLS_OptionType();
                int EXEOptionId = m_ItemTypeBAL.GetId("EXE");

                // A current start option exists only when GetOptionType returns a positive id.
                // Otherwise only the default item is considered.
                if (currentOptionId > 0)
                {
                    CLS_TaskItemInfo itemInfo;
                    CLS_MenuOptionInfo PreviousStart = new CLS_MENU_FILE().GetMenuOption(currentOptionId);
                    itemInfo = new CLS_TaskItemInfo();
                    itemInfo.ItemTypeId = PreviousStart.ItemType;
                    // For EXE options the item takes the parameters and file path. For other types
                    // it takes the long and short descriptions, so a LISTA start option yields its
                    // stored list id and caption.
                    itemInfo.ItemParam = (itemInfo.ItemTypeId == EXEOptionId) ? PreviousStart.Parameters : PreviousStart.LongDescription;
                    itemInfo.ItemDescription = (itemInfo.ItemTypeId == EXEOptionId) ? PreviousStart.FileFullPath : PreviousStart.ShortDescription;
                    int taskListOptionId = m_ItemTypeBAL.GetId("LISTA");
                    // The start option is skipped when it already points at this list, either by
                    // caption "Procesos Iniciales" or by id. For example, once the config holds
                    // the LISTA option, its short description equals Name and nothing is added.
                    if (itemInfo.ItemDescription.Trim() != taskListBAL.Name.Trim())
                    {
                        if (itemInfo.ItemParam.Trim() != taskListBAL.Id.ToString().Trim())
                        {
                            //Add the Welcome if does not exits.
                            if (itemInfo.ItemTypeId != taskListOptionId)
                            {
                                if (taskListBAL.ListDetail.Find(x => x.ItemTypeId == itemInfo.ItemTypeId && x.ItemParam == itemInfo.ItemParam && x.ItemDescription == itemInfo.ItemDescription) == null)
                                {
                                    taskListBAL.ListDetail.Add(itemInfo);
                                    bRecordExists = true;
                                }
                            }
                        }
                    }
                }
                //Add Default proccess.
                CLS_TaskItemInfo TaskItemInfo = new CLS_TaskItemInfo();
                // The default entry launches m_DefaultGuardataExe with "&USR &PASS ANDE 1". It is
                // added only when no item with the same type, parameter and description exists.
                TaskItemInfo.ItemTypeId = EXEOptionId;
                TaskItemInfo.ItemParam = "&USR &PASS ANDE 1";
                TaskItemInfo.ItemDescription = m_DefaultGuardataExe;

                if (taskListBAL.ListDetail.Find(x => x.ItemTypeId == TaskItemInfo.ItemTypeId && x.ItemParam == TaskItemInfo.ItemParam && x.ItemDescription == TaskItemInfo.ItemDescription) == null)
                {
                    taskListBAL.ListDetail.Add(TaskItemInfo);
                    bRecordExists = true;
                }

                // Saves only when the list is new or gained an item. First run: no list is found,
                // nothing is stored yet, and SaveTaskList stores both fields and items. Later run:
                // the list exists and already holds the default item, so its existing Id is
                // returned without saving.
                return (taskListBAL.Id > 0 && !bRecordExists) ? taskListBAL.Id : taskListBAL.SaveTaskList();
            }
            catch (Exception Ex)
            {
                throw new Exception(string.Format("CreateOrUpdateInitialTaskList: {0}", Ex.Message));
            }
        }
        private void SetMenuOptionInClientConfig()
        {
            try
            {
                // Looks for the LISTA option whose short description is "Procesos Iniciales" and
                // whose long description is the task list id, the same pair verifyAuditaNETMenu
                // creates.
                int optionId = new CLS_OptionType().GetId("LISTA");
                CLS_MENU_FILE MenuFilter = new CLS_MENU_FILE();
                CLS_MenuOptionInfo MenuFilterInfo = new CLS_MenuOptionInfo()
                {
                    ItemType = optionId,
                    ShortDescription = "Procesos Iniciales",
                    LongDescription = CreateOrUpdateInitialTaskList().ToString()
                };
                List<CLS_MenuOptionInfo> Options = new List<CLS_MenuOptionInfo>();
                Options = MenuFilter.FindBy(MenuFilterInfo, false);
                CLS_ClientConfiguration configBAL = new CLS_ClientConfiguration();
                CLS_EstuderConfigurationInfo info = configBAL.GetConfig();
                if (Options != null)
                {
                    if (Options.Count > 0)
                    {
                        // The client configuration is saved only when its OptionTypeId differs
                        // from the first matching option's MenuId, so reruns do not rewrite it.
                        if (info.OptionTypeId != Options[0].MenuId)
                        {
                            info.OptionTypeId = Options[0].MenuId;
                            configBAL.Save(info);
                        }
                    }
                }
            }
            catch (Exception Ex)
            {
                throw new Exception(string.Format("SetMenuOptionInClientConfig: {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Metodo verifica existencia de menus antes de Crearlos
        /// </summary>
        /// <param name="MenuBAL"></param>
        /// <param name="Menus"></param>
        /// <param name="MenuConfig"></param>
        /// <param name="OptionConfig"></param>
        /// <returns></returns>
        public int CreateMenuItem(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, CLS_MenuInfo MenuConfig, CLS_MenuOptionInfo OptionConfig)
        {
            // This overload is not used in this class. Unlike the ParentId overload below, it
            // matches an existing entry by OptionName alone and ignores the parent; when nothing
            // is found it creates the item from MenuConfig and OptionConfig.
            if (Menus != null)
            {
                CLS_MenuInfo m_menu = Menus.Find(x => x.OptionName == MenuConfig.OptionName);
                if (m_menu != null)
                {
                    return m_menu.Id;
                }
            }
            return MenuBAL.CreateMenuItem(MenuConfig, OptionConfig);
        }

        /// <summary>
        /// Metodo verifica existencia de menus antes de Crearlos
        /// </summary>
        /// <param name="MenuBAL"></param>
        /// <param name="Menus"></param>
        /// <param name="ParentId"></param>
        /// <param name="Caption"></param>
        /// <param name="Description"></param>
        /// <param name="ProgramCode"></param>
        /// <returns></returns>
        public int CreateMenuItem(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string ProgramCode)
        {
            if (Menus != null)
            {
                // An existing entry is matched by caption and parent, within the list fetched once at
                // the start of verifyAuditaNETMenu. Items created later in the same run are not in
                // Menus, so a second call with the same caption and parent creates another item.
                CLS_MenuInfo m_menu = Menus.Find(x => x.OptionName == Caption && x.ParentId == ParentId);
                if (m_menu != null)
                {
                    return m_menu.Id;
                }
            }
            // Creates the item only when the fetched list had no entry with this caption under
            // this parent, and returns the new id.
            return MenuBAL.CreateMenuItem(ParentId, Caption, Description, ProgramCode);

        }

        /// <summary>
        /// Metodo verifica existencia de menus antes de Crearlos
        /// </summary>
        /// <param name="MenuBAL"></param>
        /// <param name="Menus"></param>
        /// <param name="ParentId"></param>
        /// <param name="Caption"></param>
        /// <param name="Description"></param>
        /// <param name="OptionType"></param>
        /// <param name="OptionId"></param>
        /// <param name="Icon"></param>
        /// <param name="UrlDocumentation"></param>
        /// <param name="ProgramCode"></param>
        /// <returns></returns>
        public int CreateMenuOption(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string OptionType, int OptionId, byte[] Icon, string UrlDocumentation, string ProgramCode)
        {
            if (Menus != null)
            {
                // Matches on caption only. For example, if the fetched list already holds an entry
                // captioned "Productos", its id is returned and no option is created under the
                // requested parent.
                CLS_MenuInfo m_menu = Menus.Find(x => x.OptionName == Caption);
                if (m_menu != null)
                {
                    return m_menu.Id;
                }
            }
            // The integer OptionId identifies a report, dashboard or task list depending on
            // OptionType; the trailing empty string is the last argument passed to CLS_MENU.
            return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType, OptionId, Icon, UrlDocumentation, ProgramCode, "");

        }

        /// <summary>
        /// Metodo verifica existencia de menus antes de Crearlos
        /// </summary>
        /// <param name="MenuBAL"></param>
        /// <param name="Menus"></param>
        /// <param name="ParentId"></param>
        /// <param name="Caption"></param>
        /// <param name="Description"></param>
        /// <param name="OptionType"></param>
        /// <param name="AssemblyPath"></param>
        /// <param name="Parameters"></param>
        /// <param name="Icon"></param>
        /// <param name="UrlDocumentacion"></param>
        /// <param name="ProgramCode"></param>
        /// <returns></returns>
        public int CreateMenuOption(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string OptionType, string AssemblyPath, string Parameters, byte[] Icon, string UrlDocumentacion, string ProgramCode)
        {
            if (Menus != null)
            {
                // Same caption-only match as the integer overload, used for EXE and INTEGRADOR
                // options whose target is a path or code plus a parameter string.
                CLS_MenuInfo m_menu = Menus.Find(x => x.OptionName == Caption);
                if (m_menu != null)
                {
                    return m_menu.Id;
                }
            }
            return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType, AssemblyPath, Parameters, Icon, UrlDocumentacion, ProgramCode, "");
        }
        #region Diferencias entre proveedores detectadas en comprobantes
        private void creaProcedimiento_gMaestraVSeSupplier()
        {
            CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA TableBAL = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();

            // Actual table names are resolved from the book codes, so the report query and the
            // procedure script below insert those names rather than the book codes.
            string gComprobanteENC = TableBAL.GetHeaderTableName("gComprobanteSATENC");
            string eSupplierWprocedure = TableBAL.GetHeaderTableName("eSupplier");
            int REPORT_NUM_DOC = 0;

            // 1. Creacion del Reporte Para Proveedores Faltantes.
            string rptName = "rpt_gMaestraVSeSupplier";

            CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL ReportBAL = new CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();
            CoreFoundation.eBook.EntityObjects.CLS_ReportInfo ReportInfo = new CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();
            // The report is created only when none exists under this name. Editing the query text
            // below does not change a report already stored on an existing install.
            ReportInfo = ReportBAL.GetReport(rptName);

            if (ReportInfo == null)
            {
                StringBuilder Query = new StringBuilder();


                // Returns one row per supplier-origin emitter RFC in GMAESTRASAT that has a joined
                // comprobante header and no eSupplier row with the same RFC and NUM_DOC > 0. The
                // left join with ES.RFC IS NULL keeps only those missing suppliers. Address
                // columns come from MAX over the grouped headers.
                Query.Append("SELECT DISTINCT(GM.RFCEMISORSAT) RFCGMAESTRA, " +
                                    "MAX(GM.RAZONSOCIALEMISORSAT) RAZONSOCIALEMISORSAT, " +
                                    "MAX(ISNULL(GCOMP.EMISORCALLESAT, '')) EMISORCALLESAT, " +
                                    "MAX(ISNULL(GCOMP.EMISORCOLONIASAT, '')) EMISORCOLONIASAT, " +
                                    "MAX(ISNULL(GCOMP.EMISORNOEXTERIORSAT, '')) EMISORNOEXTERIORSAT, " +
                                    "MAX(ISNULL(GCOMP.EMISORMUNICIPIOSAT, '')) EMISORMUNICIPIOSAT, " +
                                    "MAX(ISNULL(GCOMP.RECEPTORCODIGOPOSTALSAT, '')) RECEPTORCODIGOPOSTALSAT, " +
                                    "MAX(ISNULL(GCOMP.EMISORESTADOSAT, '')) EMISORESTADOSAT, " +
                                    "MAX(ISNULL(GCOMP.EMISORPAISSAT, '')) EMISORPAISSAT ");
                Query.Append("FROM GMAESTRASAT GM ");
                Query.Append("INNER JOIN " + gComprobanteENC + " GCOMP ON ");
                Query.Append("(GCOMP.IDGMAESTRASAT = GM.NUM_DOC) ");
                Query.Append("LEFT JOIN " + eSupplierWprocedure + " ES ON ");
                Query.Append("(ES.RFC = GM.RFCEMISORSAT) AND ES.NUM_DOC > 0 ");
                Query.Append("WHERE GM.ORIGENSAT = 'PROVEEDORES' ");
                Query.Append("AND ES.RFC IS NULL AND GM.NUM_DOC > 0 ");
                Query.Append("GROUP BY GM.RFCEMISORSAT; ");

                ReportInfo = new CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();
                ReportInfo.Name = rptName;
                ReportInfo.Description = "Reporte para mostrar que proveedores estando en gMaestraSAT no se encuentran en el Book eSupplier.";
                ReportInfo.ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.SQLQuery;
                ReportInfo.SQLStatement = Query.ToString();
                ReportBAL.Save(ReportInfo, null);

                // The report id is kept only when the save produced a positive Id; otherwise
                // REPORT_NUM_DOC stays 0 and becomes the subset's SourceId.
                if (ReportInfo.Id > 0)
                {
                    REPORT_NUM_DOC = ReportInfo.Id;
                }
            }
            else
            {
                REPORT_NUM_DOC = ReportInfo.Id;
            }


            int Subconjunto_Suppliers_Missing = 0;
            string Subconjunto_Suppliers_Missing_Code = "subset_gMaestraVSeSupplier";

            CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet SubsetBAL = new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet();
            // The subset is looked up by its code. When it is created, it is read-only, with edit,
            // new and email disabled and Excel and preview enabled, and it is sourced from the
            // report above.
            CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo Subset_Suppliers_Missing = SubsetBAL.GetSubSetConfiguration(Subconjunto_Suppliers_Missing_Code);
            if (Subset_Suppliers_Missing == null)
            {
                Subset_Suppliers_Missing = new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo();
                Subset_Suppliers_Missing.AllowEdit = false;
                Subset_Suppliers_Missing.AllowNew = false;
                Subset_Suppliers_Missing.ReadOnly = true;
                Subset_Suppliers_Missing.Code = Subconjunto_Suppliers_Missing_Code;
                Subset_Suppliers_Missing.DisplayEmailButton = false;
                Subset_Suppliers_Missing.DisplayExcelButton = true;
                Subset_Suppliers_Missing.DisplayPreviewButton = true;
                Subset_Suppliers_Missing.SourceId = REPORT_NUM_DOC;
                Subset_Suppliers_Missing.SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Report;
                Subset_Suppliers_Missing.Title = "PROVEEDORES FALTANTES";
                // Save returns the new subset id, which the button at the end uses as its
                // IdConfiguracion.
                Subconjunto_Suppliers_Missing = SubsetBAL.Save(Subset_Suppliers_Missing);
            }
            else
            {
                Subconjunto_Suppliers_Missing = Subset_Suppliers_Missing.Id;
            }



            // 2. Creacion del Procedimiento que se encarga de insertar en eSupplier, los proveedores que no se encuentran.
            int PROCESS_ID = 0;
            string PROCESS_CODE = "process_gMaestraVSeSupplier";

            CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProceduresDbBAL ProceduresDbBAL = new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProceduresDbBAL();
            // The procedure is looked up by Name, which is set to PROCESS_CODE. Its Code is a
            // different string, "gMaestraVSeSupplier", so renaming either one changes what later
            // runs find.
            CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProceduresDbInfo ProcessInfo = ProceduresDbBAL.GetEntityObjectsByName(PROCESS_CODE);
            CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProgramParametersBAL ProgramParamsBAL = new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProgramParametersBAL();
            List<CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProgramParametersInfo> arrProgramParams = new List<CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProgramParametersInfo>();


            if (ProcessInfo == null)
            {
                StringBuilder Query = new StringBuilder();

                // The script passes through string.Format, with {0} the header table and {1} the
                // supplier table, so any literal brace added to it must be doubled. Inside the
                // quoted dynamic cursor query, '''' becomes '' (an empty string) and
                // ''PROVEEDORES'' becomes 'PROVEEDORES'. The cursor is declared inside
                // sp_executesql and opened outside it, which only works when the database's
                // default cursor scope is global.
                Query.AppendFormat("/* OBTENEMOS EL CONTADOR MAXIMO DE ESUPPLIER */ " +
                                    "DECLARE @CVE_BLOQ VARCHAR(10); " +
                                    "SET @CVE_BLOQ = (SELECT CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ = 'ESUPPLIER'); " +

                                    "/* DECLARACION DE VARIABLES PARA USARLAS MAS ADELANTE */ " +
                                    "DECLARE @RFC VARCHAR(20), @RAZONSOCIAL NVARCHAR(300), @CALLE NVARCHAR(500), @COLONIA NVARCHAR(300), @NOEXTERIOR NVARCHAR(300), @MUNICIPIO NVARCHAR(300), @CODIGOPOSTAL VARCHAR(100), @ESTADO NVARCHAR(300), @PAIS NVARCHAR(300), @NUM_DOC VARCHAR(10), @SQLQUERY NVARCHAR(MAX),@SQLQUERY_SUPPLIER NVARCHAR(MAX); " +

                                    "/* CREAMOS Y EJECUTAMOS UN QUERY DINAMICO CON LOS NOMBRES DE TABLAS ENCONTRADOS ANTERIORMENTE */ " +
                                    "SET @SQLQUERY = 'DECLARE ESUPPLIER_MISSING CURSOR FOR " +
                                    "SELECT DISTINCT(GM.RFCEMISORSAT) RFCGMAESTRA, " +
                                    "MAX(ISNULL(GM.RAZONSOCIALEMISORSAT, '''')) RAZONSOCIALEMISORSAT, " +
                                    "MAX(ISNULL(GCOMP.EMISORCALLESAT, '''')) EMISORCALLESAT, " +
                                    "MAX(ISNULL(GCOMP.EMISORCOLONIASAT, '''')) EMISORCOLONIASAT, " +
                                    "MAX(ISNULL(GCOMP.EMISORNOEXTERIORSAT, '''')) EMISORNOEXTERIORSAT, " +
                                    "MAX(ISNULL(GCOMP.EMISORMUNICIPIOSAT, '''')) EMISORMUNICIPIOSAT, " +
                                    "MAX(ISNULL(GCOMP.RECEPTORCODIGOPOSTALSAT, '''')) RECEPTORCODIGOPOSTALSAT, " +
                                    "MAX(ISNULL(GCOMP.EMISORESTADOSAT, '''')) EMISORESTADOSAT, " +
                                    "MAX(ISNULL(GCOMP.EMISORPAISSAT, '''')) EMISORPAISSAT " +
                                    "FROM GMAESTRASAT GM " +
                                    "INNER JOIN {0} GCOMP ON " +
                                    "(GCOMP.IDGMAESTRASAT = GM.NUM_DOC) " +
                                    "LEFT JOIN {1} ES ON " +
                                    "(ES.RFC = GM.RFCEMISORSAT) AND ES.NUM_DOC > 0 " +
                                    "WHERE GM.ORIGENSAT = ''PROVEEDORES'' " +
                                    "AND ES.RFC IS NULL AND GM.NUM_DOC > 0 " +
                                    "GROUP BY GM.RFCEMISORSAT;'; " +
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
                                    "SET @SQLQUERY_SUPPLIER = 'INSERT INTO {1} (CVE_BLOQ, NUM_DOC, USUARIO, RFC, NOMBRECOMERCIAL, RAZONSOCIAL, CALLE, COLONIA, NOEXTERIOR, MUNICIPIO, CODIGOPOSTAL, ESTADO, PAIS) " +
                                    "VALUES (' + @CVE_BLOQ + ', ' + @NUM_DOC + ', ''LORVAVEX'', ''' + REPLACE(@RFC,'''','''''') + ''', ''' + REPLACE(@RAZONSOCIAL,'''',' ') + ''', ''' + REPLACE(@RAZONSOCIAL,'''',' ') + ''', ''' + REPLACE(@CALLE,'''',' ') + ''', ''' + REPLACE(@COLONIA,'''',' ') + ''', ''' + REPLACE(@NOEXTERIOR,'''',' ') + ''', ''' + REPLACE(@MUNICIPIO,'''',' ') + ''', ''' + REPLACE(@CODIGOPOSTAL,'''',' ') + ''', ''' + REPLACE(@ESTADO,'''',' ') + ''', ''' + REPLACE(@PAIS,'''',' ') + ''');'; " +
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
                                    "SET @RESULT = 'FINALIZADO';", gComprobanteENC, eSupplierWprocedure);


                // Each cursor row runs in its own transaction: it reads FOL_ACT as NUM_DOC,
                // inserts the supplier and stores NUM_DOC + 1. For example, FOL_ACT 57 inserts
                // NUM_DOC 57 and leaves 58. Quotes in the RFC are doubled, while quotes in the
                // other text fields become spaces, so A'B is stored as A B. A failing row is
                // rolled back and the cursor moves on.
                ProcessInfo = new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProceduresDbInfo();
                ProcessInfo.Code = "gMaestraVSeSupplier";
                ProcessInfo.Description = "Inserta en el Book eSupplier, proveedores faltantes que se encuentren en gMaestraSAT.";
                ProcessInfo.Name = PROCESS_CODE;
                ProcessInfo.StoredProcedure = Query.ToString();
                // Save returns the procedure id. The @RESULT parameter is attached only when that
                // id is positive.
                PROCESS_ID = ProceduresDbBAL.Save(ProcessInfo);

                if (PROCESS_ID > 0)
                {

                    int Parameter_1 = 0;
                    // Declares @RESULT as a read-only text output with default "INICIARPROCESO";
                    // the script sets it to 'FINALIZADO' once the cursor finishes.
                    Parameter_1 = ProgramParamsBAL.Save(new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProgramParametersInfo()
                    {
                        ProcedureId = PROCESS_ID,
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



                    ProcessInfo = ProceduresDbBAL.GetEntityObjects(PROCESS_ID);
                    ProgramParamsBAL.GetEntityObjectsList(Parameter_1);
                    // The procedure is reloaded by id after its parameter exists, and that
                    // reloaded object is passed to UpdateBaseStoredProcedure.
                    ProceduresDbBAL.UpdateBaseStoredProcedure(ProcessInfo);
                }


            }
            else
            {
                PROCESS_ID = ProcessInfo.Id;
            }

            string ButtonCode = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Processes.ToString();
            string ButtonSection = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.PreliminarProcesses.ToString();
            string ButtonText = "Actualizar Proveedores";
            CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button ButtonBAL = new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button();
            // The button is looked up by program name, section and prompt text, so changing
            // "Actualizar Proveedores" makes a later run create a second button.
            CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo ButtonInfo = ButtonBAL.GetEntityObject(ButtonCode, ButtonSection, ButtonText);

            if (ButtonInfo == null)
            {
                ButtonInfo = new CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo();
                ButtonInfo.ProgramName = ButtonCode;
                ButtonInfo.ProgramSectionName = ButtonSection;
                ButtonInfo.Prompt = ButtonText;
                ButtonInfo.Description = "Proceso para sincronizar los proveedores de gMaestraSAT con el Book eSupplier";
                ButtonInfo.ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.ProceduresDb;
                ButtonInfo.MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.ProceduresDb;
                ButtonInfo.UpdateAfterExecution = true;
                ButtonInfo.Enabled = true;
                // The button stores the procedure id as text and the subset id as its
                // configuration. In this way the preliminary-process button on the
                // missing-suppliers subset runs the insert procedure and refreshes afterwards.
                ButtonInfo.OptionTypeId = PROCESS_ID.ToString();
                ButtonInfo.IdConfiguracion = Subconjunto_Suppliers_Missing;
                ButtonInfo.Id = ButtonBAL.Save(ButtonInfo);
            }
        }
        #endregion
    }
}
