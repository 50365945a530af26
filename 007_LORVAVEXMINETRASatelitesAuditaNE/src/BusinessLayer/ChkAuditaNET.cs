using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Drawing;
using System.Drawing.Imaging;
using System.Reflection;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using System.Data;
using DevExpress.XtraSplashScreen;
using Microsoft.Win32;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.LayoutClasses;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.Clases;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Restricciones;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Restricciones;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Restricciones;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.Digitalizador;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Observaciones;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Observaciones; 
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.ERP;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Revenue;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Complementos.Acuenta;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ContabilidadElectronica;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Complementos.ImpLocal;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CatalogosCFDI;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Importacion;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Importacion;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.SupportDesk;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Plugs AuditaNET into the host through CLS_AssemblyStructure overrides: the metadata getters,
    /// GetDefaultBookStruct and ExecuteAssemblyBookStructure. Every helper BAL is created inside
    /// the method that uses it, so each call starts from fresh objects and re-reads whatever it
    /// needs from the database.
    /// </summary>
    public class ChkAuditaNET : CLS_AssemblyStructure
    {

        /// <summary>
        /// Program code passed with every book structure, menu item, menu option, ribbon page,
        /// group and item this class creates. It is also the caption of the top-level menu item and
        /// the program code handed to FixItemsMenuDuplicados.
        /// </summary>
        public const string m_AssemblyName = "AuditaNET";

        private const string m_AssemblyDescription = "";
        /// <summary>
        /// Target file of every menu option of type EXE built here and of the fixed item added to
        /// the initial task list. Options differ only by the parameter text after "&amp;USR
        /// &amp;PASS". The option "Comprobantes por Rango SAT" is the one place that names
        /// Guardata.exe directly instead of this constant.
        /// </summary>
        private const string m_DefaultGuardataExe = "AuditaNET.exe";
        private const string m_DefaultIntegradorCode = "eIntegradorTrabajadores";

        /// <summary>
        /// Returns the ProgramName resource rather than m_AssemblyName, so the two values can
        /// differ. FixIEBrowserEmulator builds its registry value name from this result, so that
        /// value name follows the resource.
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
            return "www.product-site.example";
        }

        /// <summary>
        /// Builds a fresh list on every call by creating one BAL per book and asking it for its
        /// structure under m_AssemblyName. Most books come as a pair: the AuditaNET SAT class
        /// followed by its Guardata-namespace counterpart. List order is the order of the Add
        /// calls. Classes that expose several structures contribute them one after another.
        /// </summary>
        public override List<CLS_BookStructure> GetDefaultBookStruct()
        {
            List<CLS_BookStructure> BookStructList = new List<CLS_BookStructure>();

            //CORE BOOKS
            CLS_gComproanteSAT_BAL gComprobanteSAT_BAL = new CLS_gComproanteSAT_BAL();
            // The SAT comprobante structure and the Guardata comprobante structure are added back
            // to back, the pattern followed by most of the core books below.
            BookStructList.Add(gComprobanteSAT_BAL.GetBookStructure(m_AssemblyName));

            // Fully qualified so that the Guardata namespace is chosen among the many imported
            // ones. Note that the Guardata classes spell their names without the underscore before
            // BAL used by the SAT classes.
            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gComprobanteBAL gComprobanteBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gComprobanteBAL();
            BookStructList.Add(gComprobanteBAL.GetBookStructure(m_AssemblyName));

            CLS_Bitacora_BAL Bitacora_BAL = new CLS_Bitacora_BAL();
            BookStructList.Add(Bitacora_BAL.GetBookStructure(m_AssemblyName));

            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_BitacoraBAL BitacoraBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_BitacoraBAL();
            BookStructList.Add(BitacoraBAL.GetBookStructure(m_AssemblyName));

            CLS_gMaestraSAT_BAL gMaestra = new CLS_gMaestraSAT_BAL();
            BookStructList.Add(gMaestra.GetBookStructure(m_AssemblyName));

            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL gMaestraBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
            BookStructList.Add(gMaestraBAL.GetBookStructure(m_AssemblyName));

            // The structure method name differs from class to class (GetCompanyInfoBookStructure
            // here; GetClientsBookStructure, GetEmployeeBookStructure, GetSucursalesBookStructure
            // and GetSeriesBookStructure further down). Check the specific class before adding a
            // book.
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL Compania = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
            BookStructList.Add(Compania.GetCompanyInfoBookStructure(m_AssemblyName));

            CLS_ReciboSAT_BAL ReciboSAT_BAL = new CLS_ReciboSAT_BAL();
            BookStructList.Add(ReciboSAT_BAL.GetBookStructure(m_AssemblyName));

            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_ReciboBAL ReciboBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_ReciboBAL();
            BookStructList.Add(ReciboBAL.GetBookStructure(m_AssemblyName));

            // The variable named Origen holds a CLS_gTipoComprobante and the one named
            // TipoComprobante, created next, holds a CLS_gOrigen. Go by the types: the
            // tipo-comprobante structure is added first and the origen structure second.
            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gTipoComprobante Origen = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gTipoComprobante();
            BookStructList.Add(Origen.GetBookStructure(m_AssemblyName));

            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gOrigen TipoComprobante = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gOrigen();
            BookStructList.Add(TipoComprobante.GetBookStructure(m_AssemblyName));

            CLS_GeneralConfig_BAL General = new CLS_GeneralConfig_BAL();
            BookStructList.Add(General.GetBookStructure(m_AssemblyName));

            CLS_AgrupacionesSAT_BAL gAgrupacionesSAT = new CLS_AgrupacionesSAT_BAL();
            BookStructList.Add(gAgrupacionesSAT.GetBookStructure(m_AssemblyName));

            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AgrupacionesBAL gAgrupacionesBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AgrupacionesBAL();
            BookStructList.Add(gAgrupacionesBAL.GetBookStructure(m_AssemblyName));

            CLS_GruposComprobantesSAT_BAL GruposComprobantesSAT_BAL = new CLS_GruposComprobantesSAT_BAL();
            BookStructList.Add(GruposComprobantesSAT_BAL.GetBookStructure(m_AssemblyName));

            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_GruposComprobantesBAL GruposComprobantesBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_GruposComprobantesBAL();
            BookStructList.Add(GruposComprobantesBAL.GetBookStructure(m_AssemblyName));

            CLS_GruposNombresSAT_BAL GruposNombresSAT_BAL = new CLS_GruposNombresSAT_BAL();
            BookStructList.Add(GruposNombresSAT_BAL.GetBookStructure(m_AssemblyName));

            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_GruposNombresBAL GruposNombresBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_GruposNombresBAL();
            BookStructList.Add(GruposNombresBAL.GetBookStructure(m_AssemblyName));

            // The namespaces eBOOK and eBook differ only in letter case and are distinct in C#.
            // Client and CLS_ProductBAL come from eBOOK, while CLS_SupplierBAL,
            // CLS_ProductSupplier and CLS_EmployeeBAL come from eBook.
            LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client clients = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client();
            BookStructList.Add(clients.GetClientsBookStructure(m_AssemblyName));

            LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL Product = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL();
            BookStructList.Add(Product.GetBookStructure(m_AssemblyName));

            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL Supplier = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL();
            BookStructList.Add(Supplier.GetBookStructure(m_AssemblyName));

            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductSupplier ProductSupplier = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductSupplier();
            BookStructList.Add(ProductSupplier.GetBookStructure(m_AssemblyName));

            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_EmployeeBAL Employee = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_EmployeeBAL();
            BookStructList.Add(Employee.GetEmployeeBookStructure(m_AssemblyName));

            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL ProductTrabajadorBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL();
            BookStructList.Add(ProductTrabajadorBAL.GetBookStructure(m_AssemblyName));

            CLS_RegistroComprobantesDescargados_BAL DescargasSAT = new CLS_RegistroComprobantesDescargados_BAL();
            BookStructList.Add(DescargasSAT.GetBookStructure(m_AssemblyName));

            CLS_ImpuestosTrasladosBAL ImpuestosSAT_BAL = new CLS_ImpuestosTrasladosBAL();
            BookStructList.Add(ImpuestosSAT_BAL.GetBookStructure(m_AssemblyName));

            CLS_ImpuestosRetencionesBAL ImpuestosRetencionesSAT_BAL = new CLS_ImpuestosRetencionesBAL();
            BookStructList.Add(ImpuestosRetencionesSAT_BAL.GetBookStructure(m_AssemblyName));

            CLS_SucursalBAL SucursalBAL = new CLS_SucursalBAL();
            BookStructList.Add(SucursalBAL.GetSucursalesBookStructure(m_AssemblyName));

            CLS_SerieBAL SerieBAL = new CLS_SerieBAL();
            BookStructList.Add(SerieBAL.GetSeriesBookStructure(m_AssemblyName));

            CLS_UserSerieBAL userSerieBAL = new CLS_UserSerieBAL();
            BookStructList.Add(userSerieBAL.GetBookStructure(m_AssemblyName));

            CLS_UserSucursalBAL UserSucursalBAL = new CLS_UserSucursalBAL();
            BookStructList.Add(UserSucursalBAL.GetBookStructure(m_AssemblyName));

            CLS_FielTemporal_BAL FielTemporalBAL = new CLS_FielTemporal_BAL();
            BookStructList.Add(FielTemporalBAL.GetBookStructure(m_AssemblyName));

            // One instance supplies seven structures, added in the order GetBookStructure, then
            // GetBookStructure2 through GetBookStructure7, so they occupy seven consecutive list
            // positions.
            CLS_ComplementosPagosSATBAL ComplementoPagosSAT_BAL = new CLS_ComplementosPagosSATBAL();
            BookStructList.Add(ComplementoPagosSAT_BAL.GetBookStructure(m_AssemblyName));
            BookStructList.Add(ComplementoPagosSAT_BAL.GetBookStructure2(m_AssemblyName));
            BookStructList.Add(ComplementoPagosSAT_BAL.GetBookStructure3(m_AssemblyName));
            BookStructList.Add(ComplementoPagosSAT_BAL.GetBookStructure4(m_AssemblyName));
            BookStructList.Add(ComplementoPagosSAT_BAL.GetBookStructure5(m_AssemblyName));
            BookStructList.Add(ComplementoPagosSAT_BAL.GetBookStructure6(m_AssemblyName));
            BookStructList.Add(ComplementoPagosSAT_BAL.GetBookStructure7(m_AssemblyName));

            CLS_ResultSATProcess_BAL ResultSATProcess_BAL = new CLS_ResultSATProcess_BAL();
            BookStructList.Add(ResultSATProcess_BAL.GetBookStructure(m_AssemblyName));

            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_QRCodeBAL QRCodeSAT_BAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_QRCodeBAL();
            BookStructList.Add(QRCodeSAT_BAL.GetBookStructure(m_AssemblyName));

            // Same pattern as the payment complements, with three consecutive structures from one
            // instance.
            CLS_ComercioExteriorSAT_BAL ComercioExterior = new CLS_ComercioExteriorSAT_BAL();
            BookStructList.Add(ComercioExterior.GetBookStructure(m_AssemblyName));
            BookStructList.Add(ComercioExterior.GetBookStructure2(m_AssemblyName));
            BookStructList.Add(ComercioExterior.GetBookStructure3(m_AssemblyName));

            CLS_Articulo69BAL Articulo69BAL = new CLS_Articulo69BAL();
            BookStructList.Add(Articulo69BAL.GetBookStructure(m_AssemblyName));
            // Unlike its neighbours, this entry first calls ActualizacionNuevosEstatus on the same
            // instance and only then reads the structure. That work therefore runs every time the
            // default list is built, not only during startup verification.
            CLS_Articulo69B_BAL Articulo69B_BAL = new CLS_Articulo69B_BAL();
            Articulo69B_BAL.ActualizacionNuevosEstatus();
            BookStructList.Add(Articulo69B_BAL.GetBookStructure(m_AssemblyName));

            CLS_EstatusInvestigacionBAL EstatusInvestigacionBAL = new CLS_EstatusInvestigacionBAL();
            BookStructList.Add(EstatusInvestigacionBAL.GetBookStructure(m_AssemblyName));

            CLS_HistorialVerificacionArticulo69BAL HistorialVerificacion = new CLS_HistorialVerificacionArticulo69BAL();
            BookStructList.Add(HistorialVerificacion.GetBookStructure(m_AssemblyName));

            CLS_HistorialEstatusInvestigacionArticulo69BAL HistorialEstado = new CLS_HistorialEstatusInvestigacionArticulo69BAL();
            BookStructList.Add(HistorialEstado.GetBookStructure(m_AssemblyName));

            CLS_Solicitud_BAL Solicitud_BAL = new CLS_Solicitud_BAL();
            BookStructList.Add(Solicitud_BAL.GetBookStructure(m_AssemblyName));

            CLS_Verificacion_BAL Verificacion_BAL = new CLS_Verificacion_BAL();
            BookStructList.Add(Verificacion_BAL.GetBookStructure(m_AssemblyName));

            CLS_Descarga_BAL Descarga_BAL = new CLS_Descarga_BAL();
            BookStructList.Add(Descarga_BAL.GetBookStructure(m_AssemblyName));

            CLS_SatCfdiDiario_BAL SatCfdiDiario_BAL = new CLS_SatCfdiDiario_BAL();
            BookStructList.Add(SatCfdiDiario_BAL.GetBookStructure(m_AssemblyName));

            CLS_ConfigERP_BAL ERP = new CLS_ConfigERP_BAL();
            BookStructList.Add(ERP.GetBookStructure(m_AssemblyName));

            CLS_PagosERP_BAL PagosERP = new CLS_PagosERP_BAL();
            BookStructList.Add(PagosERP.GetBookStructure(m_AssemblyName));

            CLS_SupplierERP_BAL supplierERP_BAL = new CLS_SupplierERP_BAL();
            BookStructList.Add(supplierERP_BAL.GetBookStructure(m_AssemblyName));

            CLS_Digitalizador_BAL Digitalizador_BAL = new CLS_Digitalizador_BAL();
            BookStructList.Add(Digitalizador_BAL.GetBookStructure(m_AssemblyName));

            CLS_gMaestraObservaciones_BAL Observaciones = new CLS_gMaestraObservaciones_BAL();
            BookStructList.Add(Observaciones.GetBookStructure(m_AssemblyName));

            CLS_Conf_Import_SPBAL Import_SP = new CLS_Conf_Import_SPBAL();
            BookStructList.Add(Import_SP.GetBookStructure(m_AssemblyName));

            CLS_ImpuestoProductoBAL impuestoProducto = new CLS_ImpuestoProductoBAL();
            BookStructList.Add(impuestoProducto.GetBookStructure(m_AssemblyName));

            CLS_PagoConciliado_BAL accCancelERP = new CLS_PagoConciliado_BAL();
            BookStructList.Add(accCancelERP.GetBookStructure(m_AssemblyName));

            CLS_ExclusionesREP_BAL exclsREP = new CLS_ExclusionesREP_BAL();
            BookStructList.Add(exclsREP.GetBookStructure(m_AssemblyName));

            CLS_ProveedoresFactorajeERP_BAL ProveedorFactoraje = new CLS_ProveedoresFactorajeERP_BAL();
            BookStructList.Add(ProveedorFactoraje.GetBookStructure(m_AssemblyName));

            CLS_BalanzaComprobacion_BAL BalanzaComprobacion = new CLS_BalanzaComprobacion_BAL();
            BookStructList.Add(BalanzaComprobacion.GetBookStructure(m_AssemblyName));

            CLS_CatalogoCuenta_BAL CatalogoCuenta = new CLS_CatalogoCuenta_BAL();
            BookStructList.Add(CatalogoCuenta.GetBookStructure(m_AssemblyName));

            CLS_ConciliacionManualREP_BAL ConciliacionManualREP = new CLS_ConciliacionManualREP_BAL();
            BookStructList.Add(ConciliacionManualREP.GetBookStructure(m_AssemblyName));
           
            CLS_ClavesDiesel_BAL ClavesDiesel = new CLS_ClavesDiesel_BAL();
            BookStructList.Add(ClavesDiesel.GetBookStructure(m_AssemblyName));

            CLS_CuotaAnualDiesel_BAL CuotaAnualDiesel = new CLS_CuotaAnualDiesel_BAL();
            BookStructList.Add(CuotaAnualDiesel.GetBookStructure(m_AssemblyName));

            CLS_CuotaDiesel_BAL CuotaDiesel = new CLS_CuotaDiesel_BAL();
            BookStructList.Add(CuotaDiesel.GetBookStructure(m_AssemblyName));

            CLS_FormaDePagoDiesel_BAL FormaDePagoDiesel = new CLS_FormaDePagoDiesel_BAL();
            BookStructList.Add(FormaDePagoDiesel.GetBookStructure(m_AssemblyName));

            CLS_AddendaNumOrden_BAL Addenda = new CLS_AddendaNumOrden_BAL();
            BookStructList.Add(Addenda.GetBookStructure(m_AssemblyName));

            CLS_ValesDeDespensa_BAL Cuales = new CLS_ValesDeDespensa_BAL();
            BookStructList.Add(Cuales.GetBookStructure(m_AssemblyName));

            // The type sits in a namespace spelled BussinesLayer, which is not imported, so the
            // name is written out in full.
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BussinesLayer.CLS_EstadoDeCuentaCombustibleBAL EstadoCuentaCombustibleBal = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BussinesLayer.CLS_EstadoDeCuentaCombustibleBAL();
            BookStructList.Add(EstadoCuentaCombustibleBal.GetBookStructure(m_AssemblyName));

            // These instances are created inline and used only for their structure. The same
            // shorthand is used for the remaining entries that need no other setup.
            BookStructList.Add(new CLS_ACuentaTerceros_BAL().GetBookStructure(m_AssemblyName));
            BookStructList.Add(new CLS_FieldsImport_BAL().GetBookStructure(m_AssemblyName));
            BookStructList.Add(new CLS_TipoRelacionCFDI_BAL().GetBookStructure(m_AssemblyName));
            BookStructList.Add(new CLS_UUIDRelacionadoCFDI_BAL().GetBookStructure(m_AssemblyName));

            BookStructList.Add(new CLS_FailsImport_BAL("").GetBookStructure(m_AssemblyName));

            CLS_ImpuestosLocalesBAL Locales = new CLS_ImpuestosLocalesBAL();
            BookStructList.Add(Locales.GetBookStructure(m_AssemblyName));

            CLS_RetencionesLocalesBAL ImpLocalesbal = new CLS_RetencionesLocalesBAL();
            BookStructList.Add(ImpLocalesbal.GetBookStructure(m_AssemblyName));

            CLS_TrasladosLocalesBAL TrasladosLocalesbal = new CLS_TrasladosLocalesBAL();
            BookStructList.Add(TrasladosLocalesbal.GetBookStructure(m_AssemblyName));

            BookStructList.Add(new CLS_BloqueoDescargas_BAL("").GetBookStructure(m_AssemblyName));

            BookStructList.Add(new CLS_CFDIClaveProdServBAL().GetBookStructure(m_AssemblyName));
            BookStructList.Add(new CLS_CFDIUsoCfdiBAL().GetBookStructure(m_AssemblyName));
            BookStructList.Add(new CLS_VisorPortalSATBAL().GetBookStructure(m_AssemblyName));

            BookStructList.Add(new CLS_MetadatosSAT_BAL("").GetBookStructure(m_AssemblyName));
            BookStructList.Add(new CLS_PHPMetadatos_BAL("").GetBookStructure(m_AssemblyName));

            BookStructList.Add(new CLS_VisoresSATBAL().GetBookStructure(m_AssemblyName));
            BookStructList.Add(new CLS_VisoresSATDataBAL().GetBookStructure(m_AssemblyName));

            // The caller receives the list as built here; nothing is cached, so the next call
            // constructs every BAL again.
            return BookStructList;
        }

        /// <summary>
        ///     This function is only used by the Home Page,
        ///     this function will execute after trying to run this assembly.
        ///     We can use this function to verify any default structure necessary to execute this assembly.
        /// </summary>
        /// <returns></returns>
        public override int ExecuteAssemblyBookStructure()
        {
            // The connections object lives only for this call. Its work is ended inside this
            // method: CloseWithCommit after the last step on success, CloseWithRollBack in the
            // catch on failure.
            CLS_CHKConnections CHKConnections = new CLS_CHKConnections();
            // Stays 0 unless the base verification runs, so a run with no usable connection
            // returns 0.
            int result = 0;

            try
            {
                CHKConnections.StartConnectionsAndTransactions();
                // Reads every public property of the connections object through reflection. value
                // is true only when every one of them is null; for example, two connection
                // properties both left null give true. In that case the whole verification is
                // skipped, nothing is committed or rolled back, and 0 is returned.
                bool value = CHKConnections.GetType().GetProperties().All(p => p.GetValue(CHKConnections) == null);

                if (!value)
                {
                    // Add Pass the Project Connections to the DatAccess Level
                    SqlHelper.CHKConnections = CHKConnections;

                    // After the connections are stored in SqlHelper, this opens the wait form with
                    // a new Form object that is never shown as its parent. Later steps change its
                    // caption, and CreaIndicesATablas opens and closes it again.
                    SplashScreenManager.ShowForm(new System.Windows.Forms.Form(), typeof(WaitForm1), true, true, false);
                    SplashScreenManager.Default.SetWaitFormDescription("Verificando estructuras...");

                    // Runs before the base verification. It talks to the Estuder configuration
                    // database through CONFIG.EstuderConnectionString, not to the book connection.
                    RequiredColumns();

                    // The base class result becomes this method's return value. None of the later
                    // steps change result; they only succeed or throw.
                    result = base.ExecuteAssemblyBookStructure();

                    //verifica si existe el campo QRCode en gComprobanteSAT
                    LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_QRCodeBAL.AlterTableFieldQRCode();

                    // Seeds the default catalog rows once the base verification has run.
                    fillDefaultDataSource();

                    // Must stay ahead of verifyDefaultReport. Ayudas calls
                    // AyudaOrigenFiltradoSinNomina, and verifyDefaultReport later looks up the
                    // help "AYUDA-gOrigenFiltradoSinNomina" and attaches it to the @ORIGEN
                    // question of a report.
                    Ayudas();

                    VerifyDefaultMinetraEnv();

                    // Reports are created before subsets and integradores because several later
                    // steps read report ids. The menu, for example, asks CLS_ReportBAL for the id
                    // of "AuditaNET_FacturasDetallado".
                    verifyDefaultReport();
                    // The subsets created here include the Tipo Relacion ones; verifyAuditaNETMenu
                    // later fetches subsets by code and reads their Id and Title.
                    verifyDefaultSubsets();
                    verifyDefaultIntegrador();
                    // First of two runs of verifyDefaultStoredProcedures during startup. The
                    // second runs after AltergComprobanteENC has altered the comprobante header.
                    verifyDefaultStoredProcedures();
                    verifyDefaultFunctions();

                    // Must precede verifyAuditaNETMenu, whose DASHBOARD options take
                    // dashboardBAL.GetId(...) results as their parameters.
                    verifyDashboards();

                    // Sets up the missing-suppliers report, its read-only subset, the stored
                    // procedure that inserts those suppliers into eSupplier, and the button on the
                    // eSupplier edit screen that runs it.
                    creaProcedimiento_gMaestraVSeSupplier();

                    //Arreglos de informacion en tablas

                    DataBaseFixes();

                    {
                        //Crea las Tablas necesarias para el Proceso de los SAT
                        CLS_SATProcess_BAL satProcess = new CLS_SATProcess_BAL();
                        // The surrounding braces only limit the scope of the temporary BAL; the
                        // tables for the SAT process are created at this point in the sequence.
                        satProcess.CreateTablesSATProcess();
                    }

                    {
                        CLS_dbMetadatos_DAL _dbMetadatos = new CLS_dbMetadatos_DAL("");
                        // Creates the metadatos table; the same DAL class later checks the
                        // bulk-insert procedure in verifyDefaultStoredProcedures.
                        _dbMetadatos.CreateTable();
                    }

                    CLS_gMaestraSAT_BAL gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                    // Both gMaestra variants are altered in turn, SAT first and Guardata second;
                    // the Bitacora pair below follows the same order.
                    gMaestraSAT_BAL.AltergMaestra();

                    LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL gMaestraBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
                    gMaestraBAL.AltergMaestra();

                    CLS_Bitacora_BAL Bitacora_BAL = new CLS_Bitacora_BAL();
                    Bitacora_BAL.AltergBitacora();

                    LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_BitacoraBAL BitacoraBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_BitacoraBAL();
                    BitacoraBAL.AltergBitacora();

                    // Earlier steps may leave the wait form hidden, so it is shown again before
                    // its caption is changed.
                    if (!SplashScreenManager.Default.IsSplashFormVisible)
                        SplashScreenManager.Default.ShowWaitForm();
                    if (SplashScreenManager.Default.IsSplashFormVisible)
                        SplashScreenManager.Default.SetWaitFormDescription("Alterando gComprobanteENC...");
                    CLS_gComproanteSAT_BAL gComprobanteSAT_BAL = new CLS_gComproanteSAT_BAL();
                    // Alters the comprobante header table before the procedures are verified a
                    // second time and before the indexes are built.
                    gComprobanteSAT_BAL.AltergComprobanteENC();

                    // Second run. It repeats every procedure check after the header alteration
                    // just above.
                    verifyDefaultStoredProcedures();

                    // Builds the indexes. This call closes the wait form in its finally block
                    // whether it succeeds or fails.
                    CreaIndicesATablas();

                    // Because CreaIndicesATablas has just closed the wait form, this check means
                    // the menu caption is set only if a wait form is still visible.
                    if (SplashScreenManager.Default.IsSplashFormVisible)
                        SplashScreenManager.Default.SetWaitFormDescription("Verificando el menú...");
                    // The menu must exist before the ribbon. verifyAuditaNETRibbon adds ribbon
                    // items by the captions of the menu options created here.
                    verifyAuditaNETMenu();

                    verifyAuditaNETRibbon();

                    // The boolean result is ignored; the method always returns true.
                    InstallBackgroundImage();

                    CLS_PermissionBAL permBal = new CLS_PermissionBAL();
                    // Permissions are checked after the menu and ribbon have been created or
                    // updated.
                    permBal.VerifyAuditaNetPermissions();

                    // FixIEBrowserEmulator has no try block, so a registry failure there reaches
                    // the catch of this method and rolls back the whole run.
                    // AddJSONReadRegistryKey, called next, catches its own errors and returns
                    // false instead.
                    FixIEBrowserEmulator();
                    AddJSONReadRegistryKey();

                    CLS_Verificacion_BAL verifyBAL = new CLS_Verificacion_BAL();
                    verifyBAL.AlterFieldsBySQL();

                    // From here on no wait form is shown; the remaining steps run without a
                    // progress caption.
                    if (SplashScreenManager.Default != null)
                        if (SplashScreenManager.Default.IsSplashFormVisible)
                            SplashScreenManager.CloseForm();

                    // Has to follow verifyAuditaNETMenu. It searches for the LISTA option
                    // "Procesos Iniciales" that the menu builds with the initial task list id as
                    // its long description.
                    SetMenuOptionInClientConfig();

                    CLS_GeneralConfig_BAL GeneralConfig_BAL = new CLS_GeneralConfig_BAL();
                    // Called with true on every run, so the stored setting is written each time
                    // the module starts.
                    GeneralConfig_BAL.UpdateFieldVisualizarResumen(true);

                    LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69BAL art69 = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69BAL();
                    // Both Articulo 69 variants check their mail template first and then get or
                    // create their own template, in the order 69, 69B, 69, 69B.
                    art69.VerifyMailTemplate();
                    LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69B_BAL  art69B = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69B_BAL();
                    art69B.VerifyMailTemplate();
                    art69.GetOrCreateTemplateArticulo69();
                    art69B.GetOrCreateTemplateArticulo69B();

                    CLS_ExclusionesREP_BAL exclsREP = new CLS_ExclusionesREP_BAL();
                    // Columns of the REP exclusions table are adjusted after the tables above
                    // exist.
                    exclsREP.AlterColumns(); 

                    //Pagos
                    new CLS_ComplementosPagosSATBAL().AlterTipoFactorANDTasaOCuota();
                    // Each payment-complement check uses its own short-lived instance. The next
                    // statement imports the CFDI use catalog from Excel on every run.
                    new CLS_ComplementosPagosSATBAL().CheckFieldsPagosPagosSAT();
                    new CLS_ComplementosPagosSATBAL().CheckFieldsDoctoRelacionadoSAT();
                    new CLS_ComplementosPagosSATBAL().CheckFieldsPagosRetencionSAT();
                    new CLS_ComplementosPagosSATBAL().CheckFieldsPagosTrasladoSAT();

                    //Uso de CFDI
                    new CLS_CFDIUsoCfdiBAL().ImportFromExcel();
                    
                    // Checks detail, foreign trade and payment fields just before the duplicate
                    // menu items are removed and the transaction is committed.
                    VerifyFields();

                    // Runs after every menu step, so duplicates created by this same run are also
                    // seen.
                    FixItemsMenuDuplicados();

                    // Reached only when every step above has succeeded; the commit ends the
                    // transactions begun by StartConnectionsAndTransactions.
                    CHKConnections.CloseWithCommit();
                }
            }
            catch (Exception ex)
            {
                // Closes any wait form still on screen so that a failure does not leave it
                // showing.
                if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                    SplashScreenManager.CloseForm();

                // The rollback is attempted only when the static SqlHelper.CHKConnections is
                // non-null, which is the case once the hand-over inside the if block has run.
                if (SqlHelper.CHKConnections != null)
                    CHKConnections.CloseWithRollBack();

                // The new exception carries only the message text, prefixed with the method name.
                throw new Exception(String.Format("ExecuteAssemblyBookStructure: {0}", ex.Message));
            }

            // Returns the base verification result, or 0 when no connection was available.
            return result;
        }

        /// <summary>
        /// Delegates to the fixes DAL, which adjusts the stored process buttons; it runs after the
        /// procedure and subset steps and before the SAT process tables are created.
        /// </summary>
        public void DataBaseFixes()
        {
            CLS_Fixes_DAL Fixes = new CLS_Fixes_DAL();
            Fixes.fixProcessButtons();
        }

        public void FixItemsMenuDuplicados()
        {
             CLS_Fixes_DAL Fixes = new CLS_Fixes_DAL();
             // Passes the module's program code together with a fixed version string to the DAL
             // that removes duplicate menu items.
             Fixes.FixItemsMenuDuplicados(m_AssemblyName, "4.0.3.2");
        }

        /// <summary>
        /// Creates the helps that reports later attach to their questions, including the origin
        /// help without payroll that verifyDefaultReport looks up by name.
        /// </summary>
        public void Ayudas()
        {
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Funciones.CLS_Funciones funciones = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Funciones.CLS_Funciones();
            funciones.AyudaOrigenFiltradoSinNomina();

            CLS_Reports_BAL clsReports = new CLS_Reports_BAL();
            clsReports.CreateGroupHelpers();
        }

        /// <summary>
        /// Agregar columnas a la base de datos que son particulares de Auditanet
        /// </summary>
        private void RequiredColumns()
        {
            // Any SQL error is rethrown with the method name prefixed, which aborts startup and
            // rolls back.
            try
            {
                // Idempotent: the column is added only when sys.columns has no row with that name
                // for dbCONFIG99. Because the new column is NOT NULL with DEFAULT(1), SQL Server
                // fills existing rows with 1.
                string query = @"IF NOT EXISTS(SELECT 1 FROM sys.columns 
                          WHERE Name = N'BackupFrecuency'
                          AND Object_ID = Object_ID(N'dbCONFIG99'))
                        BEGIN
                        ALTER TABLE[dbCONFIG99] ADD[BackupFrecuency] INT NOT NULL DEFAULT(1)
                        END";

                SqlHelper.ExecuteNonQuery(query, CONFIG.EstuderConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("RequiredColumns: {0}", ex.Message));
            }
        }

        /// <summary>
        ///     This function will be used to create all the default subsets or configurations for AuditaNET in GUARDATA
        /// </summary>
        private void verifyDefaultSubsets()
        {
            #region I. Bitacora

            //SubSet Configuration
            CLS_Bitacora_BAL Bitacora_BAL = new CLS_Bitacora_BAL();
            // The SAT Bitacora subset is requested with argument 0 and the Guardata one below with
            // 1; the values are passed through unchanged.
            Bitacora_BAL.GetOrCreateBitacoraSubset(0);


            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_BitacoraBAL BitacoraBal = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_BitacoraBAL();

            BitacoraBal.GetOrCreateBitacoraSubset(1);

            #endregion

            #region II. More SubSet Configuration

            //Proveedor - Producto SubSet Configuration
            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eProductSupplier
                eExtendedProductSupplier = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eProductSupplier();
            // Product-supplier, product, product-worker and worker subsets are requested in that
            // order, each from its own extended-component class in the Guardata layer.
            eExtendedProductSupplier.GetOrCreateDefaultSubset();

            //Producto SubSet Configuration
            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eProduct
                eExtendedProduct = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eProduct();
            eExtendedProduct.GetOrCreateDefaultSubset();

            //Producto Trabajador SubSet Configuration
            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eProductTrabajador
                eProductTrabajador = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eProductTrabajador();
            eProductTrabajador.GetOrCreateDefaultSubset();

            //Trabajador / Empleado SubSet Configuration
            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eTrabajador eExtendedTrabajador =
                new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eTrabajador();
            eExtendedTrabajador.GetOrCreateDefaultSubset();

            //Trabajador / Empleado SubSet Configuration
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_EmployeeBAL Employee = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_EmployeeBAL();
            // The CoreFoundation employee class also gets its default subset, in addition to the
            // Guardata eTrabajador one just above.
            Employee.GetOrCreateDefaultSubset();

            //Pagos SubSet Configuration
            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos.CLS_RecepcionPagosBAL eExtendedPagos = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos.CLS_RecepcionPagosBAL();
            // One generic subset is created for each side, Proveedores and Clientes. Both results
            // are used right away through their Id, so each call has to return a subset.
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo providersSubset = eExtendedPagos.GetOrCreateSubsetGenericPagosProveedoresClientes(1, "Proveedores");
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo customersSubset = eExtendedPagos.GetOrCreateSubsetGenericPagosProveedoresClientes(1, "Clientes");
            // Adds the visual buttons to each of the two payment subsets in turn.
            eExtendedPagos.AddBotonesVisualesToSubsetPagosProveedoresClientes(providersSubset.Id, 1);
            eExtendedPagos.AddBotonesVisualesToSubsetPagosProveedoresClientes(customersSubset.Id, 1);

            // Descargar y generar archivo SUAEMEROM5
            CLS_EmployeeSAT_BAL mEmployeeSAT_BAL = new CLS_EmployeeSAT_BAL();
            // The inner call gets or creates the payroll-by-worker subset; its Id then receives
            // the button for the SUA file download.
            mEmployeeSAT_BAL.addButontoSubset(mEmployeeSAT_BAL.GetOrCreateDefaultSubsetNominaXTrabajador().Id);

            //Resultado SubSet Configuration
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_ResultSATProcess_BAL ResultSATProcess_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_ResultSATProcess_BAL();
            // The subset for SAT process results.
            ResultSATProcess_BAL.GetOrCreateDefaultSubset();

            //ProveedoresFactoraje SubSet Configuration
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_ProveedoresFactorajeERP_BAL ProveedorFactoraje = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_ProveedoresFactorajeERP_BAL();
            ProveedorFactoraje.GetOrCreateDefaultSubset();

            //ClavesDiesel SubSet Configuration
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_ClavesDiesel_BAL ClavesDiesel_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_ClavesDiesel_BAL();
            // The four diesel subsets are requested here and again in verifyDefaultIntegrador.
            ClavesDiesel_BAL.GetOrCreateDefaultSubset();

            //CuotasAnualesDiesel SubSet Configuration
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL CuotasAnualesDiesel_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL();
            CuotasAnualesDiesel_BAL.GetOrCreateDefaultSubset();

            //CuotasDiesel SubSet Configuration
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaDiesel_BAL Cuotasdiesel_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaDiesel_BAL();
            Cuotasdiesel_BAL.GetOrCreateDefaultSubset();

            //FormaDePagoDiesel SubSet Configuration
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_FormaDePagoDiesel_BAL FormaDePagodiesel_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_FormaDePagoDiesel_BAL();
            FormaDePagodiesel_BAL.GetOrCreateDefaultSubset();

            // Tipo Relacion subsets for both origins, passed as lower-case "clientes" and
            // "proveedores".
            CLS_SubsetDefault_BAL clean = new CLS_SubsetDefault_BAL();
            clean.GetOrCreateSubsetTipoRelacionSAT("clientes");
            clean.GetOrCreateSubsetTipoRelacionSAT("proveedores");
            #endregion
        }

        /// <summary>
        ///     This function will be used to create all the default subsets or configurations for AuditaNET in INTEGRADOR Component
        /// </summary>
        private void verifyDefaultIntegrador()
        {
            #region I. Supplier

            // Supplier and customer BALs are each created once and reused for their view, subset,
            // integrador buttons and product subsets.
            CLS_Proveedores_BAL Supplier_BAL = new CLS_Proveedores_BAL();

            // View
            Supplier_BAL.getOrCreateDefaultView();

            // SubSet
            Supplier_BAL.addButontoSubset(Supplier_BAL.createDefaultSubset().Id);

            #endregion

            #region II. Client

            CLS_Clientes_BAL Customer_BAL = new CLS_Clientes_BAL();

            // View
            Customer_BAL.getOrCreateDefaultView();

            // SubSet
            Customer_BAL.addButontoSubset(Customer_BAL.createDefaultSubset().Id);

            #endregion

            #region III. Client - Supplier Integrador

            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eSupplier
                eSupplier = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eSupplier();
            // GetOrCreateDefaultIntegrador is called anew for each of the four supplier button
            // methods, which receive its Id. The customer block repeats the same four-call
            // pattern.
            Supplier_BAL.addButon2Integrador(eSupplier.GetOrCreateDefaultIntegrador().Id);
            Supplier_BAL.addButon2IntegradorDetalle(eSupplier.GetOrCreateDefaultIntegrador().Id);
            Supplier_BAL.addProductsSupplierButon2Integrador(eSupplier.GetOrCreateDefaultIntegrador().Id);
            Supplier_BAL.addProductsSupplierButon2IntegradorDetalle(eSupplier.GetOrCreateDefaultIntegrador().Id);


            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eClient eClient =
                new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL.eClient();
            Customer_BAL.addButon2Integrador(eClient.GetOrCreateDefaultIntegrador().Id);
            Customer_BAL.addButon2IntegradorDetalle(eClient.GetOrCreateDefaultIntegrador().Id);
            Customer_BAL.addProductsClientButon2Integrador(eClient.GetOrCreateDefaultIntegrador().Id);
            Customer_BAL.addProductsClientButon2IntegradorDetalle(eClient.GetOrCreateDefaultIntegrador().Id);

            // NOMINA PARA EMPLEADOS EN INTEGRADOR
            CLS_EmployeeSAT_BAL mEmployeeSAT_BAL = new CLS_EmployeeSAT_BAL();
            // The employee integrador may come back null. The two employee buttons are added only
            // when it exists.
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo ic
                = mEmployeeSAT_BAL.GetOrCreateDefaultIntegrador();
            if (ic != null)
            {
                // Puts the payroll button on the subset stored under the code
                // "eSubconjuntoEmployee". That subset's Id is read directly, so it has to exist
                // once an integrador has been returned.
                mEmployeeSAT_BAL.AddButtonNominaToSubset(new CLS_SubSet().GetSubSetConfiguration("eSubconjuntoEmployee").Id);
                mEmployeeSAT_BAL.AddButtonEmployeeToIntegrador(ic.Id);
            }

            #endregion

            // Product subsets for customers and suppliers are requested after the integrador
            // buttons.
            Customer_BAL.getOrCreateProductClientSubset();
            Supplier_BAL.getOrCreateProductSupplierSubset();

            {
                //ClavesDiesel SubSet Configuration
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_ClavesDiesel_BAL ClavesDiesel_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_ClavesDiesel_BAL();
                // The same four diesel subset calls made in verifyDefaultSubsets run again here,
                // in the same order.
                ClavesDiesel_BAL.GetOrCreateDefaultSubset();

                //CuotasAnualesDiesel SubSet Configuration
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL CuotasAnualesDiesel_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL();
                CuotasAnualesDiesel_BAL.GetOrCreateDefaultSubset();

                //CuotasDiesel SubSet Configuration
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaDiesel_BAL Cuotasdiesel_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaDiesel_BAL();
                Cuotasdiesel_BAL.GetOrCreateDefaultSubset();

                //FormaDePagoDiesel SubSet Configuration
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_FormaDePagoDiesel_BAL FormaDePagodiesel_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_FormaDePagoDiesel_BAL();
                FormaDePagodiesel_BAL.GetOrCreateDefaultSubset();
            }
        }

        /// <summary>
        /// Creates the last-update environment variable for the SAT viewers; any error is rethrown
        /// with this method's name in front.
        /// </summary>
        private void VerifyDefaultMinetraEnv()
        {
            try
            {
                LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_VisoresSATBAL BALVisor = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_VisoresSATBAL();
                // Uses the Guardata viewer BAL; the AuditaNET CLS_VisoresSATBAL is only used in
                // GetDefaultBookStruct.
                BALVisor.CreateVarEnvLastUpdate();
            }
            catch (Exception ex)
            {
                throw new Exception("VerifyDefaultMinetraEnv: " + ex.Message);
            }
        }

        /// <summary>
        /// Seeds default rows into the catalogs before any report, subset or menu step reads them.
        /// Each catalog gets its own BAL and each call is made once per run.
        /// </summary>
        private void fillDefaultDataSource()
        {
            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gOrigen myGuataOrgin = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gOrigen();
            //Checamos que los Default estén creados
            myGuataOrgin.FillDefaulDataBase();

            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gTipoComprobante myGuardataTipoComprobante = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gTipoComprobante();
            // Tipo comprobante defaults are filled right after the origen defaults, then the SAT
            // and Guardata groupings.
            myGuardataTipoComprobante.FillDefaulDataBase();

            //Llenamos tablas de Agrupaciones por default
            CLS_AgrupacionesSAT_BAL myAgrup = new CLS_AgrupacionesSAT_BAL();
            myAgrup.FillDefaulDataBase();

            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AgrupacionesBAL myAgrupBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AgrupacionesBAL();
            myAgrupBAL.FillDefaulDataBase();



            CLS_GeneralConfig_BAL myGeneralConfig = new CLS_GeneralConfig_BAL();
            // General configuration defaults are filled here; ExecuteAssemblyBookStructure later
            // sets the summary view flag on the same table through UpdateFieldVisualizarResumen.
            myGeneralConfig.FillDefaultDAtabase();

            //Impresión de documentos
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper.CLS_ConfPaper_BAL myPaperConfig = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper.CLS_ConfPaper_BAL();
            // Paper, ERP and diesel defaults follow, each from a fully qualified class in its own
            // namespace.
            myPaperConfig.FillDefaultDAtabase();

            //ERP
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_ConfigERP_BAL myCONFIGERP = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_ConfigERP_BAL();
            myCONFIGERP.FillDefaultDatabase();

            //Default data for Diesel
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_ClavesDiesel_BAL ClavesDiesel_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_ClavesDiesel_BAL();
            ClavesDiesel_BAL.FillDefaultDatabase();

            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_FormaDePagoDiesel_BAL FormaDePagodiesel_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_FormaDePagoDiesel_BAL();
            FormaDePagodiesel_BAL.FillDefaultDatabase();

            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_FieldsImport_BAL fieldImportBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_FieldsImport_BAL();
            // Loads the import field definitions from CSV on every run, as part of default
            // seeding.
            fieldImportBAL.ImportarCSV();

            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CatalogosCFDI.CLS_CFDIClaveProdServBAL CatalogoImport = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CatalogosCFDI.CLS_CFDIClaveProdServBAL();
            // Inserts the default product and service key records; their index is created later in
            // CreaIndicesATablas.
            CatalogoImport.InsertDefaultRecords();
        }

        /// <summary>
        /// Crea el menú de opciones de AuditaNET.
        /// </summary>
        private void verifyAuditaNETMenu()
        {
            // Local helper that turns each icon resource into PNG bytes for the menu options.
            byte[] ToPng(Image image) => CLS_Image.ConvertImageToByteArray(image, ImageFormat.Png);

            try
            {
                LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo menuFilter = new LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo();
                menuFilter.ParentId = 0;
                menuFilter.ProgramCode = m_AssemblyName;
                CLS_MENU MenuBAL = new CLS_MENU();
                // Existing top-level AuditaNET menus are read by parent 0 and program code. The
                // list is not passed on, because every item below goes through
                // MenuBAL.CreateMenuItem and CreateMenuOption with a unique name.
                List<LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo> menus = MenuBAL.FindBy(menuFilter);
                LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book book = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book();
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet subSetBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet();
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL integradorBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL();
                // The "eIntegradorEmployee" integrador is fetched once; its Id goes into the
                // parameters of the Trabajadores option.
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo integradorEmployee = integradorBAL.GetEntityObject("eIntegradorEmployee");
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DashboardBAL dashboardBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DashboardBAL();

                // Root item of the whole tree. Every section below hangs from the id returned
                // here, and each section id is in turn the parent of its options.
                int mainMenu = MenuBAL.CreateMenuItem("0200010001", 0, m_AssemblyName, "", m_AssemblyName);

                #region Configuración

                // Each option passes ten arguments: unique name, parent id, caption, description,
                // option type, target file, parameter string, icon bytes, documentation path and
                // program code. EXE options differ only by the code after "&USR &PASS".
                int configMenu = MenuBAL.CreateMenuItem("0201010002", mainMenu, "Configuración", "", m_AssemblyName);
                int initMenu = MenuBAL.CreateMenuItem("0201010003", configMenu, "Inicializa Sistema", "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0201020004", initMenu, "Asistente de Configuración", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAD", ToPng(Properties.Resources.Configuration_Wizard), "", m_AssemblyName);

                int basicMenu = MenuBAL.CreateMenuItem("0201010005", configMenu, "Configuración Básica", "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0201020006", basicMenu, "Datos de la Empresa", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAC", ToPng(Properties.Resources.datos_dela_empresa), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0201020007", basicMenu, "Configuración General", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAD", ToPng(Properties.Resources.configuracion_general), "", m_AssemblyName);

                int advancedMenu = MenuBAL.CreateMenuItem("0201010008", configMenu, "Configuración Avanzada", "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0201020009", advancedMenu, "Catalogo de Clasificaciones SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCH", ToPng(Properties.Resources.catalogode_clasificacion_sat), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0201020010", advancedMenu, "Configuración FIEL", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBF", ToPng(Properties.Resources.configuracion_fiel), "", m_AssemblyName);

                #endregion

                #region Operación

                int operationMenu = MenuBAL.CreateMenuItem("0202010011", mainMenu, "Operación", "", m_AssemblyName);
                // The daily operation group holds the download, mass download, metadata and
                // cancellation submenus.
                int dailyMenu = MenuBAL.CreateMenuItem("202010012", operationMenu, "Diaria", "", m_AssemblyName);

                int downloadMenu = MenuBAL.CreateMenuItem("0202010013", dailyMenu, "Descarga", "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0202020014", downloadMenu, "Analisis Metadatos vs Descargados", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANDJ", ToPng(Properties.Resources.analisis_metados_descargados), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0202020015", downloadMenu, "Descarga por navegador SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAA", ToPng(Properties.Resources.descarga_por_navegador), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0202020016", downloadMenu, "Importación <2000 SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBL", ToPng(Properties.Resources.importacion_2000), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0202020017", downloadMenu, "Resumen de descargas", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCA", ToPng(Properties.Resources.resumen_de_descargas), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0202020018", downloadMenu, "Descarga por UUID", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANED", ToPng(Properties.Resources.EmptyTableRowSeparator_32x32), "", m_AssemblyName);

                int massDownloadMenu = MenuBAL.CreateMenuItem("0202010020", dailyMenu, "Descarga Masiva", "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0202020021", massDownloadMenu, "Envio de Solicitud", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCM", ToPng(Properties.Resources.envio_de_solicitud), "", m_AssemblyName);
                // Several mass-download options add extra numbers after their code; those values
                // are passed to the executable as they stand.
                MenuBAL.CreateMenuOption("0202020022", massDownloadMenu, "Monitor de Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCN 1 0", ToPng(Properties.Resources.monitor_solicitudes), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0202020023", massDownloadMenu, "Monitor Multiempresa", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCZ 1 0", ToPng(Properties.Resources.monitor_multiempresa), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0202020024", massDownloadMenu, "Descarga e Importación", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCO 1 0", ToPng(Properties.Resources.Descarga_e_importacion), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0202020025", massDownloadMenu, "Descarga Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANDA 1 0 1 0", ToPng(Properties.Resources.descarga_de_solicitudes), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0202020026", massDownloadMenu, "Importación Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANDB 1 0 1 0 ", ToPng(Properties.Resources.importacion_solicitudes), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0202020027", massDownloadMenu, "Paquetes Descargados", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCV", ToPng(Properties.Resources.paq_down), "", m_AssemblyName);
                // Although it is written among the mass-download options, this entry is placed
                // under downloadMenu, not massDownloadMenu.
                MenuBAL.CreateMenuOption("0202020028", downloadMenu, "Historial de Solicitudes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCQ", ToPng(Properties.Resources.historial_de_solicitudes), "", m_AssemblyName);

                int metadataMenu = MenuBAL.CreateMenuItem("0202010029", dailyMenu, "Metadatos", "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0202020030", metadataMenu, "Análisis de Metadatos", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCT", ToPng(Properties.Resources.analisis_de_metadatos), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0202020031", metadataMenu, "Fechas Analizadas", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCU", ToPng(Properties.Resources.fechas_analizadas), "", m_AssemblyName);

                int cancelMenu = MenuBAL.CreateMenuItem("0202010032", dailyMenu, "Cancelaciones", "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0202020033", cancelMenu, "Verificación Cancelados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBQ", ToPng(Properties.Resources.verificacion_cancelados_sat), "", m_AssemblyName);

                int catalogMenu = MenuBAL.CreateMenuItem("0202010034", operationMenu, "Catálogos", "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0202020035", catalogMenu, "Clientes", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAM", ToPng(Properties.Resources.clientes), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0202020036", catalogMenu, "Proveedores", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAK", ToPng(Properties.Resources.proveedores), "", m_AssemblyName);
                // The only INTEGRADOR option. Its target is the integrador code and its parameter
                // string ends with that integrador's numeric Id.
                MenuBAL.CreateMenuOption("0202020037", catalogMenu, "Trabajadores", "", "INTEGRADOR", "eIntegradorEmployee", String.Format("&USR &PASS {0}", integradorEmployee.Id.ToString()), ToPng(Properties.Resources.trabajadores), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0202020038", catalogMenu, "Productos", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAN", ToPng(Properties.Resources.productos), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0202020039", catalogMenu, "Rel. productos por Proveedor", "Relación productos por proveedor", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAÑ", ToPng(Properties.Resources.productos_por_proveedor), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0202020040", catalogMenu, "Perc. y Ded. por Trabajador", "Percepciones y deducciones por trabajador", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAO", ToPng(Properties.Resources.percepciones_y_deducciones), "", m_AssemblyName);

                #endregion

                #region Reportes

                int reportsMenu = MenuBAL.CreateMenuItem("0203010041", mainMenu, "Reportes", "", m_AssemblyName);
                int operativeMenu = MenuBAL.CreateMenuItem("0203010042", reportsMenu, "Operativos", "", m_AssemblyName);

                int auditMenu = MenuBAL.CreateMenuItem("0203010043", operativeMenu, "Auditoría", "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020044", auditMenu, "Auditar", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAI", ToPng(Properties.Resources.Auditar), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020045", auditMenu, "Auditar Nómina", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANEJ", ToPng(Properties.Resources.auditar_nomina), "", m_AssemblyName);

                int cfdiMenu = MenuBAL.CreateMenuItem("0203010046", operativeMenu, "CFDI", "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020047", cfdiMenu, "Comprobantes Importados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAB", ToPng(Properties.Resources.comprobantes_importados_sat), "", m_AssemblyName);
                // Unlike the other EXE options, this one runs Guardata.exe with a Guardata code.
                MenuBAL.CreateMenuOption("0203020048", cfdiMenu, "Comprobantes por Rango SAT", "", "EXE", "Guardata.exe", "&USR &PASS GBE 1", ToPng(Properties.Resources.comprobantes_rango), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020049", cfdiMenu, "Comprobantes Cancelados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCG 1", ToPng(Properties.Resources.comprobantes_cancelados), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020050", cfdiMenu, "Resumen Anual SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAG", ToPng(Properties.Resources.resumen_anual_sat), "", m_AssemblyName);
                // A REPORTE option takes a report id as its parameter. The id is looked up by
                // report name at the moment the menu is built, so the report must already exist,
                // which verifyDefaultReport takes care of earlier.
                MenuBAL.CreateMenuOption("0203020051", cfdiMenu, "Facturas Detallado", "", "REPORTE", "", new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL().GetId("AuditaNET_FacturasDetallado").ToString(), ToPng(Properties.Resources.reporte_anual_productos_sat), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020052", cfdiMenu, "Búsqueda Avanzada SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANRN 1", ToPng(Properties.Resources.Busqueda_Avanzada_SAT), "", m_AssemblyName);

                int paymentsMenu = MenuBAL.CreateMenuItem("0203010053", operativeMenu, "Pagos", "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020054", paymentsMenu, "Comprobantes con pagos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBR 1", ToPng(Properties.Resources.comprobantes_de_pago), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020055", paymentsMenu, "Complementos de Pagos Emitidos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBY", ToPng(Properties.Resources.complementos_pago_emitidos), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020056", paymentsMenu, "Complementos de Pagos Recibidos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBX", ToPng(Properties.Resources.complementos_pago_recibidos), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020057", paymentsMenu, "Resumen Anual de Pagos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBS 1", ToPng(Properties.Resources.resumenanual_de_pagos), "", m_AssemblyName);

                int payrollMenu = MenuBAL.CreateMenuItem("0203010058", operativeMenu, "Nómina", "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020059", payrollMenu, "Nóminas Importadas SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANFD 1", ToPng(Properties.Resources.nominas_importadas_sat), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020060", payrollMenu, "Recibos de Nóminas Duplicados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBV", ToPng(Properties.Resources.recibo_de_nomina_duplicados), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020061", payrollMenu, "Recibos de Nóminas Detallados SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBW", ToPng(Properties.Resources.recibos_nomina_detallados), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020062", payrollMenu, "Per. y Ded. sumarizados", "Percepciones y deducciones, Busqueda Fecha Pago", "EXE", m_DefaultGuardataExe, "&USR &PASS ANEW", ToPng(Properties.Resources.per_ded_sumarizados), "", m_AssemblyName);

                int taxesMenu = MenuBAL.CreateMenuItem("0203010063", operativeMenu, "Impuestos", "", m_AssemblyName);
                // The id comes from the static GetOrCreateReportedevoluciónIVASAT, which
                // verifyDefaultReport also calls.
                MenuBAL.CreateMenuOption("0203020064", taxesMenu, "Reporte Devolución IVA SAT", "", "REPORTE", "", CLS_Reports_BAL.GetOrCreateReportedevoluciónIVASAT().ToString(), ToPng(Properties.Resources.reporte_devolucion_iva_sar), "", m_AssemblyName);

                int managementMenu = MenuBAL.CreateMenuItem("0203010065", reportsMenu, "Gerenciales", "", m_AssemblyName);

                int managementAuditMenu = MenuBAL.CreateMenuItem("0203010066", managementMenu, "Auditoría", "", m_AssemblyName);
                // DASHBOARD options pass the dashboard id, looked up by name, as their parameter.
                // verifyDashboards runs before this method so that these ids can be read.
                MenuBAL.CreateMenuOption("0203020067", managementAuditMenu, "Dashboard Clave Producto Servicio", "Claves de producto/servicio SAT", "DASHBOARD", "", dashboardBAL.GetId("Dashboard_AN_ClaveProductoServicio").ToString(), ToPng(Properties.Resources.product_service), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020068", managementAuditMenu, "Dashboard Usos de CFDI General", "Dashboard sobre Uso CFDI", "DASHBOARD", "", dashboardBAL.GetId("Dashboard_AN_Uso_CFDI_General").ToString(), ToPng(Properties.Resources.cfdi_general), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020069", managementAuditMenu, "Dashboard Uso de CFDI Incidencias", "Dashboard sobre Uso CFDI & Regimen Fiscal", "DASHBOARD", "", dashboardBAL.GetId("Dashboard_AN_Uso_CFDI_Incidencias").ToString(), ToPng(Properties.Resources.cfdi_incidencias), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020070", managementAuditMenu, "Dashboard CFDI Ingreso Parci...", "Resumen de Parcialidades - Ingreso", "DASHBOARD", "", dashboardBAL.GetId("Dashboard_AN_CFDI_Parcialidades_Ingreso").ToString(), ToPng(Properties.Resources.cfdi_recibido), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020071", managementAuditMenu, "Dashboard CFDI Egreso Parcia...", "Resumen de Parcialidades - Egreso", "DASHBOARD", "", dashboardBAL.GetId("Dashboard_AN_CFDI_Parcialidades_Egreso").ToString(), ToPng(Properties.Resources.cfdi_emitido), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020072", managementAuditMenu, "Dashboard Visor Detalle Ingreso", "Dashboard similar al Portal del SAT", "DASHBOARD", "", dashboardBAL.GetId("Dashboard_Visor_Ingreso_SAT_AuditaNet").ToString(), ToPng(Properties.Resources.Chart), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020073", managementAuditMenu, "Dashboard Visor Versus Ingreso", "Dashboard comparativo AuditaNet vs Portal del SAT", "DASHBOARD", "", dashboardBAL.GetId("Dashboard_Visor_Ingreso_SAT_Versus").ToString(), ToPng(Properties.Resources.Chart), "", m_AssemblyName);
                // Unique names for menu entries need not follow screen order; these dashboard
                // entries use codes beyond the "Procesos" block while sitting in the management
                // audit section.
                MenuBAL.CreateMenuOption("0203020094", managementAuditMenu, "Dashboard Monitor de VisoresSAT", "Monitor de visores del regimen simplificado", "DASHBOARD", "", dashboardBAL.GetId("Dashboard_Visores_SAT_Monitor_Global").ToString(), ToPng(Properties.Resources.Chart), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020095", managementAuditMenu, "Dashboard Pago Versus | VisoresSAT", "Pago del regimen simplificado", "DASHBOARD", "", dashboardBAL.GetId("Dashboard_Visores_SAT_Versus_Pago").ToString(), ToPng(Properties.Resources.Chart), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020096", managementAuditMenu, "Dashboard Versus - VisoresSAT", "Ingreso y egreso del regimen simplificado", "DASHBOARD", "", dashboardBAL.GetId("Dashboard_Visores_SAT_Versus_Ingreso_Egreso").ToString(), ToPng(Properties.Resources.Chart), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020097", managementAuditMenu, "Dashboard Ventas con ClaveProdServ", "Ventas ClaveProdServ", "DASHBOARD", "", dashboardBAL.GetId("Dashboard_ClaveProdServ_Ventas_General").ToString(), ToPng(Properties.Resources.Chart), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020098", managementAuditMenu, "Dashboard Compras con ClaveProdServ", "Compras ClaveProdServ", "DASHBOARD", "", dashboardBAL.GetId("Dashboard_ClaveProdServ_Compras_General").ToString(), ToPng(Properties.Resources.Chart), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020099", managementAuditMenu, "Dashboard Ventas 80/20", "Ventas 80/20", "DASHBOARD", "", dashboardBAL.GetId("Dashboard_ClaveProdServ_Ventas_80_20").ToString(), ToPng(Properties.Resources.Chart), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020100", managementAuditMenu, "Dashboard Compras 80/20", "Compras 80/20", "DASHBOARD", "", dashboardBAL.GetId("Dashboard_ClaveProdServ_Compras_80_20").ToString(), ToPng(Properties.Resources.Chart), "", m_AssemblyName);

                int managementCfdiMenu = MenuBAL.CreateMenuItem("0203010074", managementMenu, "CFDI", "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020075", managementCfdiMenu, "Reporte Empresa vs SAT Anual", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANCX", ToPng(Properties.Resources.reporte_empresa_vs_sat_anual), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020076", managementCfdiMenu, "Reporte Anual Cliente/Proveedor SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAR", ToPng(Properties.Resources.reporte_anual_clienteproveedor), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020077", managementCfdiMenu, "Reporte Clientes 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAS", ToPng(Properties.Resources.client_80_20), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020078", managementCfdiMenu, "Reporte Proveedores 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAT", ToPng(Properties.Resources.reporte_proveedores8020), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020079", managementCfdiMenu, "Reporte Ventas Anual", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAU", ToPng(Properties.Resources.report_vent), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020080", managementCfdiMenu, "Reporte Compras Anual", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAV", ToPng(Properties.Resources.reporte_compras_anual), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020081", managementCfdiMenu, "Reporte Ingresos vs. Egresos", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAW", ToPng(Properties.Resources.ingr_egre), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020082", managementCfdiMenu, "Reporte Ventas por Producto 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAX", ToPng(Properties.Resources.report_ven_80), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020083", managementCfdiMenu, "Reporte Compras por Producto 80-20", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAY", ToPng(Properties.Resources.report_comp_80), "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020084", managementCfdiMenu, "Reporte Anual de Productos SAT", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANBB", ToPng(Properties.Resources.reporte_anual_productos_sat), "", m_AssemblyName);

                // Subset options use this class's own CreateMenuOption overload, which also takes
                // a long and short description; here they are the subset Id and Title. The subset
                // is read by code and both fields are used at once, so it has to exist by now.
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo clientRelationSubset = subSetBAL.GetSubSetConfiguration("Subset_Tipo_Relacion_Cliente");
                CreateMenuOption("0203020085", managementCfdiMenu, "Reporte Tipo Relacion - Cliente", "CFDI con tipo relacion con origen clientes", "SUBSET", "", "&USR &PASS " + clientRelationSubset.Id.ToString(), ToPng(Properties.Resources.Reports_icon), "", m_AssemblyName, clientRelationSubset.Id.ToString(), clientRelationSubset.Title);
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo supplierRelationSubset = subSetBAL.GetSubSetConfiguration("Subset_Tipo_Relacion_Proveedor");
                CreateMenuOption("0203020086", managementCfdiMenu, "Reporte Tipo Relacion | Proveedor", "CFDI con tipo relacion con origen proveedores", "SUBSET", "", "&USR &PASS " + supplierRelationSubset.Id.ToString(), ToPng(Properties.Resources.Reports_icon), "", m_AssemblyName, supplierRelationSubset.Id.ToString(), supplierRelationSubset.Title);

                int managementPaymentsMenu = MenuBAL.CreateMenuItem("0203010087", managementMenu, "Pagos", "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0203020088", managementPaymentsMenu, "Dashboard Pagos vs AuditaNet", "Dashboard Pagos vs AuditaNet", "DASHBOARD", "", dashboardBAL.GetId("eDash_PagosERPvsAuditaNET").ToString(), ToPng(Properties.Resources.Chart), "", m_AssemblyName);

                // Created with no children, and their ids are not kept.
                MenuBAL.CreateMenuItem("0203010089", managementMenu, "Nómina", "", m_AssemblyName);
                MenuBAL.CreateMenuItem("0203010090", managementMenu, "Impuestos", "", m_AssemblyName);

                #endregion

                #region Procesos

                int processMenu = MenuBAL.CreateMenuItem("0204010091", mainMenu, "Procesos", "", m_AssemblyName);
                MenuBAL.CreateMenuOption("0204020092", processMenu, "Verificación de tablas", "", "EXE", m_DefaultGuardataExe, "&USR &PASS ANAE", ToPng(Properties.Resources.verificacion_tablas), "", m_AssemblyName);
                // Creating or updating the task list here yields the id that becomes the option's
                // long description. SetMenuOptionInClientConfig later calls the same method and
                // filters on that id, so both calls must return the same number for the option to
                // be found.
                string taskListId = CreateOrUpdateInitialTaskList().ToString();
                // A LISTA option with short description "Procesos Iniciales";
                // SetMenuOptionInClientConfig looks for exactly this type and short description.
                CreateMenuOption("0204020093", processMenu, "Procesos Iniciales", "", "LISTA", "", "&USR &PASS " + taskListId, ToPng(Properties.Resources.procesos_iniciales), "", m_AssemblyName, taskListId, "Procesos Iniciales");

                #endregion

                // Runs after the tree is built, so menu rows still carrying the old payroll
                // parameter are rewritten.
                RepairMenu();
            }
            catch (Exception ex)
            {
                // Only the message of the original exception is carried forward.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// One-off rewrite of existing menu rows: rows whose parameter is the old Guardata payroll
        /// code are pointed at AuditaNET.exe with the code used by "Nóminas Importadas SAT".
        /// </summary>
        private void RepairMenu()
        {
            try
            {
                StringBuilder sql = new StringBuilder();
                // After the first successful run no row matches the WHERE clause, so later runs
                // change nothing. The program code literal 'Auditanet' matches the stored
                // "AuditaNET" only under a case-insensitive collation.
                sql.AppendLine("update dbDBFILE01 set PARAM01='&USR &PASS ANFD 1', ARCHIVO01='AuditaNET.exe' where PARAM01='&USR &PASS GAW 1' and ProgramCode='Auditanet'");
                // Runs against the Estuder configuration database, where the menu table lives.
                SqlHelper.ExecuteNonQuery(sql.ToString(), CONFIG.EstuderConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("RepairMenu: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Builds the AuditaNET ribbon page from menu option captions; any error is rethrown with
        /// only its message.
        /// </summary>
        private void verifyAuditaNETRibbon()
        {
            CLS_RibbonConfiguration RibbonBAL = new CLS_RibbonConfiguration();
            try
            {
                // The ribbon is touched only when CONFIG.LicenseSerial differs from the literal
                // "XXXX-XXXX-XXXX-XXXX". With that exact value the method returns without changes.
                if (CONFIG.LicenseSerial != "XXXX-XXXX-XXXX-XXXX")
                {
                    // The page id returned here is used for every group call below. Program codes
                    // are set on its groups, and the groups "Básico" and "Configuración" are
                    // cleaned before the new ones are added.
                    int pageId = RibbonBAL.RibbonAddPage(m_AssemblyName, m_AssemblyName);
                    RibbonBAL.RibbonFixGroupProgramCode(pageId, m_AssemblyName);
                    RibbonBAL.RibbonCleanObsoleteGroup(pageId, "Básico", m_AssemblyName);
                    RibbonBAL.RibbonCleanObsoleteGroup(pageId, "Configuración", m_AssemblyName);

                    // Group positions 0 and 1 set the order Descarga then Reportes. Item strings
                    // must match the captions given in verifyAuditaNETMenu exactly; "Analisis
                    // Metadatos vs Descargados", for example, is copied from the download menu.
                    int groupId = RibbonBAL.RibbonAddGroup(pageId, 0, "Descarga", m_AssemblyName);
                    List<string> items = new List<string>();
                    items.Add("Analisis Metadatos vs Descargados");
                    items.Add("Importación <2000 SAT");
                    items.Add("Envio de Solicitud");
                    // RibbonAddItems and RibbonRemoveMissingItems receive the same list, so the
                    // group is checked against these captions in both calls.
                    RibbonBAL.RibbonAddItems(groupId, items, m_AssemblyName);
                    RibbonBAL.RibbonRemoveMissingItems(groupId, items);

                    // groupId and items are reused for the second group, with a fresh list so
                    // nothing from Descarga carries over.
                    groupId = RibbonBAL.RibbonAddGroup(pageId, 1, "Reportes", m_AssemblyName);
                    items = new List<string>();
                    items.Add("Auditar");
                    items.Add("Comprobantes Importados SAT");
                    items.Add("Resumen Anual SAT");
                    items.Add("Resumen Anual de Pagos SAT");
                    RibbonBAL.RibbonAddItems(groupId, items, m_AssemblyName);
                    RibbonBAL.RibbonRemoveMissingItems(groupId, items);

                    // Runs last so it sees the page after both groups have been added and cleaned.
                    RibbonBAL.RibbonRemoveEmptyGroups(pageId);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Writes the background image next to the working directory when needed, sets a default
        /// theme, and registers the image with the client configuration. It always returns true.
        /// </summary>
        private bool InstallBackgroundImage()
        {
            string imageName = "auditanetBackgroundv001.png";
            // Environment.CurrentDirectory is the process working directory, which need not be the
            // program folder.
            string imagePath = Path.Combine(Environment.CurrentDirectory, imageName);
            CLS_ClientConfiguration configurationbal = new CLS_ClientConfiguration();
            LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo configuration = configurationbal.GetConfig();
            bool replaceImage = false;
            // With no stored configuration, neither the theme nor the image replacement check
            // applies; the file is only written if missing.
            if (configuration != null)
            {
                string[] previousImages = new string[] { "minetra.jpg", "auditanetBackground.png" };
                // An empty, whitespace or "Basic" theme is replaced by "Office 2019 White" and
                // saved at once.
                if (string.IsNullOrWhiteSpace(configuration.Theme) || configuration.Theme.Equals("Basic"))
                {
                    configuration.Theme = "Office 2019 White";
                    configurationbal.Save(configuration);
                }
                // Marks the image for replacement when the stored image name contains one of the
                // older names. For example, a path ending in "minetra.jpg" sets replaceImage.
                // string.Contains is case-sensitive, so "Minetra.jpg" would not.
                foreach (string previousImage in previousImages)
                {
                    if (!string.IsNullOrWhiteSpace(configuration.ImageName) && configuration.ImageName.Contains(previousImage))
                    {
                        replaceImage = true;
                        break;
                    }
                }
            }

            // The embedded resource is written when the file is missing or an older image was
            // configured, overwriting any existing file at that path.
            if (!File.Exists(imagePath) || replaceImage)
            {
                byte[] imageBytes = CLS_Image.ConvertImageToByteArray(Properties.Resources.auditanetBackground, ImageFormat.Png);
                CLS_FileAccess.WriteFile(imagePath, imageBytes);
            }

            // Registration happens only if the file exists, so a failed write leaves the
            // configuration untouched.
            if (File.Exists(imagePath))
                configurationbal.InstallBackgroundImage(imagePath);

            return true;
        }

        #region Creación de reportes por defaults

        /// <summary>
        ///     This function will be used to create all the default reports for AuditaNET.
        /// </summary>
        private void verifyDefaultReport()
        {
            #region I. gComprobanteSAT

            CLS_gComproanteSAT_BAL gComprobanteSAT_BAL = new CLS_gComproanteSAT_BAL();
            // Default print formats are requested for the SAT and Guardata comprobante and recibo
            // books first, each from its own BAL.
            gComprobanteSAT_BAL.GetOrCreateDefaultFormatPrint();

            #endregion

            #region II. gComprobante

            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gComprobanteBAL gComprobanteBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gComprobanteBAL();
            gComprobanteBAL.GetOrCreateDefaultFormatPrint();

            #endregion

            #region VI. ReciboSAT

            CLS_ReciboSAT_BAL ReciboSAT_BAL = new CLS_ReciboSAT_BAL();
            ReciboSAT_BAL.GetOrCreateDefaultFormatPrint();

            #endregion

            #region IV. Recibo

            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_ReciboBAL ReciboBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_ReciboBAL();
            ReciboBAL.GetOrCreateDefaultFormatPrint();

            #endregion

            #region VII. AuditaNET Reports

            // One report BAL instance serves the AuditaNET reports below and is reused in later
            // sections of this method.
            CLS_Reports_BAL clsReportsBAL = new CLS_Reports_BAL();

            //Si no existe el reporte Anual de Productos SAT lo creamos
            clsReportsBAL.getOrCreateReportProducts();

            //Crea el Cubo de Productos SAT (Reporte)
            clsReportsBAL.CreateProductsCube();

            //Si no existe el reporte de Resumen Mensual lo creamos
            clsReportsBAL.GetOrCreateResumenMensual();

            //Si no existe el reporte de Resumen Anual lo creamos
            clsReportsBAL.GetOrCreateResumenAnual();

            //Si no existe el reporte de Resumen Anual Pagos lo creamos
            clsReportsBAL.GetOrCreateResumenAnualPagos();

            //Si no existe el reporte de Resumen Anual Pagos (2) lo creamos
            clsReportsBAL.GetOrCreateResumenAnualPagos2();

            //Si no existe el reporte de Auditoria lo creamos
            clsReportsBAL.GetOrCreateReporteAuditoria();

            //Si no exite el reporte de comparativa de ventas lo creamos
            clsReportsBAL.getOrCreateReportComparativoClient();

            //Si no exite el reporte de comparativa de compras lo creamos
            clsReportsBAL.getOrCreateReportComparativoSupplier();

            //Si no existe el codigo para actualizar la clave de proveedor id sat lo creamos.
            clsReportsBAL.GetOrCreateUpdatePaymentId();

            //Si no existe el reporte de Auditoria2 lo creamos
            clsReportsBAL.GetOrCreateReporteAuditoria2();

            //Si no existe el reporte de Resumen Mensual de cancelados lo creamos
            clsReportsBAL.GetOrCreateResumenMensualCancelados();

            //Si no existe el reporte de Búsqueda Avanzada lo creamos
            clsReportsBAL.GetOrCreateBusquedaAvanzada();

            //Si no existe el reporte de Búsqueda Avanzada lo creamos
            clsReportsBAL.GetOrCreateBusquedaAvanzadaGuardata();
            #endregion

            #region VIII. Reports

            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL gMaestraBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
            // Generic reports and cubes are built from gMaestraBAL, mostly with the leading
            // argument 1 and the field-name objects created just below.
            gMaestraBAL.GetOrCreateGetGenericPayments(1);
            // The field-name objects are created once and shared by every generic report call that
            // follows.
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_gMaestraSATFieldNames gMaestraSATFields =
                new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_gMaestraSATFieldNames();
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_gComprobanteSATFieldNames gComprobanteSATFields = new
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_gComprobanteSATFieldNames();
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_gComprobanteDetalleSATFieldNames gComprobanteDetalleFields
                = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_gComprobanteDetalleSATFieldNames();
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_RecbioSATFieldNames ReciboSATFields = new
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_RecbioSATFieldNames();
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_PagoSATFieldsName PagosFields = new
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_PagoSATFieldsName();
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_DoctoRelacionadoSATFieldsName
                DoctoRelacionadoFields = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_DoctoRelacionadoSATFieldsName();

            // Duplicate-receipt and payroll Excel reports take the gMaestra, comprobante and
            // receipt field names.
            gMaestraBAL.GetOrCreateGetGenericRecibosDuplicados(1, gMaestraSATFields, gComprobanteSATFields, ReciboSATFields);
            //nomina
            gMaestraBAL.GetOrCreateGetGenericGetNominaExcel(1, gMaestraSATFields, gComprobanteSATFields, ReciboSATFields);


            // Payment reports are created once per origin, Proveedores then Clientes, with the
            // same field-name objects.
            gMaestraBAL.GetOrCreateGenericPagosProveedoresClientes(1, "Proveedores", gMaestraSATFields, PagosFields, DoctoRelacionadoFields);
            gMaestraBAL.GetOrCreateGenericPagosProveedoresClientes(1, "Clientes", gMaestraSATFields, PagosFields, DoctoRelacionadoFields);
            gMaestraBAL.GerCreateGenericComprobantes(1, gMaestraSATFields, gComprobanteSATFields);

            // Reporte de Auditoria de AuditaNET
            clsReportsBAL.GetOrCreateReporteAuditoria3();

            gMaestraBAL.GetOrCreateGetReporteFacturasDetallado(1, gMaestraSATFields, gComprobanteSATFields,
                gComprobanteDetalleFields);

            gMaestraBAL.GetOrCreateGetReporteFacturasResumen(1, gMaestraSATFields, gComprobanteSATFields);

            gMaestraBAL.GetOrCreateGetReporteGetVentasCliente_100(1, gMaestraSATFields, gComprobanteSATFields);
            gMaestraBAL.GetOrCreateGetReporteGetComprasProveedor_100(1, gMaestraSATFields, gComprobanteSATFields);
            gMaestraBAL.GetOrCreateGetReporteGetComprasProducto_100(1, gMaestraSATFields, gComprobanteSATFields,
                gComprobanteDetalleFields);
            gMaestraBAL.GetOrCreateGetReporteGetVentasProducto_100(1, gMaestraSATFields);
            gMaestraBAL.GetOrCreateGetReporteGetFacturasDuplicadas(1, gMaestraSATFields);
            gMaestraBAL.GetOrCreateGetReporteVentasAnualGeneric(1, gMaestraSATFields, gComprobanteSATFields);
            gMaestraBAL.GetOrCreateGetReporteComprasAnualGeneric(1, gMaestraSATFields, gComprobanteSATFields);
            gMaestraBAL.GetOrCreateReportVentasCliente8020Generic(1, gMaestraSATFields);
            gMaestraBAL.GetOrCreateReportComprasProveedores8020Generic(1, gMaestraSATFields, gComprobanteSATFields);
            gMaestraBAL.GetOrCreateReportComprasProductos8020Generic(1, gMaestraSATFields, gComprobanteSATFields, gComprobanteDetalleFields);
            gMaestraBAL.GetOrCreateReportIngresosVsEgresosGeneric(1);
            gMaestraBAL.GetOrCreateReportVentasProducto8020Generic(1, gMaestraSATFields, gComprobanteDetalleFields);
            // The only generic report whose id is kept. A positive id triggers the help assignment
            // below; 0 or less skips it.
            int reportProductosAnual2 = gMaestraBAL.GetOrCreateReportProductsAnual2Generic(1, gMaestraSATFields, gComprobanteSATFields, gComprobanteDetalleFields);

            if (reportProductosAnual2 > 0)
            {
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL ReportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();
                // The report's variables are read back so that the origin question can be found
                // among them.
                System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> questions = ReportBAL.GetReportVariables(reportProductosAnual2);
                if (questions != null && questions.Count > 0)
                {
                    // The filter name is compared ignoring case under the current culture, so
                    // "@origen" also matches.
                    LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo pregunta = questions.Find(x => x.FilterName.Equals("@ORIGEN", StringComparison.CurrentCultureIgnoreCase));
                    if (pregunta != null)
                    {
                        // Looks up the help that Ayudas created earlier in the startup sequence;
                        // its id is written to the question through the fixes DAL.
                        int helpId = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_HELP().GetHelpId("AYUDA-gOrigenFiltradoSinNomina");
                        CLS_Fixes_DAL fixes = new CLS_Fixes_DAL();
                        int updated = fixes.UpdateQuestionHelp(pregunta.Id, helpId);
                    }
                }
            }
            // Client and supplier cube, then the annual companies versus SAT dashboard report.
            gMaestraBAL.GetCreateClientSupplierCube(1, gMaestraSATFields);

            //GetOrCreateReportDashBoardEmpresasVsSATAnual
            gMaestraBAL.GetOrCreateReportDashBoardEmpresasVsSATAnual();

            // Invoice payment reports, once per origin, in the same Proveedores then Clientes
            // order.
            gMaestraBAL.GetOrCreateGenericFacturasPagosProveedoresClientes(1, "Proveedores", gMaestraSATFields, PagosFields, DoctoRelacionadoFields);
            gMaestraBAL.GetOrCreateGenericFacturasPagosProveedoresClientes(1, "Clientes", gMaestraSATFields, PagosFields, DoctoRelacionadoFields);

            //Si no existe el reporte Anual Auditanet lo creamos
            clsReportsBAL.GetOrCreateReporteAuditoriaFenreVik();

            //Si no existe el reporte de comprobantes detallado,lo creamos
            clsReportsBAL.GetOrCreateReporteComprobantesDetalladoSAT();

            //Si no existe el reporte de auditanomina, lo creamos.
            clsReportsBAL.GetOrCreateReporteAuditoriaNomina();

            //Si no existe el reporte de auditanomina con impuestos, lo creamos.
            clsReportsBAL.GetOrCreateReporteAuditoriaConImpuestos();

            //reporte Nominas SAT importadas
            CLS_ReciboSAT_BAL ReciboSAT = new CLS_ReciboSAT_BAL();
            // A fresh receipt BAL creates the imported SAT payroll report.
            ReciboSAT.GetOrCreateReportReporteNominasImportadasSAT();

            #region Reportes Pagos de ERP

            CLS_PagoConciliado_BAL conciliados = new CLS_PagoConciliado_BAL();
            // Four ERP payment reports come from one reconciliation BAL; the procedures they rely
            // on are checked in verifyDefaultStoredProcedures, which runs later in the startup
            // sequence.
            conciliados.GetOrCreateReportPagosERPConciliados();
            conciliados.GetOrCreateReportPagosERPNoEmitidos();
            conciliados.GetOrCreateReportPagosERPEstatusRFC();
            conciliados.GetOrCreateReportFacturasERPNoEmitidosComplementarios();

            #endregion

            CLS_CuotaDiesel_BAL cuotadiesel = new CLS_CuotaDiesel_BAL();
            // Monthly and annual diesel calculation reports, each from its own BAL.
            cuotadiesel.GetOrCreateReportCalculoDiesel();

            CLS_CuotaAnualDiesel_BAL cuotaanualdiesel = new CLS_CuotaAnualDiesel_BAL();
            cuotaanualdiesel.GetOrCreateReportCalculoDieselAnual();

            #endregion

            #region Reportes de Devolución de IVA

            // The same static call that verifyAuditaNETMenu uses for the VAT refund option.
            CLS_Reports_BAL.GetOrCreateReportedevoluciónIVASAT();

            #endregion

            #region Reportes de Catalogo de Cuentas
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ContabilidadElectronica.CLS_CatalogoCuenta_BAL catalogoCuenta = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ContabilidadElectronica.CLS_CatalogoCuenta_BAL();
            // Account catalog and trial balance reports, one BAL each from the electronic
            // accounting namespace.
            catalogoCuenta.GetOrCreateReportCatalogoCuenta();
            #endregion

            #region Reportes de Balanza de Catalogo de Cuentas
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ContabilidadElectronica.CLS_BalanzaComprobacion_BAL balanzacomprobacion = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ContabilidadElectronica.CLS_BalanzaComprobacion_BAL();
            balanzacomprobacion.GetOrCreateReportBalanzaComprobacion();
            #endregion

            #region AnalisisDescargadoSAT

            // Reuses clsReportsBAL for the downloaded SAT analysis and the dashboard reports
            // below.
            clsReportsBAL.GetOrCreateReportAnalisisDescargadoSAT();

            #endregion

            #region Reports Dashboards
            // Dashboard source reports are created here; verifyDashboards, which runs later,
            // builds the dashboards.
            clsReportsBAL.GetOrCreateReportDashboardCFDIParcialidades();
            clsReportsBAL.GetOrCreateReportDashboardUsoCFDI();
            clsReportsBAL.GetOrCreateReporteDashBoardReporteClaveProductoServicio();
            //GroupReportsDashboardVisorSAT
            clsReportsBAL.GetOrCreateGroupReportsDashboardVisorSAT();
            //GetOrCreateReportDashboardPagosERPvsAuditaNET
            clsReportsBAL.GetOrCreateReportDashboardPagosERPvsAuditaNET();

            #endregion

            #region Reportes de TipoRelacion

            // A second report BAL instance is used only for the Tipo Relacion section.
            CLS_Reports_BAL newReportsBAL = new CLS_Reports_BAL();

            // The common main and detail procedures are created and then executed before the four
            // reports that depend on them.
            newReportsBAL.GetOrCreateProcedureTipoRelacionMainCommon();
            newReportsBAL.GetOrCreateProcedureTipoRelacionDetCommon();
            newReportsBAL.ExecuteProceduresTipoRelacion();

            // One main and one detail report for each origin, proveedores first and then clientes,
            // all in lower case.
            newReportsBAL.GetOrCreateReportTipoRelacionSAT("main", "proveedores");
            newReportsBAL.GetOrCreateReportTipoRelacionSAT("detail", "proveedores");

            newReportsBAL.GetOrCreateReportTipoRelacionSAT("main", "clientes");
            newReportsBAL.GetOrCreateReportTipoRelacionSAT("detail", "clientes");

            #endregion

            #region   VISORES SAT    (VisualizadorCFDIs) REPORTES
            //GroupReportsDashboardVisoresSAT
            clsReportsBAL.CreateGroupReportsDashboardVisoresSAT();

            //GetOrCreateReportgMetadatosForVisorSAT
            clsReportsBAL.GetOrCreateReportgMetadatosForVisorSAT();

            //GetOrCreateReportVentasCompras
            clsReportsBAL.GetOrCreateReportVentasCompras();
            //GetOrCreateReportVentasComprasResumenRFCRazones
            clsReportsBAL.GetOrCreateReportVentasComprasResumenRFCRazones();
            //GetOrCreateReportVentasComprasResumenEntidadesFederativas
            clsReportsBAL.GetOrCreateReportVentasComprasResumenEntidadesFederativas();
            
            //GetOrCreateReportVentasComprasResumenDescripcionProdServ
            clsReportsBAL.GetOrCreateReportVentasComprasResumenDescripcionProdServ();
            #endregion
        }
        #endregion

        /// <summary>
        /// Creates Dashboard used by AuditaNET
        /// </summary>
        private void verifyDashboards()
        {
            // One dashboard BAL creates every dashboard the menu later links to by name.
            CLS_DashboardDefaultBAL defaultDashboard = new CLS_DashboardDefaultBAL();

            //Actualizar dashboards Pagos Parcialidades
            defaultDashboard.GetOrCreateDashCFDIParcialidades("Clientes");
            // Parcialidades dashboards for both origins, then Uso CFDI dashboards for "1" and "2",
            // passed through as given.
            defaultDashboard.GetOrCreateDashCFDIParcialidades("Proveedores");

            //Actualizar dashboards Uso CFDI
            defaultDashboard.GetOrCreateDashUsoCFDI("1");
            defaultDashboard.GetOrCreateDashUsoCFDI("2");

            //Actualizar dashboards Claves de producto/servicio SAT
            defaultDashboard.GetOrCreateIngresosxClaveProductoServicio();

            // Group dashboards and process dashboards for the SAT viewer, then the ERP payments
            // comparison, then the same pair for the multiple viewers.
            defaultDashboard.CreateGroupDashboardsVisorSAT();
            defaultDashboard.CreateGroupProcessesDashboardsVisorSAT();

            // Actualizar dashboards Pagos vs AuditaNet
            defaultDashboard.GetOrCreateDashboardPagosERPvsAuditaNET();

            defaultDashboard.CreateGroupDashboardsVisoresSAT();
            defaultDashboard.CreateGroupProcessesDashboardsVisoresSAT();

            //Huella de Mercado
            defaultDashboard.GetOrCreateDashboardComprasVentas("CLIENTES");
            // Sales and purchase dashboards, plain and 80/20, for upper-case "CLIENTES" then
            // "PROVEEDORES".
            defaultDashboard.GetOrCreateDashboardComprasVentas8020("CLIENTES");
            defaultDashboard.GetOrCreateDashboardComprasVentas("PROVEEDORES");
            defaultDashboard.GetOrCreateDashboardComprasVentas8020("PROVEEDORES");

            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL CuotaAnualDiesel = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel.CLS_CuotaAnualDiesel_BAL();
        }

        /// <summary>
        /// Creates Storeds Procedures used by AuditaNET with default values.
        /// </summary>
        private void verifyDefaultStoredProcedures()
        {
            // Runs twice during startup. It checks receipt procedures, report procedures, the ERP
            // payment and reconciliation procedures, the gMaestra comprobantes procedure, the
            // metadatos bulk insert and the viewer procedures, in that order.
            CLS_ReciboSAT_BAL Recibo = new CLS_ReciboSAT_BAL();
            Recibo.VerifyDefaultStored();

            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_ReciboBAL Reciboso = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_ReciboBAL();
            Reciboso.VerifyDefaultStored();

            CLS_Reports_BAL clsReportBAL = new CLS_Reports_BAL();
            clsReportBAL.VerifyDefaultProcedures();

            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagosERP_BAL pagosERP_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagosERP_BAL();
            // One ERP payments BAL checks seven procedures in sequence; the ERP reports created in
            // verifyDefaultReport use this same family.
            pagosERP_BAL.VerifyDefaultStored();
            pagosERP_BAL.VerifyStoredProcedureComparativa();
            pagosERP_BAL.VerifyStoredProcedurePagosSAT();
            pagosERP_BAL.VerifyStoredProcedurePagosERPNoEmitidos();
            pagosERP_BAL.VerifyStoredProcedureFacturasNoEmitidosComplementarios();
            pagosERP_BAL.VerifyStoredProcedureResumidoAnualPagos();
            pagosERP_BAL.VerifyStoredProcedureERPPagosEjecutivo();
            
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagoConciliado_BAL conciliadoERP_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagoConciliado_BAL();
            // Reconciliation procedures come after the ERP payment procedures in this list.
            conciliadoERP_BAL.VerifyStoredProcedureConciliacionPagosSAT();
            conciliadoERP_BAL.VerifyStoredProcedureConciliacionPagosParcialidadSAT();
            conciliadoERP_BAL.verifyDefaultStoredProcedures();

            CLS_gMaestraSAT_BAL gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
            gMaestraSAT_BAL.VerifyStoredProcedureComprobantesSAT();

            CLS_dbMetadatos_DAL _dbMetadatos = new CLS_dbMetadatos_DAL("");
            // The bulk insert procedure for the metadatos tables created earlier in
            // ExecuteAssemblyBookStructure.
            _dbMetadatos.VerifyStoredProcedureBULKINSERTTOTABLES();
            CLS_DefaultProceduresBAL defaultProceduresBAL = new CLS_DefaultProceduresBAL();
            defaultProceduresBAL.CreateProceduresVisoresSAT();
        }

        /// <summary>
        /// Creates Functions used by AuditaNET with default values.
        /// </summary>
        private void verifyDefaultFunctions()
        {
            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_ReciboBAL Reciboso = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_ReciboBAL();
            // Guardata receipt functions first, then Guardata gMaestra functions.
            Reciboso.VerifyDefaultFunctions();

            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL gMaestraBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
            gMaestraBAL.VerifyDefaultFunctions();
        }

        private void AltergMaestraSATNUM_DOCs()
        {
            try
            {
                // Runs a script from the resources against the book connection with a longer
                // timeout of 3600. Every exception is swallowed, so a failure here leaves no trace
                // and does not stop the caller.
                SqlHelper.ExecuteNonQuery(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources.script_gMaestraSAT_NUM_DOCs, CONFIG.CONN_STRING_BOOK, 3600);
            }
            catch
            {

            }
        }


        /// <summary>
        /// Asigna a la aplicación el modo emulación en versión 9 para Internet Explorer.
        /// <see cref="WebBrowser"/> 
        /// </summary>
        /// <returns></returns>
        private bool FixIEBrowserEmulator()
        {

            // Opened writable under the current user. When the subkey does not exist, OpenSubKey
            // returns null and the key is created.
            RegistryKey registroParaModificar = Registry.CurrentUser
                .OpenSubKey(@"SOFTWARE\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION", true);

            if (registroParaModificar == null)
            {
                registroParaModificar = Registry.CurrentUser
                    .CreateSubKey(@"SOFTWARE\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION");
            }

            // The value name is built from GetAssemblyName, the ProgramName resource plus ".exe".
            // The setting therefore applies to the process only if that resource matches the
            // executable's file name.
            registroParaModificar.SetValue(String.Format("{0}.exe", GetAssemblyName()), 9000, RegistryValueKind.DWord);

            registroParaModificar.Close();

            // Any registry exception propagates to ExecuteAssemblyBookStructure; otherwise it
            // returns true.
            return true;
        }


        /// <summary>
        /// Agrega la llave de registro para leer archivos de intercambio en formato JSON, esta se actualiza en cada ejecucion.
        /// </summary>
        /// <returns></returns>
        private bool AddJSONReadRegistryKey()
        {
            // Writes the CLSID and Encoding values under the application/json content type in
            // HKEY_CLASSES_ROOT on every run.
            try
            {
                RegistryKey registroParaModificar = Registry.ClassesRoot
                    .OpenSubKey(@"MIME\Database\Content Type\application/json", true);

                // When the subkey cannot be opened for writing, the code falls back to reading a
                // value and finally to creating the subkey.
                if (registroParaModificar == null)
                {
                    registroParaModificar = (RegistryKey)Registry.ClassesRoot.GetValue(@"MIME\Database\Content Type\application/json");
                    if (registroParaModificar == null)
                        registroParaModificar = Registry.ClassesRoot
                        .CreateSubKey(@"MIME\Database\Content Type\application/json");
                }

                // The values are written only when a key was obtained; it returns false otherwise.
                if (registroParaModificar != null)
                {
                    registroParaModificar.SetValue(@"CLSID", @"{25336920-03F9-11cf-8FD0-00AA00686F13}", RegistryValueKind.String);
                    registroParaModificar.SetValue(@"Encoding", new byte[] { 0x08, 0x00, 0x00, 0x00 }, RegistryValueKind.Binary);
                    registroParaModificar.Close();
                    return true;
                }
                return false;
            }
            catch
            {
                // Any exception, such as lacking rights to write under HKEY_CLASSES_ROOT, yields
                // false, so this step never aborts startup.
                return false;
            }
        }

        private void CreaIndicesATablas()
        {
            try
            {
                // Opens the wait form again, shows it if hidden, and sets the caption. Every
                // caption change after this is guarded, because the form may not be visible.
                SplashScreenManager.ShowForm(new System.Windows.Forms.Form(), typeof(WaitForm1), true, true, false);
                if (SplashScreenManager.Default != null)
                {
                    if (!SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.ShowWaitForm();
                    }
                    SplashScreenManager.Default.SetWaitFormDescription("Creando los índices para las tablas...");
                }

                //Crea los indices para la tabla de Comprobante SAT
                CLS_gComproanteSAT_BAL gComprobanteSAT_BAL = new CLS_gComproanteSAT_BAL();
                // Indexes on the comprobante table: the gMaestra id first, then the related CFDI
                // index.
                gComprobanteSAT_BAL.CreateIdgMaestraIndex();

                if (SplashScreenManager.Default != null)
                    if (SplashScreenManager.Default.IsSplashFormVisible)
                        SplashScreenManager.Default.SetWaitFormDescription("Creando indice relacion NC...");

                gComprobanteSAT_BAL.CreateIndexComprobanteCFDIRelacionado();

                //Crea los indices para la tabla de Recibo SAT
                CLS_ReciboSAT_BAL Recibo = new CLS_ReciboSAT_BAL();
                // Two indexes on the receipt table, by comprobante id and by payroll key.
                Recibo.CreateIdComprobanteIndex();
                Recibo.CreateClaveNominaIndex();



                //Crea los indices para la tabla de gMaestraSAT
                CLS_gMaestraSAT_BAL gMaestraSAT = new CLS_gMaestraSAT_BAL();
                LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL Product = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL();
                // gMaestraSAT gets four indexes in turn, each announced on the wait form when it
                // is visible.
                gMaestraSAT.CreateAnioMesOrigenIndex();

                if (SplashScreenManager.Default != null)
                    if (SplashScreenManager.Default.IsSplashFormVisible)
                        SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Resumen Anual...");

                gMaestraSAT.CreateResumenAnualIndex();

                if (SplashScreenManager.Default != null)
                    if (SplashScreenManager.Default.IsSplashFormVisible)
                        SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Comprobantes Importados...");

                gMaestraSAT.CreateComprobantesImportadosIndex();

                if (SplashScreenManager.Default != null)
                    if (SplashScreenManager.Default.IsSplashFormVisible)
                        SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Comprobantes Con Pago...");

                gMaestraSAT.CreateComprobantesConPagoIndex();

                if (SplashScreenManager.Default != null)
                    if (SplashScreenManager.Default.IsSplashFormVisible)
                        SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Productos...");

                // The product index is created against CONFIG.CONN_STRING_BOOK.
                Product.CreateIndexProductosNUM_DOCAndClave(CONFIG.CONN_STRING_BOOK);

                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CatalogosCFDI.CLS_CFDIClaveProdServBAL CatalogoImport = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CatalogosCFDI.CLS_CFDIClaveProdServBAL();
                // The product and service key index is created last, after the default records
                // were inserted by fillDefaultDataSource.
                CatalogoImport.CreateClaveProductoServicioIndex();
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                // Closes the wait form whether the index work succeeded or threw, which is why
                // later captions in ExecuteAssemblyBookStructure are guarded.
                if (SplashScreenManager.Default != null)
                    if (SplashScreenManager.Default.IsSplashFormVisible)
                        SplashScreenManager.Default.CloseWaitForm();
            }
        }

        /// <summary>
        /// Field checks for comprobante detail, foreign trade and payments, each from its own BAL.
        /// </summary>
        private void VerifyFields()
        {
            CLS_gComproanteSAT_BAL comp = new CLS_gComproanteSAT_BAL();
            comp.VerifyDetailFields();
            new CLS_ComercioExteriorSAT_BAL().VerifyFieldsComercioExterior();
            new CLS_ComplementosPagosSATBAL().AlterFieldsPagos();
        }

        /// <summary>
        /// Finds or creates the task list with code "InitialProcesses" and makes sure it holds the
        /// configured startup option and a fixed AuditaNET entry. It saves only when the list is
        /// new or gained an item, and returns the list id.
        /// </summary>
        private int CreateOrUpdateInitialTaskList()
        {
            try
            {
                LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_TaskList bal = new LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_TaskList();
                LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_TaskListInfo where = new LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_TaskListInfo();
                where.Code = "InitialProcesses";

                // When a list with that code exists, bal is replaced by an instance loaded with
                // that list's id, so the additions below extend the stored detail instead of
                // starting over.
                List<CLS_TaskListInfo> tl = bal.FindBy(where);
                if (tl != null && tl.Count > 0)
                    bal = new LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_TaskList(tl[0].Id);

                // A new or empty list may have no detail collection; an empty list is created so
                // that Find and Add below can run.
                if (bal.ListDetail == null)
                {
                    bal.ListDetail = new List<CLS_TaskItemInfo>();
                }

                bal.Code = where.Code;
                bal.Name = "Procesos Iniciales";
                bal.Description = "Lista de procesos que serán ejecutados al inicializar Minetra.";
                // Name, description and silence mode are assigned on every call, but they reach
                // the database only when SaveTaskList runs.
                bal.IsSilenceMode = true;

                bool mustSave = false;
                LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration configurationbal = new CLS_ClientConfiguration();
                // A value of 0 or less skips adding the configured option as a task item.
                int menuOptionid = configurationbal.GetOptionType();

                CLS_OptionType optionbal = new CLS_OptionType();
                int optionTypeExe = optionbal.GetId("EXE");

                if (menuOptionid > 0)
                {
                    CLS_TaskItemInfo itemInfo = new CLS_TaskItemInfo();
                    CLS_MENU_FILE menubal = new CLS_MENU_FILE();
                    LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo memuoption = menubal.GetMenuOption(menuOptionid);


                    itemInfo = new CLS_TaskItemInfo();
                    itemInfo.ItemTypeId = memuoption.ItemType;
                    // For an EXE option the item keeps its parameters and file path; for any other
                    // type it keeps the long and short descriptions. A LISTA option would keep the
                    // list id and "Procesos Iniciales", for example.
                    itemInfo.ItemParam = itemInfo.ItemTypeId == optionTypeExe ? memuoption.Parameters : memuoption.LongDescription;
                    itemInfo.ItemDescription = itemInfo.ItemTypeId == optionTypeExe ? memuoption.FileFullPath : memuoption.ShortDescription;

                    int optionTypeLista = optionbal.GetId("LISTA");
                    // The option is left out if any single test hits: its description equals the
                    // list name, its parameter equals the list id, or its type is LISTA. The
                    // option that SetMenuOptionInClientConfig stores is the LISTA "Procesos
                    // Iniciales" entry, so it is never added to its own list.
                    if (itemInfo.ItemDescription.Trim() != bal.Name.Trim() && itemInfo.ItemParam.Trim() != bal.Id.ToString() && itemInfo.ItemTypeId != optionTypeLista)
                    {
                        // Duplicates are detected by type, parameter and description together; the
                        // same option is never added twice across runs.
                        if (bal.ListDetail.Find(x => x.ItemTypeId == itemInfo.ItemTypeId && x.ItemParam == itemInfo.ItemParam && x.ItemDescription == itemInfo.ItemDescription) == null)
                        {
                            bal.ListDetail.Add(itemInfo);
                            mustSave = true;
                        }
                    }
                }

                CLS_TaskItemInfo item = null;
                item = new CLS_TaskItemInfo();
                item.ItemTypeId = optionTypeExe;
                // Fixed item that runs AuditaNET.exe with the code shown here. It is added only if
                // an identical item is not already present.
                item.ItemParam = "&USR &PASS ANDE 1";
                item.ItemDescription = m_DefaultGuardataExe;
                if (bal.ListDetail.Find(x => x.ItemTypeId == item.ItemTypeId && x.ItemParam == item.ItemParam && x.ItemDescription == item.ItemDescription) == null)
                {
                    bal.ListDetail.Add(item);
                    mustSave = true;
                }
                // Saves only when the list is new (Id 0) or an item was added. For example, a list
                // with Id 12 that already holds both items returns 12 without saving; on a first
                // run Id is 0, so SaveTaskList runs and its id is returned.
                int id = bal.Id > 0 && !mustSave ? bal.Id : bal.SaveTaskList();
                return id;
            }
            catch (Exception ex)
            {
                // The caller sees only this method name and the original message.
                throw new Exception(String.Format("CreateOrUpdateInitialTaskList: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Makes the client configuration point at the "Procesos Iniciales" menu option, so the
        /// initial task list is the configured startup option.
        /// </summary>
        private void SetMenuOptionInClientConfig()
        {
            try
            {
                CLS_OptionType opTypeBal = new CLS_OptionType();
                int optionTypeLista = opTypeBal.GetId("LISTA");
                CLS_MENU_FILE menufile = new CLS_MENU_FILE();
                LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo menuOption = new LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo();
                menuOption.ItemType = optionTypeLista;
                menuOption.ShortDescription = "Procesos Iniciales";
                // Calls CreateOrUpdateInitialTaskList a second time. Right after the menu step the
                // list normally needs no save, so the same id comes back and matches the long
                // description stored on the menu option.
                menuOption.LongDescription = CreateOrUpdateInitialTaskList().ToString();

                List<LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo> lstOptions = new List<LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo>();
                // Searches by the fields set above: type LISTA, short description and long
                // description.
                lstOptions = menufile.FindBy(menuOption, false);

                LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration configurationbal = new CLS_ClientConfiguration();
                LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo configuration = configurationbal.GetConfig();

                if (lstOptions != null && lstOptions.Count > 0)
                {
                    // The configuration is saved only when it changes. It takes the MenuId of the
                    // first match when several options match.
                    if (configuration.OptionTypeId != lstOptions[0].MenuId)
                    {
                        configuration.OptionTypeId = lstOptions[0].MenuId;
                        configurationbal.Save(configuration);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("SetMenuOptionInClientConfig: {0}", ex.Message));
            }
        }

        #region Métodos Extras

        /// <summary>
        /// The helpers in this region return an existing entry's Id when a list of menus is given
        /// and an entry has the same caption. Matching is exact and case-sensitive and ignores the
        /// parent. With a null list, a new entry is always created through MenuBAL.
        /// </summary>
        public int CreateMenuItem(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, CLS_MenuInfo MenuConfig, CLS_MenuOptionInfo OptionConfig)
        {
            if (Menus != null)
            {
                // Because only the caption is compared, a second "Auditoría" or "CFDI" under
                // another parent would resolve to the first entry found.
                LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo menuoption = Menus.Find(x => x.OptionName == MenuConfig.OptionName);
                if (menuoption != null)
                {
                    return menuoption.Id;
                }
            }
            return MenuBAL.CreateMenuItem(MenuConfig, OptionConfig);
        }

        public int CreateMenuItem(CLS_MENU MenuBAL,List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string ProgramCode)
        {
            if (Menus != null)
            {
                LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo menuoption = Menus.Find(x => x.OptionName == Caption);
                if (menuoption != null)
                {
                    return menuoption.Id;
                }
            }
            return MenuBAL.CreateMenuItem(ParentId, Caption, Description, ProgramCode);
        }

        /// <summary>
        /// Same caption lookup; otherwise it creates an option identified by a numeric OptionId,
        /// passing an empty final argument to MenuBAL.
        /// </summary>
        public int CreateMenuOption(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string OptionType, int OptionId, Byte[] Icon, string UrlDocumentation, string ProgramCode)
        {
            if (Menus != null)
            {
                LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo menuoption = Menus.Find(x => x.OptionName == Caption);
                if (menuoption != null)
                {
                    return menuoption.Id;
                }
            }
            return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType, OptionId, Icon, UrlDocumentation, ProgramCode, "");
        }

        /// <summary>
        /// Same caption lookup; otherwise it creates an option from a target file and parameter
        /// string.
        /// </summary>
        public int CreateMenuOption(CLS_MENU MenuBAL, List<CLS_MenuInfo> Menus, int ParentId, string Caption, string Description, string OptionType, string AssemblyPath, string Parameters, Byte[] Icon, string UrlDocumentacion, string ProgramCode)
        {
            if (Menus != null)
            {
                LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo menuoption = Menus.Find(x => x.OptionName == Caption);
                if (menuoption != null)
                {
                    return menuoption.Id;
                }
            }
            return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType, AssemblyPath, Parameters, Icon, UrlDocumentacion, ProgramCode, "");
        }

        /// <summary>
        /// Builds the menu item and its option in one call so that both carry UniqueName. The
        /// item's UniqueName and the option's Clave receive the same value. verifyAuditaNETMenu
        /// uses this overload for SUBSET and LISTA entries, which need LongDescription and
        /// ShortDescription.
        /// </summary>
        public int CreateMenuOption(string UniqueName, int ParentId, string Caption, string Description, string OptionType, string AssemblyPath, string Parameters, Byte[] Icon, string UrlDocumentacion, string ProgramCode, string LongDescription, string ShortDescription)
        {
            try
            {
                // The item is active and uses SystemId 1; its caption becomes OptionName, the
                // field the caption-matching overloads compare.
                CLS_MenuInfo mnuItem = new CLS_MenuInfo()
                {
                    IsActive = true,
                    ParentId = ParentId,
                    OptionName = Caption,
                    Description = Description,
                    SystemId = 1,
                    ProgramCode = ProgramCode,
                    UniqueName = UniqueName
                };

                CLS_OptionType OptTypeBAL = new CLS_OptionType();

                CLS_MenuOptionInfo option = new CLS_MenuOptionInfo()
                {
                    FileFullPath = AssemblyPath,
                    Parameters = Parameters,
                    ItemType = OptTypeBAL.GetEntityObject(OptionType).Id,
                    ProgramCode = ProgramCode,
                    Icon = Icon,
                    UrlDocumentation = UrlDocumentacion,
                    Clave = UniqueName,
                    LongDescription= LongDescription,
                    ShortDescription= ShortDescription
                };



                CLS_MENU MenuBAL = new CLS_MENU();
                // A new CLS_MENU instance performs the save; its returned id is what the caller
                // receives.
                return MenuBAL.CreateMenuItem(mnuItem, option);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("CreateMenuOption: {0}", ex.Message));
            }
        }
        #endregion

        /// <summary>
        /// Creates, once each, the report of gMaestraSAT supplier RFCs missing from eSupplier, a
        /// read-only subset over that report, a stored procedure that inserts those suppliers, and
        /// an eSupplier edit-screen button that runs the procedure and shows the subset. Existing
        /// items are found by name and reused without being updated.
        /// </summary>
        private void creaProcedimiento_gMaestraVSeSupplier()
        {
            CLS_MAESTRA mae = new CLS_MAESTRA();

            // The physical table names for both books are resolved first. They are written into
            // the report and procedure text when these are created, and existing ones are not
            // rewritten.
            string tableGComprobanteSATENC = mae.GetHeaderTableName("gComprobanteSATENC");
            string tableESupplier = mae.GetHeaderTableName("eSupplier");

            int reportId = 0;

            string reportName = "rpt_gMaestraVSeSupplier";
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL repBal = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();
            //Buscamos si existe el reporte para crear los parámetros.
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo rep = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();
            // Returns null when no report has this name, which is the only case where the report
            // is created.
            rep = repBal.GetReport(reportName);
            if (rep == null)
            {
                #region Crear reporte

                // The LEFT JOIN with ES.RFC IS NULL keeps only RFCs from supplier records that
                // have no matching eSupplier row. Grouping by RFC with MAX over the other columns
                // gives one row per RFC, taking the greatest value in each column, which may come
                // from different vouchers.
                string query = "SELECT DISTINCT(GM.RFCEMISORSAT) RFCGMAESTRA, MAX(GM.RAZONSOCIALEMISORSAT) RAZONSOCIALEMISORSAT, MAX(ISNULL(GCOMP.EMISORCALLESAT, '')) EMISORCALLESAT, MAX(ISNULL(GCOMP.EMISORCOLONIASAT, '')) EMISORCOLONIASAT, MAX(ISNULL(GCOMP.EMISORNOEXTERIORSAT, '')) EMISORNOEXTERIORSAT, MAX(ISNULL(GCOMP.EMISORMUNICIPIOSAT, '')) EMISORMUNICIPIOSAT, MAX(ISNULL(GCOMP.RECEPTORCODIGOPOSTALSAT, '')) RECEPTORCODIGOPOSTALSAT, MAX(ISNULL(GCOMP.EMISORESTADOSAT, '')) EMISORESTADOSAT, MAX(ISNULL(GCOMP.EMISORPAISSAT, '')) EMISORPAISSAT "
                    + " FROM GMAESTRASAT GM INNER JOIN " + tableGComprobanteSATENC + " GCOMP ON (GCOMP.IDGMAESTRASAT = GM.NUM_DOC) "
                    + " LEFT JOIN " + tableESupplier + " ES ON (ES.RFC = GM.RFCEMISORSAT) AND ES.NUM_DOC > 0 "
                    + " WHERE GM.ORIGENSAT = 'PROVEEDORES' AND ES.RFC IS NULL AND GM.NUM_DOC > 0 "
                    + " GROUP BY GM.RFCEMISORSAT; ";
                rep = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();
                rep.Name = reportName;
                rep.Description = "Reporte para mostrar que proveedores estando en gMaestraSAT no se encuentran en el Book eSupplier.";
                // Saved as a products-type report with the query above as its SQL statement.
                rep.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.ProductsReport;
                rep.SQLStatement = query.ToString();
                repBal.Save(rep);
                // reportId stays 0 when the save leaves Id unset, and that 0 then becomes the
                // subset's SourceId.
                if (rep.Id > 0)
                    reportId = rep.Id;
                #endregion
            }
            else
                reportId = rep.Id;

            int subsetid = 0;
            string subsetName = "subset_gMaestraVSeSupplier";
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet subSet = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet();
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo subsetinfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo();
            // Looked up by code; it is created only when missing.
            subsetinfo = subSet.GetSubSetConfiguration(subsetName);
            if (subsetinfo == null)
            {
                subsetinfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo();
                // Read-only, with no edit or new rows, and only the Excel and preview buttons
                // enabled.
                subsetinfo.AllowEdit = false;
                subsetinfo.AllowNew = false;
                subsetinfo.ReadOnly = true;
                subsetinfo.Code = subsetName;
                subsetinfo.DisplayEmailButton = false;
                subsetinfo.DisplayExcelButton = true;
                subsetinfo.DisplayPreviewButton = true;
                // The subset is backed by the report id obtained above.
                subsetinfo.SourceId = reportId;
                subsetinfo.SourceType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.eSubsetReport;
                subsetinfo.Title = "PROVEEDORES FALTANTES";
                subsetid = subSet.Save(subsetinfo);
            }
            else
                subsetid = subsetinfo.Id;
            

            #region Crear procedimiento
            int proc = 0;
            string procName = "process_gMaestraVSeSupplier";
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProceduresDbBAL proBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProceduresDbBAL();
            // The procedure is found by name; only when it is missing is its SQL text built and
            // saved.
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProceduresDbInfo po = proBAL.GetEntityObjectsByName(procName);
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProgramParametersBAL PP = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProgramParametersBAL();
            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProgramParametersInfo> CLS_ProgramParametersInfo = new List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProgramParametersInfo>();

            if (po == null)
            {
                #region Crear el procedimiento en Book

                // The cursor query is built with doubled quotes, because '' inside a T-SQL literal
                // becomes one quote when run, so ''PROVEEDORES'' executes as 'PROVEEDORES'. The
                // cursor is declared inside sp_executesql and opened by the outer batch, which
                // relies on cursors being global, as under SQL Server's default cursor scope. Each
                // row runs in its own transaction: the current counter becomes NUM_DOC, the row is
                // inserted, and the counter is incremented. A counter of '120' inserts NUM_DOC 120
                // and stores 121, since varchar plus int converts to int. Apostrophes in text
                // values are replaced by spaces, so ab'c becomes ab c. With no active ESUPPLIER
                // counter row, @NUM_DOC is NULL, the insert statement becomes NULL and nothing is
                // inserted for that RFC. An error rolls back only that row and the loop moves on.
                // @RESULT is not declared in this text; it is registered below as an output
                // parameter.
                string sql = "/* OBTENEMOS EL CONTADOR MAXIMO DE ESUPPLIER */ "
                             +"DECLARE @CVE_BLOQ VARCHAR(10); "
                             +"SET @CVE_BLOQ = (SELECT CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ = 'ESUPPLIER'); "

                             +"/* DECLARACION DE VARIABLES PARA USARLAS MAS ADELANTE */ "
                             +"DECLARE @RFC VARCHAR(20), @RAZONSOCIAL NVARCHAR(300), @CALLE NVARCHAR(500), @COLONIA NVARCHAR(300), @NOEXTERIOR NVARCHAR(300), @MUNICIPIO NVARCHAR(300), @CODIGOPOSTAL VARCHAR(100), @ESTADO NVARCHAR(300), @PAIS NVARCHAR(300), @NUM_DOC VARCHAR(10), @SQLQUERY NVARCHAR(MAX),@SQLQUERY_SUPPLIER NVARCHAR(MAX); "

                             +"/* CREAMOS Y EJECUTAMOS UN QUERY DINAMICO CON LOS NOMBRES DE TABLAS ENCONTRADOS ANTERIORMENTE */ "
                             +"SET @SQLQUERY = "
                             +"'DECLARE ESUPPLIER_MISSING CURSOR "
                             +"FOR SELECT DISTINCT(GM.RFCEMISORSAT) RFCGMAESTRA, MAX(ISNULL(GM.RAZONSOCIALEMISORSAT, '''')) RAZONSOCIALEMISORSAT, MAX(ISNULL(GCOMP.EMISORCALLESAT, '''')) EMISORCALLESAT, MAX(ISNULL(GCOMP.EMISORCOLONIASAT, '''')) EMISORCOLONIASAT, MAX(ISNULL(GCOMP.EMISORNOEXTERIORSAT, '''')) EMISORNOEXTERIORSAT, MAX(ISNULL(GCOMP.EMISORMUNICIPIOSAT, '''')) EMISORMUNICIPIOSAT, MAX(ISNULL(GCOMP.RECEPTORCODIGOPOSTALSAT, '''')) RECEPTORCODIGOPOSTALSAT, MAX(ISNULL(GCOMP.EMISORESTADOSAT, '''')) EMISORESTADOSAT, MAX(ISNULL(GCOMP.EMISORPAISSAT, '''')) EMISORPAISSAT"
                             +" FROM GMAESTRASAT GM INNER JOIN " + tableGComprobanteSATENC + " GCOMP ON (GCOMP.IDGMAESTRASAT = GM.NUM_DOC)"
                             +" LEFT JOIN " + tableESupplier + " ES ON (ES.RFC = GM.RFCEMISORSAT) AND ES.NUM_DOC > 0"
                             +" WHERE GM.ORIGENSAT = ''PROVEEDORES'' AND ES.RFC IS NULL AND GM.NUM_DOC > 0"
                             +" GROUP BY GM.RFCEMISORSAT;'; "
                             +"EXEC SP_EXECUTESQL @SQLQUERY; "

                             +"/* INICIAMOS EL CURSOR*/ "
                             +"OPEN ESUPPLIER_MISSING; "
                             +"FETCH NEXT FROM ESUPPLIER_MISSING INTO @RFC, @RAZONSOCIAL, @CALLE, @COLONIA, @NOEXTERIOR, @MUNICIPIO, @CODIGOPOSTAL, @ESTADO, @PAIS; "
                             +"WHILE @@FETCH_STATUS = 0 "
                             +"BEGIN "

                             +"BEGIN TRY "
                             +"BEGIN TRANSACTION; "


                             +"  /* OBTENEMOS EL MAX DE NUM_DOC*/ "
                             +"  SET @NUM_DOC = (SELECT FOL_ACT FROM DBCONF_BLOQ WHERE DES_BLOQ = 'ESUPPLIER' AND ESTATUS = 'A'); "

                             +"  /* INSERTAMOS EN ESUPPLIER */ "
                             +"  SET @SQLQUERY_SUPPLIER = 'INSERT INTO " + tableESupplier + " (CVE_BLOQ, NUM_DOC, USUARIO, RFC, NOMBRECOMERCIAL, RAZONSOCIAL, CALLE, COLONIA, NOEXTERIOR, MUNICIPIO, CODIGOPOSTAL, ESTADO, PAIS) VALUES (' + @CVE_BLOQ + ', ' + @NUM_DOC + ', ''LORVAVEX'', ''' + @RFC + ''', ''' + REPLACE(@RAZONSOCIAL,'''',' ') + ''', ''' + REPLACE(@RAZONSOCIAL,'''',' ') + ''', ''' + REPLACE(@CALLE,'''',' ') + ''', ''' + REPLACE(@COLONIA,'''',' ') + ''', ''' + REPLACE(@NOEXTERIOR,'''',' ') + ''', ''' + REPLACE(@MUNICIPIO,'''',' ') + ''', ''' + REPLACE(@CODIGOPOSTAL,'''',' ') + ''', ''' + REPLACE(@ESTADO,'''',' ') + ''', ''' + REPLACE(@PAIS,'''',' ') + ''');'; "
                             +"  EXEC SP_EXECUTESQL @SQLQUERY_SUPPLIER; "

                             +"  /* ACTUALIZAMOS DBCONF_BLOQ */ "
                             +"  UPDATE DBCONF_BLOQ SET FOL_ACT = @NUM_DOC + 1 WHERE DES_BLOQ = 'ESUPPLIER' AND ESTATUS = 'A'; "
                            
                             +"COMMIT TRANSACTION; "
                             +"END TRY "
                             +"BEGIN CATCH "
                             +"ROLLBACK TRANSACTION; "
                             +"END CATCH "

                             +"FETCH NEXT FROM ESUPPLIER_MISSING INTO @RFC, @RAZONSOCIAL, @CALLE, @COLONIA, @NOEXTERIOR, @MUNICIPIO, @CODIGOPOSTAL, @ESTADO, @PAIS; "
                             +"END; "
                             +"CLOSE ESUPPLIER_MISSING; "
                             +"DEALLOCATE ESUPPLIER_MISSING; "
                             +"SET @RESULT = 'FINALIZADO';";
                po = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProceduresDbInfo();
                po.Code = "gMaestraVSeSupplier";
                po.Description = "Inserta en el Book eSupplier, proveedores faltantes que se encuentren en gMaestraSAT.";
                po.Name = procName;
                po.StoredProcedure = sql;
                // proc stays 0 if the save fails, in which case no parameter is registered and the
                // base procedure is not updated.
                proc = proBAL.Save(po);

                if (proc > 0)
                {
                    int op = 0;
                    // Registers @RESULT as a read-only text output parameter with a default value;
                    // the procedure text sets it when it finishes.
                    op = PP.Save(new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProgramParametersInfo()
                    {
                        ProcedureId = proc,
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
                    // The procedure is reloaded after the parameter exists, and
                    // UpdateBaseStoredProcedure is then called with it, presumably so the database
                    // object matches the stored definition and its @RESULT parameter.
                    po = proBAL.GetEntityObjects(proc);
                    CLS_ProgramParametersInfo = PP.GetEntityObjectsList(op);
                    proBAL.UpdateBaseStoredProcedure(po);
                }

                #endregion
            }
            else
                proc = po.Id;

            #region Verificar Integradores
            
            #region Botones
            // The button is keyed by program eSupplier, section EDIT and its prompt; these three
            // strings locate an existing button.
            string ButtonProgramName = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.eSupplier.ToString();
            string ButtonSectionName = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.EDIT.ToString();

            #region Actualizar Productos
            
            string ButtonPrompt = "Actualizar Proveedores";
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button bal = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button();
            LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo infoButton =
                bal.GetEntityObject(ButtonProgramName, ButtonSectionName, ButtonPrompt);
            // Created only when missing. An existing button keeps its old procedure and subset ids
            // even if proc or subsetid have changed.
            if (infoButton == null)
            {
                infoButton = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo();
                infoButton.ProgramName = ButtonProgramName;
                infoButton.ProgramSectionName = ButtonSectionName;
                infoButton.Prompt = ButtonPrompt;
                infoButton.Description = "Proceso para sincronizar los proveedores de gMaestraSAT con el Book eSupplier";
                infoButton.ProcessType = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Procedimiento;
                infoButton.MinetraOptionType = LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.PROCEDIMIENTO;
                infoButton.UpdateAfterExecution = true;
                infoButton.Enabled = true;
                // Stores the procedure id as text and the subset id as its configuration.
                // UpdateAfterExecution is set so that the view refreshes after the run.
                infoButton.OptionTypeId = proc.ToString();
                infoButton.IdConfiguracion = subsetid;

                infoButton.Id = bal.Save(infoButton);
            }
            #endregion
            #endregion

            #endregion

            #endregion
        }
    }
}
