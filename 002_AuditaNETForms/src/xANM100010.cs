/*
 * Runs the main menu's commands. Most click handlers pass a fixed option code, and sometimes a
 * space-separated parameter string, to ExcecuteOption. ExcecuteOption builds a CLS_MenuOptions for
 * that code, gives it this form as its parent and calls PerformOption. The bEnableEvents flag acts
 * as a busy guard around each run. While an option runs the form shows a wait cursor. Any
 * exception is reported in a message box, and a finally block clears the program message and
 * restores the flag and the cursor. The two service handlers work differently: they call
 * CLS_GeneralFunctions_BAL directly to install, start or uninstall the application's service, with
 * confirmation prompts.
 */
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraPrinting.Caching;
using AuditaNET.Classes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service;
using LORVAVEX.MINETRA.WinForms;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace AuditaNET.Forms
{
    /// <summary>
    /// Define un formulario para presentar l vista principal del sistema AuditaNET.
    /// </summary>
    public partial class xANM100010 : MinetraMainMenuRibbonMDIForm
    {
        #region "Controles"

        /// <summary>
        /// Designer component container; Dispose releases it only when disposing is true and it is
        /// not null.
        /// </summary>
        private IContainer components;
        /// <summary>
        /// Ribbon pages, groups, sub-menus, pop-up menus and buttons of the main menu. No click
        /// handler in this class reads these fields or its sender, so what a handler does depends
        /// only on the option code and parameters it passes.
        /// </summary>
        private BarButtonItem ImportarSATbarButtonItem;
        private RibbonPage GeneralribbonPage;
        private RibbonPageGroup FormulariosribbonPageGroup;
        private RibbonPage ConfiguracionribbonPage;
        private RibbonPageGroup SistemaribbonPageGroup;
        private RibbonPage ProcesosribbonPage;
        private BarButtonItem nComprobantesbarButtonItem;
        private BarButtonItem AdjunrarRPTbarButtonItem;
        private BarButtonItem BitacorabarButtonItem;
        private BarButtonItem ResumenButtonItem;
        private BarButtonItem ConfiguracionGeneralbarButtonItem;
        private BarButtonItem EmpresasbarButtonItem;
        private BarButtonItem CHKbarButtonItem;
        private RibbonPageGroup CHKribbonPageGroup;
        private BarButtonItem ImportXMLbarButtonItem;
        private BarButtonItem AuditbarButtonItem;
        private BarButtonItem ClientbarButtonItem;
        private BarButtonItem SupplierbarButtonItem;
        private RibbonPageGroup ribbonPageGroup1;
        private BarButtonItem ProductbarButtonItem;
        private BarButtonItem SupplierProductsbarButtonItem;
        private BarButtonItem TrabajadorProductbarButtonItem;
        private RibbonPageGroup ProductsribbonPageGroup;
        private BarButtonItem TrabajadorbarButtonItem;
        private BarButtonItem xml500barButtonItem;
        private BarButtonItem ResumenbarButtonItem;
        private BarButtonItem barButtonItem1;
        private BarButtonItem barButtonItem2;
        private BarButtonItem barButtonItem3;
        private BarButtonItem barButtonItem4;
        private RibbonPageGroup ribbonPageGroup2;
        private BarButtonItem barButtonItem5;
        private BarButtonItem barButtonItem6;
        private BarButtonItem barButtonItem7;
        private BarButtonItem barButtonItem8;
        private BarButtonItem barButtonItem9;
        private BarButtonItem ImportXML500FechasbarButtonItem;
        private BarButtonItem ProductosAnualBarButtonItem;
        private BarButtonItem RestriicionesBarButtonItem;
        private BarButtonItem barButtonItem11;
        private RibbonPageGroup RestriccionesRibbonPageGroup;
        private BarButtonItem FielBarButtonItem;
        private BarButtonItem AsignarClavesBarButtonItem;
        private RibbonPageGroup AdicionalesRibbonPageGroup;
        private BarButtonItem ImportarTXTbarButtonItem;
        private BarButtonItem UpdatePagosIdBarButtonItem;
        private BarButtonItem ResRepbarButtonItem;
        private BarSubItem barSubItem1;
        private BarSubItem barSubItem2;
        private BarSubItem barSubItem3;
        private BarButtonItem barButtonItem10;
        private BarButtonItem barButtonItem12;
        private PopupMenu popupMenu1;
        private BarSubItem barSubItem4;
        private BarSubItem barSubItem5;
        private BarSubItem barSubItem6;
        private BarSubItem barSubItem7;
        private BarSubItem barSubItem8;
        private BarSubItem barSubItem9;
        private BarButtonItem barButtonItem13;
        private BarButtonItem barButtonItem14;
        private BarSubItem barSubItem10;
        private BarButtonItem ComprobantesImportadosbButtonItm;
        private BarButtonItem Auditar2bButtonItm;
        private BarButtonItem BitacoraCompanybButtonItm;
        private BarButtonItem Descarga500FechasbButtonItm;
        private BarButtonItem ImportarXMLNuevobButtonItm;
        private BarButtonItem ProjectSwitchbButtonItm;
        private BarButtonItem ConfiguracionPaperbButtonItm;
        private BarButtonItem VerificarTablasPaperbButtonItm;
        private BarButtonItem ReportesPaperbButtonItm;
        private BarButtonItem FiltrosPaperbButtonItm;
        private BarButtonItem ConfiguracionPaperAutobButtonItm;
        private BarButtonItem FiltroPaper02bButtonItm;
        private BarButtonItem ImportaCionXLSXPaperbButtonItm;
        private BarButtonItem PlantillasIPaperbButtonItm;
        private BarButtonItem BandejaCorreoPaperbButtonItm;
        private BarButtonItem BitacoraPaperbButtonItm;
        private BarButtonItem RecibosDuplicadosbButtonItm;
        private BarButtonItem NomiexcelbButtonItm;
        private BarButtonItem PagosRecibidosbButtonItm;
        private BarButtonItem PagosEmitidosbButtonItm;
        private BarButtonItem BitacoraDescargasbButtonItm;
        private BarButtonItem descargarComprobantesRFCbButtonItm;
        private BarSubItem barSubItem11;
        private BarSubItem barSubItem12;
        private BarSubItem barSubItem13;
        private BarButtonItem ParametroUsobarButtonItem;
        private RibbonPage ribbonPage1;
        private BarButtonItem AgrupacionesbarButtonItem;
        private BarButtonItem Auditar3barButtonItem;
        private BarSubItem barSubItem14;
        private BarSubItem barSubItem15;
        private BarButtonItem barButtonItemArticulo69;
        private BarButtonItem barButtonItemArticulo69B;
        private BarButtonItem barButtonItemConcentrado69;
        private BarButtonItem barButtonItemConcentrado69B;
        private BarButtonItem barButtonItemConfigurarXMLGalsatro;
        private BarButtonItem MetadataBarButtonItem;
        private BarButtonItem barButtonItem15;
        private BarButtonItem EmpresaVsSATBarButtonItem;
        private BarButtonItem IdsImpuestosbarButtonItem;
        private BarButtonItem IndicesBarButtonItem;
        private BarButtonItem MetadatosVsSAtbarButtonItem;
        private BarButtonItem MetadatosVsDescargadosbarButtonItem;
        private BarButtonItem DescargaConteoMetadatosbarButtonItem;
        private BarSubItem barSubItem16;
        private BarButtonItem ListasNegrasbarButtonItem;
        private BarSubItem barSubItem17;
        private BarButtonItem EnvioSolicitudWSbarButtonItem;
        private BarButtonItem MonitorbarButtonItem;
        private BarButtonItem DescargaWSSATbarButtonItem;
        private BarButtonItem ResumenDescargabarButtonItem;
        private BarButtonItem HistorialDescargabarButtonItem;
        private BarButtonItem ListasNegras2barButtonItem;
        private BarButtonItem ListaNegra69BbarButtonItem;
        private BarButtonItem ListaNegra69B2barButtonItem;
        private BarSubItem NominasbarSubItem;
        private BarButtonItem AuditarNominasbarButtonItem;
        private PopupMenu popupMenu2;
        private BarButtonItem ProductTaxesbarButtonItem;
        private BarButtonItem NominasImportadasSATbarButtonItem;
        private BarButtonItem ServiceInstallbarButtonItem;
        private BarButtonItem ServiceUninstallbarButtonItem;
        private BarButtonItem MonitorConfigMultibarButtonItem;
        private BarButtonItem EnvioSolicitudWS_2_BarButtonItem;
        private BarButtonItem LlenarBookEquivalenciasbarButtonItem;
        private RibbonPageGroup ribbonPageGroup3;
        private BarButtonItem barButtonItemImportXML;
        private BarButtonItem UsoCFDIbarButtonItem;

        #endregion

        #region "Construccion"

        /// <summary>
        /// Only builds the controls; no option runs until a handler is clicked.
        /// </summary>
        public xANM100010()
        {
            InitializeComponent();
        }

        #endregion

        #region "Inicializacion"
        #endregion

        #region "Metodos"

        /// <summary>
        /// Ejecuta la opcion (formulaario/Operacion) solicitada.
        /// </summary>
        private bool ExcecuteOption(string Option)
        {
            // The result stays false unless PerformOption returns without throwing. It is also
            // false when the call is skipped because bEnableEvents is already false, so a caller
            // cannot tell a skipped click from a failed one.
            bool bOptionSucceeded = false;
            // bEnableEvents is a busy flag: while an option runs it is false, so any call that
            // arrives before the run finishes does no work and returns false.
            if (bEnableEvents)
            {
                // The flag is cleared just before the try and turned back on only in the finally
                // block. Any new exit path placed outside that try would leave it false, and every
                // later option would be silently ignored.
                bEnableEvents = false;
                // The wait cursor covers the whole run, including construction of the option;
                // finally always resets it to Default.
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    //Crea la opcion del menu
                    CLS_MenuOptions opt = new CLS_MenuOptions(Option);
                    // The parent is set before PerformOption, so the option already has this form
                    // when it runs. An exception from the constructor or from PerformOption jumps
                    // to the catch and skips setting the success flag.
                    opt.ParentForm = this;
                    opt.PerformOption();
                    bOptionSucceeded = true;

                }
                catch (Exception err)
                {
                    // The error is shown here and not rethrown, so a caller's own try block sees
                    // only exceptions raised outside this method's try. The box shows the
                    // exception message with an information icon.
                    MessageBox.Show(err.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    // Runs on success and on failure: it clears the program message, re-enables
                    // events and restores the cursor, in that order.
                    SetProgramMessage("");
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
            // LlenarBookEquivalenciasbarButtonItem_ItemClick uses this value to decide whether to
            // show its success message; the other handlers discard it.
            return bOptionSucceeded;
        }

        /// <summary>
        /// Uses the same guarded flow as the one-argument overload, but first fills ParameterList
        /// from a space-separated string. It returns nothing, so its callers get no success signal.
        /// </summary>
        private void ExcecuteOption(string Option, string Params)
        {

            if (bEnableEvents)
            {
                // The flag and cursor handling match the first overload, and the finally block
                // below undoes both.
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {

                    //Crea la opcion del menu
                    CLS_MenuOptions opt = new CLS_MenuOptions(Option);
                    opt.ParentForm = this;
                    // With a null or empty Params, ParameterList is not assigned. For example,
                    // ANRF with "" reaches PerformOption the same way as a call to the
                    // one-argument overload.
                    if (!string.IsNullOrEmpty(Params))
                    {
                        opt.ParameterList = new List<string>();
                        // Split on a single space keeps the order and does not merge runs of
                        // spaces. "a  b" gives a, an empty string and b; "1" gives one entry; the
                        // nine-value string used for ANRI gives nine entries.
                        opt.ParameterList.AddRange(Params.Split(' '));
                    }
                    // An option that takes parameters finds the list already set when it runs.
                    opt.PerformOption();



                }
                catch (Exception err)
                {
                    // Failures in parameter parsing or in the option are reported the same way,
                    // with an information icon, and are not rethrown.
                    MessageBox.Show(err.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    // Restores state even when splitting, construction or PerformOption threw.
                    SetProgramMessage("");
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        protected override void Dispose(bool disposing)
        {
            // components is disposed only on an explicit dispose with disposing true; base.Dispose
            // runs afterwards in every case.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion

        #region "Eventos"

        private void AccesoSATbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Like most handlers here, passes a fixed code and discards the bool result. If
            // another option is still running, the click does nothing and shows no message.
            ExcecuteOption("ANAA");
        }

        private void nComprobantesbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANAB");
        }

        private void xANM100010_Load(object sender, EventArgs e)
        {
        }

        private void EmpresasbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANAC");

        }

        private void ConfiguracionGeneralbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANAD");

        }

        private void CHKbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANAE");
        }

        private void BitacorabarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANAF");
        }

        private void ResumenButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANAG");
        }

        private void ImportXMLbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANAH");
        }

        private void AuditbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANAI");
        }

        private void SupplierbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANAK");
        }

        private void ClientbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANAM");
        }

        private void ProductbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANAN");
        }

        private void SupplierProductsbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANAÑ");
        }

        private void TrabajadorProductbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANAO");
        }

        private void TrabajadorbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANAP");
        }

        private void xml500barButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANAQ");
        }

        private void ResumenbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANAR");
        }

        private void barButtonItem1_ItemClick(object sender, ItemClickEventArgs e)
        {

        }

        private void barButtonItem1_ItemClick_1(object sender, ItemClickEventArgs e)
        {
            // barButtonItem1 has two handler methods; this one is the one that runs an option,
            // ANAS.
            ExcecuteOption("ANAS");
        }

        private void barButtonItem2_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANAT");
        }

        private void barButtonItem3_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANAU");
        }

        private void barButtonItem4_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANAV");
        }

        private void barButtonItem5_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANAW");
        }

        private void barButtonItem6_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANAX");
        }

        private void barButtonItem7_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANAY");
        }

        private void barButtonItem9_ItemClick(object sender, ItemClickEventArgs e)
        {
            // barButtonItem9 runs ANBD and barButtonItem8 runs ANBC, so the numbers in the field
            // names do not follow the order of the codes.
            ExcecuteOption("ANBD");
        }

        private void barButtonItem8_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANBC");
        }

        private void ImportXML500FechasbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // ANAQ2 is a different code from the ANAQ passed by xml500barButtonItem_ItemClick.
            ExcecuteOption("ANAQ2");
        }

        private void ProductosAnualBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANBB");
        }

        private void RestriicionesBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Passes xANC220010 instead of a short code, and ExcecuteOption treats it like any
            // other option string.
            ExcecuteOption("xANC220010");
        }

        private void FielBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANBF");
        }

        /// <summary>
        /// Passes ANAB2, the same code as ComprobantesImportadosbButtonItm_ItemClick, so the two
        /// handlers make the same call.
        /// </summary>
        private void btnXMLImportados_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANAB2");
        }

        private void AsignarClavesBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANBH");
        }

        private void ImportarTXTbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANBI");
        }

        private void UpdatePagosIdBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANBJ");
        }

        private void ResRepbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANBK");
        }

        private void AdjunrarRPTbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
        }

        private void ComprobantesImportadosbButtonItm_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANAB2");
        }

        private void Auditar2bButtonItm_ItemClick(object sender, ItemClickEventArgs e)
        {
            // ANAI2 differs from the ANAI passed by AuditbarButtonItem_ItemClick and from the ANCI
            // passed by Auditar3barButtonItem_ItemClick.
            ExcecuteOption("ANAI2");
        }

        private void BitacoraCompanybButtonItm_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANAJ");
        }

        private void Descarga500FechasbButtonItm_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANBE");
        }

        private void ImportarXMLNuevobButtonItm_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANBL");
        }

        // PaperVB

        private void ConfiguracionPaperbButtonItm_ItemClick(object sender, ItemClickEventArgs e)
        {
            // The codes in this group start with C, unlike the AN codes above, and go through the
            // same ExcecuteOption path.
            ExcecuteOption("CANBG");
        }

        private void ReportesPaperbButtonItm_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("CANBH");
        }

        private void FiltrosPaperbButtonItm_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("CANBI");
        }

        private void VerificarTablasPaperbButtonItm_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("CANBL");
        }

        private void ConfiguracionPaperAutobButtonItm_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("CANBM");
        }

        private void FiltroPaper02bButtonItm_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("CANBN");
        }

        private void ImportaCionXLSXPaperbButtonItm_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("CANBO");
        }

        private void PlantillasIPaperbButtonItm_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("CANBQ");
        }

        private void BandejaCorreoPaperbButtonItm_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("CANBR");
        }

        private void BitacoraPaperbButtonItm_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("CANBS");
        }

        #endregion

        private void RecibosDuplicadosbButtonItm_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANBV");
        }

        private void NomiexcelbButtonItm_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANBW");
        }

        private void PagosRecibidosbButtonItm_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANBX");
        }

        private void PagosEmitidosbButtonItm_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANBY");
        }

        private void BitacoraDescargasbButtonItm_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANCA");
        }

        private void descargarComprobantesRFCbButtonItm_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANCB");
        }

        private void ParametroUsobarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANCC");
        }

        private void AgrupacionesbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANCH");
        }

        private void Auditar3barButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANCI");
        }

        private void barButtonItemConfigurarXMLGalsatro_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANCL");
        }

        private void MetadataBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANCS");
        }

        private void EmpresaVsSATBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANCX");

        }

        private void IdsImpuestosbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANDI");
        }

        private void IndicesBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // The single parameter 1 becomes a ParameterList with one entry.
            ExcecuteOption("ANDR", "1");
        }

        private void MetadatosVsDescargadosbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANDJ");
        }

        private void ListasNegrasbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // ListaNegra69BbarButtonItem_ItemClick passes the same code with 1 instead of 0, so
            // the parameter is the only difference between the two handlers.
            ExcecuteOption("ANCJ", "0");
        }

        private void EnvioSolicitudWSbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANCM");
        }

        private void MonitorbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANCN");
        }

        private void DescargaWSSATbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANCO");
        }

        private void ResumenDescargabarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANCP");
        }

        private void HistorialDescargabarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANCQ");
        }

        private void ListasNegras2barButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Pairs with ListaNegra69B2barButtonItem_ItemClick, which passes ANCJ2 with 1; here
            // the parameter is 0.
            ExcecuteOption("ANCJ2", "0");
        }

        private void ListaNegra69BbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANCJ", "1");
        }

        private void ListaNegra69B2barButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANCJ2", "1");

        }

        private void AuditarNominasbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANEJ");
        }

        private void ProductTaxesbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExcecuteOption("ANDT");
        }

        private void NominasImportadasSATbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // The parameter 1 becomes a one-entry ParameterList.
            ExcecuteOption("ANFD", "1");
        }

        private void ServiceInstallbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Does not go through ExcecuteOption, so the busy flag, wait cursor and program
            // message are not touched. The start prompt appears only after InstallService returns;
            // if it throws, nothing is started and the message is shown as a warning.
            try
            {
                CLS_GeneralFunctions_BAL.InstallService();
                if (MessageBox.Show("Servicio instalado correctamente.\n¿Desea iniciar el servicio?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == DialogResult.Yes)
                {
                    // Runs only on Yes; answering No leaves the service installed and not started
                    // by this handler.
                    CLS_GeneralFunctions_BAL.StartService();
                }
            }
            catch (Exception err)
            {
                // Install and start failures use a warning icon, unlike the information icon
                // ExcecuteOption uses.
                MessageBox.Show(err.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void ServiceUninstallbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // Both checks run before the confirmation prompt. Each one throws so that its text
                // reaches the catch below and is shown as a warning. A running service is not
                // stopped here; the user must stop it first.
                if (!CLS_GeneralFunctions_BAL.IsServiceInstalled())
                    throw new Exception("El servicio de AuditaNet no se encuentra instalado.");
                else if (CLS_GeneralFunctions_BAL.IsServiceRunning())
                    throw new Exception("Favor de detener el servicio manualmente antes de continuar.");
                // Only Yes uninstalls; No closes the prompt with no change and no further message.
                if (MessageBox.Show("¿Desinstalar el servicio de AuditaNet?", "Desinstalar servicio", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                {
                    CLS_GeneralFunctions_BAL.UninstallService();
                    MessageBox.Show("Servicio desinstalado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
            }
            catch (Exception err)
            {
                MessageBox.Show(err.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void MonitorConfigMultibarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // The empty parameter string leaves ParameterList unset. Option errors are already
                // shown inside ExcecuteOption, so this catch adds its handler-name prefix only to
                // exceptions that escape that method.
                ExcecuteOption("ANRF", "");
            }
            catch (Exception err)
            {
                MessageBox.Show("MonitorConfigMultibarButtonItem_ItemClick: " + err.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void LlenarBookEquivalenciasbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // A click that was ignored because another option was running also makes
            // ExcecuteOption return false, so it shows no message either.
            try
            {
                // The success message below is shown only when the option ran to completion.
                if (ExcecuteOption("ANRH"))
                    MessageBox.Show("Proceso Completado Exitosamente", "Informacion.", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            catch (Exception err)
            {
                MessageBox.Show("LlenarBookEquivalenciasbarButtonItem_ItemClick: " + err.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void barButtonItemImportXML_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // The nine space-separated values become nine ParameterList entries, in the order
                // -1, 0, 0, -1, -1, -1, -1, -1, -1.
                ExcecuteOption("ANRI", "-1 0 0 -1 -1 -1 -1 -1 -1");
            }
            catch (Exception err)
            {
                MessageBox.Show("barButtonItemImportXML_ItemClick: " + err.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void UsoCFDIbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // Passes no parameters. This catch prefixes its message with the name of the
                // method that threw, taken from TargetSite.
                ExcecuteOption("ANIMPORTUSOCFDI");
            }
            catch (Exception err)
            {
                MessageBox.Show(err.TargetSite.Name + ": " + err.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }
    }
}
