/*
 * Runs a search of the SAT CFDI portal in a hidden WebBrowser, records the run as a process, then
 * waits until download and import of the found documents finish. Load checks the company and
 * general configuration, shows a login dialog unless retrying, and then either starts
 * automatically or restores a saved run for retry. Start copies the form's options into the static
 * CLS_SATProcess.CurrentSettings and loads the main page. Each DocumentCompleted event then
 * advances the step held in CLS_SATProcess.CurrentStep: main page, then the issued or received
 * query page, then back to main until no document type remains. When the search ends or fails,
 * ShowResults starts ResultTimer, which polls until all background work reports done and then
 * closes the form.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.WinForms;
using static LORVAVEX.EVRERA.GLOBAL;
using System.Collections.Generic;
using System.Linq;
using AuditaNET.Classes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using System.Security.Cryptography.X509Certificates;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraEditors;

namespace AuditaNET.Forms.SATProcess
{
    /// <summary>
    /// RibbonControl, ClientPanel, GeneralSmallImageCollection, RepositoryItemProgressBar1 and
    /// FormNameBarStaticItem are used here but declared in the base ribbon form.
    /// </summary>
    public class xANC210016 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// The step handler compares CLS_SATProcess.CurrentLink with these constants using exact
        /// string equality. The OnlyRefresh branch also compares the browser's Url with MainLink,
        /// so a stored link must match a constant character for character, including the trailing
        /// slash.
        /// </summary>
        private const string MainLink = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
        /// <summary>
        /// Used for the Invoice type (issued documents). SearchCFDI pairs it with Invoice, and
        /// GetInvoices runs only when the link and the type both match.
        /// </summary>
        private const string EmisorLink = "https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx/";
        /// <summary>
        /// Used for the Received type. The Received branch of the step handler requires this link
        /// together with CFDIType.Received.
        /// </summary>
        private const string ReceptorLink = "https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx/";

        /// <summary>
        /// When true, Load logs in through xANC100012, then copies CLS_SATProcess.CurrentSettings
        /// into the controls and clicks Start in code. The caller must therefore fill
        /// CurrentSettings before the form loads.
        /// </summary>
        public bool IsAuto { get; set; }

        /// <summary>
        /// Indica si el proceso fue interrumpido o ejecutado por completo
        /// </summary>
        bool IsCancelledByUser;
        /// <summary>
        /// This browser is never shown. Its DocumentCompleted event is the only thing that advances
        /// the search, and it is created in Load after the login dialog rather than in the
        /// constructor.
        /// </summary>
        public WebBrowser SatBrowserHide;
        /// <summary>
        /// A new progress control is built by Start, by a retry Load and by Retry. GetInvoices and
        /// GetReceived pass it to the range searches and refresh it once per processed RFC.
        /// </summary>
        public AuditaNET.Controls.ctrlProgress SATProgress;
        /// <summary>
        /// When true, Load skips table creation and login, hides Start and Stop, shows Retry and
        /// restores the saved settings. ResultTimer then stops reloading the portal and sets the
        /// step back to Quiet before closing.
        /// </summary>
        public bool RetryProcess { get; set; }

        private List<string> RFCReceptorList = new List<string>();
        private List<string> RFCEmisorList = new List<string>();

        public xANC210016()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Each validation failure calls Close and returns. The closes succeed because the step is
        /// set to Quiet before any check runs.
        /// </summary>
        private void xANC210015_Load(object sender, EventArgs e)
        {
            CLS_SATProcess_BAL processBal = new CLS_SATProcess_BAL();
            // Called only on a fresh run; a retry runs against the tables that already exist.
            if (!RetryProcess) processBal.CreateTablesSATProcess();

            FormNameBarStaticItem.Caption = Name;
            // FormClosing allows closing only in Quiet, SearchFinished, SearchFailed or
            // OnlyRefresh. Setting Quiet here lets the early Close calls below go through instead
            // of being cancelled.
            CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.Quiet;
            CLS_CompaniaBAL compBal = new CLS_CompaniaBAL();
            CLS_CompaniaInfo compInfo = compBal.GetCompaniaInfo();
            bool isValid = true;
            if (compInfo == null) isValid = false;
            if (!isValid)
            {
                MessageBox.Show("Falta configurar datos de la Empresa", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                Close();
                return;
            }

            CLS_GeneralConfig_BAL settingsBAL = new CLS_GeneralConfig_BAL();
            // Kept in a static field because Start later overwrites IntervalDays, TryMonth,
            // PartDay1 and PartDay2 on it, and ResultTimer reads its folder paths.
            CLS_SATProcess.GeneralConfig = settingsBAL.GetGeneralConfigInfo();
            isValid = true;

            // The configuration counts as saved only when it exists, has a positive Id and a
            // non-empty SAT password; any one of these failing closes the form.
            if (CLS_SATProcess.GeneralConfig == null) isValid = false;
            else if (CLS_SATProcess.GeneralConfig.Id <= 0) isValid = false;
            else if (string.IsNullOrEmpty(CLS_SATProcess.GeneralConfig.ContrasenaSAT)) isValid = false;

            if (!isValid)
            {
                MessageBox.Show("Falta guardar la configuración general", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                Close();
                return;
            }
            // The label text from the designer is the template "Datos de la Empresa:   {0} - {1}".
            // Formatting it fills in the RFC and the company name once. A second call would find
            // no placeholders left to fill.
            CompanyLabelControl.Text = string.Format(CompanyLabelControl.Text, compInfo.Rfc, compInfo.RazonSocial);
            ClientsCheckEdit.Checked = CLS_SATProcess.GeneralConfig.AutoImmportClient;
            SuppliersCheckEdit.Checked = CLS_SATProcess.GeneralConfig.AutoImmportSupplier;
            EmployeesCheckEdit.Checked = CLS_SATProcess.GeneralConfig.AutoImmportTrabajador;
            ProductsCheckEdit.Checked = CLS_SATProcess.GeneralConfig.AutoImmportProduct;
            ProSupCheckEdit.Checked = CLS_SATProcess.GeneralConfig.AutoImportSupplierProduct;
            ProEmpCheckEdit.Checked = CLS_SATProcess.GeneralConfig.AutoImportTrabajadorProduct;
            DaysSpinEdit.Value = CLS_SATProcess.GeneralConfig.IntervalDays;
            TryMounthCheckEdit.Checked = CLS_SATProcess.GeneralConfig.TryMonth;
            // The part-of-day counts go through the combo's Text property, and Start parses them
            // back with Convert.ToInt32. PartDay1 feeds the issued-documents combo and PartDay2
            // the received-documents combo.
            PartDayInComboBoxEdit.Text = CLS_SATProcess.GeneralConfig.PartDay1.ToString();
            PartDayReComboBoxEdit.Text = CLS_SATProcess.GeneralConfig.PartDay2.ToString();

            InitialDateEdit.EditValue = DateTime.Today;
            FinalDateEdit.EditValue = DateTime.Today;
            // The complement list is filled here, and selecting index 0 right after requires it to
            // contain at least one item.
            CLS_SATProcess.VerifyComplementsTable(ComplementsComboBoxEdit);
            ComplementsComboBoxEdit.SelectedIndex = 0;
            if (!RetryProcess)
            {
                if (IsAuto)
                {
                    // Automatic login dialog. If it leaves no WebBrowserSAT, the form closes and
                    // the rest of Load is skipped; any error text it reports is shown first.
                    xANC100012 frm = new xANC100012();
                    frm.ShowDialog();
                    if (!string.IsNullOrEmpty(frm.ErrorMessage)) MessageBox.Show(frm.ErrorMessage);
                    frm.Dispose();
                    if (frm.WebBrowserSAT == null) { Close(); return; }
                }
                else
                {
                    // Manual login dialog; its result is read from the static xANC490010.WebSAT.
                    xANC490010 frm = new xANC490010();
                    ((Form)frm).ShowDialog();
                    if (xANC490010.WebSAT == null) Close();
                }
            }

            Control.CheckForIllegalCrossThreadCalls = false;
            // Script errors are suppressed so portal script failures do not open dialogs during an
            // unattended search.
            SatBrowserHide = new WebBrowser();
            SatBrowserHide.ScriptErrorsSuppressed = true;
            SatBrowserHide.DocumentCompleted += SATWebBrowser_DocumentCompleted2;

            // The controls must be set before PerformClick, because Start builds a brand-new
            // CurrentSettings from the controls. Any value not copied here is lost when Start
            // runs.
            if (IsAuto)
            {
                InvoicesCheckEdit.Checked = CLS_SATProcess.CurrentSettings.SaveInvoice;
                ReceivedCheckEdit.Checked = CLS_SATProcess.CurrentSettings.SaveReceived;
                InitialDateEdit.DateTime = CLS_SATProcess.CurrentSettings.InitialDate;
                FinalDateEdit.DateTime = CLS_SATProcess.CurrentSettings.FinalDate;
                OverwriteCheckEdit.Checked = CLS_SATProcess.CurrentSettings.Overwrite;
                StartBarButtonItem.PerformClick();
            }

            // Retry mode shows the run loaded from CurrentSettings and locks the parameter pane so
            // its options cannot change before Retry.
            if (RetryProcess)
            {
                StartBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                StopBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                RetryBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always;
                InitialDateEdit.EditValue = CLS_SATProcess.CurrentSettings.InitialDate;
                FinalDateEdit.EditValue = CLS_SATProcess.CurrentSettings.FinalDate;
                InvoicesCheckEdit.Checked = CLS_SATProcess.CurrentSettings.SaveInvoice;
                ReceivedCheckEdit.Checked = CLS_SATProcess.CurrentSettings.SaveReceived;
                if (!string.IsNullOrEmpty(CLS_SATProcess.CurrentSettings.Complement)) ComplementsComboBoxEdit.EditValue = CLS_SATProcess.GetTextFromCombo(ComplementsComboBoxEdit, CLS_SATProcess.CurrentSettings.Complement);
                OverwriteCheckEdit.Checked = CLS_SATProcess.CurrentSettings.Overwrite;
                KeepFilescheckEdit.Checked = CLS_SATProcess.CurrentSettings.KeepFiles;

                ClientsCheckEdit.Checked = CLS_SATProcess.CurrentSettings.ImportClients;
                SuppliersCheckEdit.Checked = CLS_SATProcess.CurrentSettings.ImportSuppliers;
                EmployeesCheckEdit.Checked = CLS_SATProcess.CurrentSettings.ImportEmployes;
                ProductsCheckEdit.Checked = CLS_SATProcess.CurrentSettings.ImportProducts;
                ProSupCheckEdit.Checked = CLS_SATProcess.CurrentSettings.ImportSuplierProduct;
                ProEmpCheckEdit.Checked = CLS_SATProcess.CurrentSettings.ImportEmployesProduct;
                ParamsNavigationPane.Enabled = false;

                // None is not one of the steps FormClosing accepts, so the user cannot close the
                // form until ResultTimer resets the step to Quiet after the imports finish.
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.None;
                SATProgress = new Controls.ctrlProgress(CLS_SATProcess.CurrentSettings.Id, CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate);

                SATProgress.Dock = DockStyle.Top;
                ProgressPanelControl.Controls.Add(SATProgress);
                SATProgress.HideWaitPanel();
                // The progress control is refreshed once for each document type the saved run
                // included.
                if (CLS_SATProcess.CurrentSettings.SaveInvoice)
                    SATProgress.Refresh(CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate, (int)CLS_SATProcess.CFDIType.Invoice);

                if (CLS_SATProcess.CurrentSettings.SaveReceived)
                    SATProgress.Refresh(CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate, (int)CLS_SATProcess.CFDIType.Received);
            }
        }

        /// <summary>
        /// Builds the run settings, validates them, inserts the process row, queues the document
        /// types and RFCs, and loads the main page. All further work happens in
        /// SATWebBrowser_DocumentCompleted2.
        /// </summary>
        private void StartBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            CLS_SATProcess.CurrentSettings = new CLS_SATProcess_Info();
            CLS_SATProcess.CurrentSettings.SaveInvoice = InvoicesCheckEdit.Checked;
            CLS_SATProcess.CurrentSettings.SaveReceived = ReceivedCheckEdit.Checked;
            CLS_SATProcess.CurrentSettings.InitialDate = InitialDateEdit.DateTime;
            // Moves the end of the range to the last second of the chosen day. A final date of day
            // D at 00:00:00 becomes D at 23:59:59, so documents from the whole final day are
            // included.
            CLS_SATProcess.CurrentSettings.FinalDate = FinalDateEdit.DateTime.AddDays(1).AddSeconds(-1);
            CLS_SATProcess.CurrentSettings.StartOn = DateTime.Now;
            CLS_SATProcess.CurrentSettings.EndOn = DateTime.Now;
            CLS_SATProcess.CurrentSettings.Complement = string.Empty;
            CLS_SATProcess.CurrentSettings.ProcessUser = gUsuario.Iniciales;
            CLS_SATProcess.CurrentSettings.Overwrite = OverwriteCheckEdit.Checked;
            CLS_SATProcess.CurrentSettings.KeepFiles = KeepFilescheckEdit.Checked;
            CLS_SATProcess.CurrentSettings.ImportClients = ClientsCheckEdit.Checked;
            CLS_SATProcess.CurrentSettings.ImportSuppliers = SuppliersCheckEdit.Checked;
            CLS_SATProcess.CurrentSettings.ImportEmployes = EmployeesCheckEdit.Checked;
            CLS_SATProcess.CurrentSettings.ImportProducts = ProductsCheckEdit.Checked;
            CLS_SATProcess.CurrentSettings.ImportSuplierProduct = ProSupCheckEdit.Checked;
            CLS_SATProcess.CurrentSettings.ImportEmployesProduct = ProEmpCheckEdit.Checked;
            CLS_SATProcess.CurrentSettings.RetryImport = 2;
            CLS_SATProcess.CurrentSettings.RetryImportReceived = 2;
            CLS_SATProcess.GeneralConfig.IntervalDays = (int)DaysSpinEdit.Value;
            CLS_SATProcess.GeneralConfig.TryMonth = TryMounthCheckEdit.Checked;
            CLS_SATProcess.GeneralConfig.PartDay1 = Convert.ToInt32(PartDayInComboBoxEdit.Text);
            CLS_SATProcess.GeneralConfig.PartDay2 = Convert.ToInt32(PartDayReComboBoxEdit.Text);
            // At least one of issued or received must be checked; otherwise the method returns
            // before any process row is created.
            if (!InvoicesCheckEdit.Checked && !ReceivedCheckEdit.Checked)
            {
                MessageBox.Show("Seleccione el tipo de comprobante", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            if (InitialDateEdit.DateTime > FinalDateEdit.DateTime)
            {
                MessageBox.Show("La fecha inicial no puede ser mayor a la fecha final", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            // GetValueFromCombo returns "-1" when no complement is chosen, which stops the start.
            // "0" is turned into an empty complement, which, as the message says, means no
            // complement filter.
            CLS_SATProcess.CurrentSettings.Complement = CLS_SATProcess.GetValueFromCombo(ComplementsComboBoxEdit, ComplementsComboBoxEdit.Text);
            if (CLS_SATProcess.CurrentSettings.Complement == "-1")
            {
                MessageBox.Show("Seleccione el complemento a buscar o seleccione NO APLICA para encontrar todos", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            if (CLS_SATProcess.CurrentSettings.Complement == "0") CLS_SATProcess.CurrentSettings.Complement = string.Empty;

            // InsertProcess returns the new process Id. A value of 0 means no row was created, and
            // the run does not start.
            CLS_SATProcess.CurrentSettings.Id = CLS_SATProcess_DAL.InsertProcess(CLS_SATProcess.CurrentSettings);
            if (CLS_SATProcess.CurrentSettings.Id == 0)
            {
                MessageBox.Show("El proceso no puede inciar.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            CLS_ResultSATProcess_BAL.SaveFomSATProcess(CLS_SATProcess.CurrentSettings);

            CLS_SATProcess.VerifySATProcessCFDIColumns();
            CLS_SATProcess.VerifySATProcessCANCColumns();
            CLS_SATProcess.VerifyRFCsColumns();
            // These strings collect the ranges that return more than 500 documents during the
            // search. ResultTimer reads them at the end, so they are cleared for each new run.
            CLS_SATProcess.Times500Invoices = string.Empty; CLS_SATProcess.Times500Received = string.Empty;
            // Stop becomes available and the parameters are locked only after the process row
            // exists.
            StartBarButtonItem.Enabled = false;
            StopBarButtonItem.Enabled = true;
            ParamsNavigationPane.Enabled = false;

            // The queued types are consumed one at a time by CanFindCFDIType and GetNextType when
            // the browser returns to the main page.
            if (InvoicesCheckEdit.Checked) CLS_SATProcess.AddCFDIType(CLS_SATProcess.CFDIType.Invoice);
            if (ReceivedCheckEdit.Checked) CLS_SATProcess.AddCFDIType(CLS_SATProcess.CFDIType.Received);
            // Receptor RFCs filter issued documents and emisor RFCs filter received ones. Each
            // comma-separated entry is kept only when its length is 12 or 13 characters, with no
            // trimming, so a space next to a comma counts toward the length. An empty box splits
            // into one empty entry, which is skipped.
            foreach (var rfc in RFCReceptorTextEdit.Text.Split(','))
                if (rfc.Length == 12 || rfc.Length == 13) CLS_SATProcess.AddRFC(rfc, CLS_SATProcess.CFDIType.Invoice);

            foreach (var rfc in RFCEmisorTextEdit.Text.Split(','))
                if (rfc.Length == 12 || rfc.Length == 13) CLS_SATProcess.AddRFC(rfc, CLS_SATProcess.CFDIType.Received);

            SATProgress = new Controls.ctrlProgress(CLS_SATProcess.CurrentSettings.Id, CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate);
            SATProgress.Dock = DockStyle.Top;
            // The count of queued RFC rows tells the progress control how many RFC searches to
            // expect.
            SATProgress.SearchByRFC = CLS_SATProcess.RFCs.Rows.Count;
            ProgressPanelControl.Controls.Add(SATProgress);

            // Setting GoToSelectCFDIType before navigating makes the first DocumentCompleted for
            // the main page pick the first queued type.
            CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.GoToSelectCFDIType;
            CLS_SATProcess.CurrentLink = MainLink;
            SatBrowserHide.Navigate(MainLink);
        }

        /// <summary>
        /// Resets the import status for each saved type, relaunches its import, and starts
        /// ResultTimer. It then replaces the progress control with a fresh one for the same process
        /// and range.
        /// </summary>
        private void RetryBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (CLS_SATProcess.CurrentSettings.SaveInvoice)
            {
                CLS_SATProcess_DAL.SetStatusImport((int)CLS_SATProcess.CFDIType.Invoice, CLS_SATProcess.CurrentSettings.Id, false);
                CLS_SATProcess.LaunchImport();
            }

            if (CLS_SATProcess.CurrentSettings.SaveReceived)
            {
                CLS_SATProcess_DAL.SetStatusImport((int)CLS_SATProcess.CFDIType.Received, CLS_SATProcess.CurrentSettings.Id, false);
                CLS_SATProcess.LaunchImportReceived();
            }

            RetryBarButtonItem.Enabled = false;
            ResultTimer.Enabled = true; ResultTimer.Start();
            // The old progress control is removed from the panel before the new one is added, so
            // only one control is shown.
            SATProgress = null; ProgressPanelControl.Controls.Clear();
            SATProgress = new Controls.ctrlProgress(CLS_SATProcess.CurrentSettings.Id, CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate);
            SATProgress.Dock = DockStyle.Top;
            ProgressPanelControl.Controls.Add(SATProgress);
            if (CLS_SATProcess.CurrentSettings.SaveInvoice)
                SATProgress.Refresh(CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate, (int)CLS_SATProcess.CFDIType.Invoice);
            if (CLS_SATProcess.CurrentSettings.SaveReceived)
                SATProgress.Refresh(CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate, (int)CLS_SATProcess.CFDIType.Received);
        }

        /// <summary>
        /// Runs for every page the hidden browser finishes loading. It dispatches on CurrentStep,
        /// and the finally block reacts to the step the dispatch left behind.
        /// </summary>
        private void SATWebBrowser_DocumentCompleted2(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            try
            {
                if (SatBrowserHide.Document == null) return;
                // Landing on one of these login addresses means the portal session has ended. While
                // the search runs, the exception sends the process to SearchFailed, and the finally
                // block then reports the error and shows the results.
                if (SatBrowserHide.Url.ToString().Contains("https://cfdiau.sat.gob.mx/nidp/lofc.jsp") ||
                    SatBrowserHide.Url.ToString().Contains("https://cfdiau.sat.gob.mx/nidp/wsfed/ep?id=SATUPCFDiCon"))
                    //La sesión con el SAT ha expirado
                    throw new Exception("La sesión con el SAT expiró, el SAT no respondió.");

                switch (CLS_SATProcess.CurrentStep)
                {
                    case CLS_SATProcess.SATStep.GoToSelectCFDIType:
                        // Moves to a query page only when the loaded page is the main page and a
                        // document type is still queued. Otherwise the search is marked finished.
                        if (CLS_SATProcess.CurrentLink == MainLink && CLS_SATProcess.CanFindCFDIType())
                            SearchCFDI();
                        else CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.SearchFinished;
                        break;
                    case CLS_SATProcess.SATStep.IntoSelectCFDIType:
                        // Two separate checks are used, but each link is paired with one type, so
                        // at most one branch runs per page load.
                        if (CLS_SATProcess.CurrentLink == EmisorLink && CLS_SATProcess.CurrentCFDIType == CLS_SATProcess.CFDIType.Invoice)
                        {
                            GetInvoices();
                        }

                        if (CLS_SATProcess.CurrentLink == ReceptorLink && CLS_SATProcess.CurrentCFDIType == CLS_SATProcess.CFDIType.Received)
                            GetReceived();
                        break;
                }
            }
            catch (Exception ex)
            {
                // An error while the timer is only refreshing the session is ignored and does not
                // mark the search as failed. The finally block still runs after this return.
                if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.OnlyRefresh) return;
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.SearchFailed;
                CLS_SATProcess.CurrentSettings.Comments = ex.Message;


            }
            finally
            {

                // A finished search always clears the comment, unless the user stopped it, and
                // then records the end of the search and starts the result timer.
                if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFinished)
                {
                    CLS_SATProcess.CurrentSettings.Comments = string.Empty;
                    if (IsCancelledByUser) CLS_SATProcess.CurrentSettings.Comments = "Proceso detenido por el usuario";
                    ShowResults();
                }

                if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFailed)
                {
                    // Placeholder {1} receives the line break and {0} receives the error stored in
                    // Comments by the catch block.
                    MessageBox.Show(string.Format("Error durante la búsqueda, el proceso se detendrá después de descargar e importar los encontrados.{1}Error: {0}", CLS_SATProcess.CurrentSettings.Comments, "\n"), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    ShowResults();
                }

                // During polling, each reload of the main page reads its cookie and stores it
                // against the process Id through SetCookieToProcces.
                if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.OnlyRefresh)
                {
                    if (SatBrowserHide.Document.Url.ToString() == MainLink)
                    {
                        string cookie = XMLSATHandler.getCookie(SatBrowserHide.Document.Url.ToString());
                        CLS_SATProcess_DAL.SetCookieToProcces(CLS_SATProcess.CurrentSettings.Id, cookie);
                    }
                }
            }
        }

        /// <summary>
        /// Searches issued documents. Without an RFC filter, it selects by date, builds the ranges
        /// and searches them. With RFCs, it handles them one per recursive call. When the type is
        /// done, it marks it finished and returns to the main page. When ExpiredNumClickSearch is
        /// set, it leaves the step as it is, so the next page load re-enters here and resumes
        /// without rebuilding the ranges.
        /// </summary>
        private void GetInvoices()
        {
            CLS_SATProcess.CurrentCFDIType = CLS_SATProcess.CFDIType.Invoice;
            CLS_SATProcess Search = new CLS_SATProcess();

            if (!CLS_SATProcess.HasRFC())
            {
                // A non-empty result from SelectByDate ends this call. The step is still
                // IntoSelectCFDIType, so the next page load calls GetInvoices again.
                if (!string.IsNullOrEmpty(CLS_SATProcess.SelectByDate(SatBrowserHide))) return;

                if (!CLS_SATProcess.ExpiredNumClickSearch)
                    CLS_SATProcess.SetInitialsRanksInvoice(CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate, CLS_SATProcess.CFDIType.Invoice);
                // In the no-RFC path, execution then falls through to the finishing block below,
                // unless the search expired.
                Search.NextRankInvoice(SatBrowserHide, SATProgress);
            }
            else if (CLS_SATProcess.CanGetNextRFC())
            {
                // The date filter is applied for the first RFC and again after an expired search.
                // If it returns a message, the query page is reloaded and the work is retried on
                // the next load.
                if (CLS_SATProcess.IsFirstRFC() || CLS_SATProcess.ExpiredNumClickSearch)
                {
                    if (!string.IsNullOrEmpty(CLS_SATProcess.SelectByDate(SatBrowserHide)))
                    {
                        CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.IntoSelectCFDIType;
                        SatBrowserHide.Navigate(CLS_SATProcess.CurrentLink);
                        return;
                    }
                }

                // Ranges from the previous RFC are cleared before new ones are built. When
                // resuming an expired search, the existing ranges are kept.
                if (CLS_SATProcess.AllRanks != null && CLS_SATProcess.AllRanks.Rows.Count > 0 && !CLS_SATProcess.ExpiredNumClickSearch)
                    CLS_SATProcess.AllRanks.Rows.Clear();

                if (!CLS_SATProcess.ExpiredNumClickSearch)
                    CLS_SATProcess.SetInitialsRanksInvoice(CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate, CLS_SATProcess.CFDIType.Invoice);

                // After each completed RFC, it is marked processed and the method calls itself for
                // the next one. With three RFCs there are three nested calls, and a fourth call
                // finds none left and reaches the finishing block.
                CLS_SATProcess.CurrentRFC = CLS_SATProcess.GetNextRFC();
                Search.NextRankInvoice(SatBrowserHide, SATProgress);
                if (!CLS_SATProcess.ExpiredNumClickSearch)
                {
                    SATProgress.Refresh(CLS_SATProcess.CurrentRFC, (int)CLS_SATProcess.CurrentCFDIType);
                    CLS_SATProcess.SetRFCAsProcessed(CLS_SATProcess.CurrentRFC);
                    GetInvoices();
                }
                return;
            }

            if (!CLS_SATProcess.ExpiredNumClickSearch)
            {
                CLS_SATProcess.SetCFDITypeAsFinished(CLS_SATProcess.CFDIType.Invoice);
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.GoToSelectCFDIType;
                CLS_SATProcess.CurrentLink = MainLink;
                SatBrowserHide.Navigate(MainLink);
            }
        }

        /// <summary>
        /// Same flow as GetInvoices for received documents. It uses ExpiredNumClickSearchReceived
        /// and the Received range methods, and also clears MonthsOfReceived before each new RFC.
        /// </summary>
        private void GetReceived()
        {
            CLS_SATProcess.CurrentCFDIType = CLS_SATProcess.CFDIType.Received;
            CLS_SATProcess Search = new CLS_SATProcess();

            if (!CLS_SATProcess.HasRFC())
            {
                if (!string.IsNullOrEmpty(CLS_SATProcess.SelectByDate(SatBrowserHide))) return;

                if (!CLS_SATProcess.ExpiredNumClickSearchReceived)
                    CLS_SATProcess.SetInitialsRanksReceived(CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate, CLS_SATProcess.CFDIType.Received);
                Search.NextRankReceived(SatBrowserHide, SATProgress);
            }
            else if (CLS_SATProcess.CanGetNextRFC())
            {
                if (CLS_SATProcess.IsFirstRFC() || CLS_SATProcess.ExpiredNumClickSearchReceived)
                {
                    if (!string.IsNullOrEmpty(CLS_SATProcess.SelectByDate(SatBrowserHide)))
                    {
                        CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.IntoSelectCFDIType;
                        SatBrowserHide.Navigate(CLS_SATProcess.CurrentLink);
                        return;
                    }
                }

                if (CLS_SATProcess.AllRanks != null && CLS_SATProcess.AllRanks.Rows.Count > 0 && !CLS_SATProcess.ExpiredNumClickSearchReceived)
                    CLS_SATProcess.AllRanks.Rows.Clear();

                // The month table is cleared under the same rule as the ranges: before a new RFC,
                // but not when resuming an expired search.
                if (CLS_SATProcess.MonthsOfReceived != null && CLS_SATProcess.MonthsOfReceived.Rows.Count > 0 && !CLS_SATProcess.ExpiredNumClickSearchReceived)
                    CLS_SATProcess.MonthsOfReceived.Rows.Clear();

                if (!CLS_SATProcess.ExpiredNumClickSearchReceived)
                    CLS_SATProcess.SetInitialsRanksReceived(CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate, CLS_SATProcess.CFDIType.Received);

                CLS_SATProcess.CurrentRFC = CLS_SATProcess.GetNextRFC();
                Search.NextRankReceived(SatBrowserHide, SATProgress);
                if (!CLS_SATProcess.ExpiredNumClickSearchReceived)
                {
                    SATProgress.Refresh(CLS_SATProcess.CurrentRFC, (int)CLS_SATProcess.CurrentCFDIType);
                    CLS_SATProcess.SetRFCAsProcessed(CLS_SATProcess.CurrentRFC);
                    GetReceived();
                }
                return;
            }

            if (!CLS_SATProcess.ExpiredNumClickSearchReceived)
            {
                CLS_SATProcess.SetCFDITypeAsFinished(CLS_SATProcess.CFDIType.Received);
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.GoToSelectCFDIType;
                CLS_SATProcess.CurrentLink = MainLink;
                SatBrowserHide.Navigate(MainLink);
            }
        }

        /// <summary>
        /// Takes the next queued type and sets the query page that goes with it. The step must
        /// become IntoSelectCFDIType before navigating, because the resulting page load is handled
        /// by that branch.
        /// </summary>
        private void SearchCFDI()
        {
            CLS_SATProcess.CurrentCFDIType = CLS_SATProcess.GetNextType();
            if (CLS_SATProcess.CurrentCFDIType == CLS_SATProcess.CFDIType.Invoice)
                CLS_SATProcess.CurrentLink = EmisorLink;

            if (CLS_SATProcess.CurrentCFDIType == CLS_SATProcess.CFDIType.Received)
                CLS_SATProcess.CurrentLink = ReceptorLink;
            CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.IntoSelectCFDIType;
            SatBrowserHide.Navigate(CLS_SATProcess.CurrentLink);
        }
        /// <summary>
        /// Marks the search as ended with the current comment and updates the totals. It then
        /// starts polling; download and import keep running after this.
        /// </summary>
        private void ShowResults()
        {
            CLS_SATProcess_DAL.SetFinishSearchToProcces(CLS_SATProcess.CurrentSettings.Id, CLS_SATProcess.CurrentSettings.Comments);
            CLS_ResultSATProcess_BAL.UpdateAmounts(CLS_SATProcess.CurrentSettings.Id);
            ResultTimer.Enabled = true; ResultTimer.Start();
        }

        /// <summary>
        /// Closing is allowed only in Quiet, SearchFinished, SearchFailed and OnlyRefresh. In None,
        /// GoToSelectCFDIType or IntoSelectCFDIType it is cancelled with a message, and the Close
        /// calls in Load and ResultTimer go through this same check.
        /// </summary>
        private void xANC210015_FormClosing(object sender, FormClosingEventArgs e)
        {
            bool is_valid = false;
            if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.Quiet)
                is_valid = true;
            if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFinished)
                is_valid = true;
            if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFailed)
                is_valid = true;
            if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.OnlyRefresh)
                is_valid = true;

            if (!is_valid)
            {
                MessageBox.Show("No puede detener el proceso en este momento. [En ejecución]", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                e.Cancel = true;
            }
        }

        /// <summary>
        /// Runs every 5000 ms once started. Each of the download, import and received-import parts
        /// counts as done when the data layer reports it finished or its running flag is false; all
        /// three must be done before the run is closed.
        /// </summary>
        private void ResultTimer_Tick(object sender, EventArgs e)
        {
            bool exit_from = false; bool exit_to = false; bool exit_re = false;
            if (CLS_SATProcess_DAL.IsDownloadFinished(CLS_SATProcess.CurrentSettings.Id) || !CLS_SATProcess.DownloadRunning) exit_from = true;
            if (CLS_SATProcess_DAL.IsImportFinished(CLS_SATProcess.CurrentSettings.Id) || !CLS_SATProcess.ImportRunning) exit_to = true;
            if (CLS_SATProcess_DAL.IsImportReceivedFinished(CLS_SATProcess.CurrentSettings.Id) || !CLS_SATProcess.ImportReceivedRunning) exit_re = true;
            if (exit_from && exit_to && exit_re)
            {
                StartBarButtonItem.Enabled = true;
                CLS_SATProcess_DAL.SetEndTimeToProcces(CLS_SATProcess.CurrentSettings.Id, DateTime.Now);

                string concat = string.Empty;
                // The emptiness check comes first, so Substring never runs on an empty string. The
                // last character of the collected text is dropped before it is placed in the
                // message.
                if (!string.IsNullOrEmpty(CLS_SATProcess.Times500Invoices))
                    concat = concat + "Mas de 500 comprobantes emitidos en " + CLS_SATProcess.Times500Invoices.Substring(0, CLS_SATProcess.Times500Invoices.Length - 1) + ". No se pueden importar.";

                if (!string.IsNullOrEmpty(CLS_SATProcess.Times500Received))
                    concat = concat + " Mas de 500 comprobantes recibidos en " + CLS_SATProcess.Times500Received.Substring(0, CLS_SATProcess.Times500Received.Length - 1) + ". No se pueden importar.";

                // The over-500 note is stored only when the run has no other comment, such as a
                // search error or a user stop.
                if (!string.IsNullOrEmpty(concat) && string.IsNullOrEmpty(CLS_SATProcess.CurrentSettings.Comments))
                    CLS_SATProcess_DAL.AddMssgToProcess(CLS_SATProcess.CurrentSettings.Id, concat);

                if (!CLS_SATProcess.CurrentSettings.KeepFiles)
                {
                    try
                    {
                        // Each folder is the configured folder resolved to a full path, joined
                        // with the process Id. A configured folder "xml" and Id 42 give the full
                        // path of "xml" followed by "42".
                        string route1 = System.IO.Path.Combine(System.IO.Path.GetFullPath(CLS_SATProcess.GeneralConfig.FolderFacturasEmitidas), CLS_SATProcess.CurrentSettings.Id.ToString());
                        string route2 = System.IO.Path.Combine(System.IO.Path.GetFullPath(CLS_SATProcess.GeneralConfig.FolderFacturasRecibidas), CLS_SATProcess.CurrentSettings.Id.ToString());
                        // The downloaded files are deleted only when the process cannot be
                        // retried, so a retry still finds them.
                        if (!CLS_SATProcess_DAL.CanRetryProcess(CLS_SATProcess.CurrentSettings.Id))
                        {
                            if (System.IO.Directory.Exists(route1)) System.IO.Directory.Delete(route1, true);
                            if (System.IO.Directory.Exists(route2)) System.IO.Directory.Delete(route2, true);
                        }
                    }
                    catch { }
                }


                // The step is set to Quiet only in retry mode. In a normal run the step is already
                // OnlyRefresh, SearchFinished or SearchFailed, which FormClosing accepts.
                CLS_SATProcess.LaunchReport();
                ResultTimer.Stop();
                if (RetryProcess) CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.Quiet;
                Close();
            }
            else
            {
                // While work is still running in a normal run, the main page is reloaded as
                // OnlyRefresh, so the handler stores a fresh session cookie about every five
                // seconds. Retry mode skips this.
                if (!RetryProcess)
                {
                    CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.OnlyRefresh;
                    SatBrowserHide.Navigate(MainLink);
                }
            }
        }

        /// <summary>
        /// After confirmation, all RFCs, ranges and types are marked done, so the search loops find
        /// nothing left at their next checks. No page is loaded here, and the downloads and imports
        /// already queued continue.
        /// </summary>
        private void StopBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (MessageBox.Show("Al detener el proceso, se cancelará la búsqueda, sin embargo la descarga e importación continuará con los comprobantes encontrados hasta el momento.\n¿Realmente desea detenerlo?", "Confirmar", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes) return;

            CLS_SATProcess.SetAllRFCsAsProcessed();
            CLS_SATProcess.SetAllRanksAsProcessed();
            CLS_SATProcess.SetAllCFDITypeAsFinished();
            StopBarButtonItem.Enabled = false;
            // Read when the search reaches SearchFinished, so the stored comment says the user
            // stopped the process.
            IsCancelledByUser = true;

        }

        /// <summary>
        /// Opens the RFC picker for receptors and applies only to issued documents. Two specific
        /// complement values make it list "Recibos de Nómina"; any other value lists "Clientes".
        /// </summary>
        private void RFCReceptorTextEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            xANC250010 frm = new xANC250010();
            string complement = CLS_SATProcess.GetValueFromCombo(ComplementsComboBoxEdit, ComplementsComboBoxEdit.Text);
            if (!InvoicesCheckEdit.Checked)
            {
                MessageBox.Show("Solo aplica para comprobantes Emitidos", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            if (complement == "137438953472" || complement == "1048576")
                frm.SourceType = "Recibos de Nómina";
            else
                frm.SourceType = "Clientes";
            frm.CurrentRFCs = RFCReceptorTextEdit.Text;
            ((Form)frm).ShowDialog();
            // The picker's result replaces the box text, which Start later splits on commas.
            RFCReceptorTextEdit.Text = frm.CurrentRFCs;
        }

        /// <summary>
        /// Opens the same picker for emisor RFCs with the supplier source, and applies only to
        /// received documents.
        /// </summary>
        private void RFCEmisorTextEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            if (!ReceivedCheckEdit.Checked)
            {
                MessageBox.Show("Solo aplica para comprobantes Recibidos", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            xANC250010 frm = new xANC250010();
            frm.SourceType = "Proveedores";
            frm.CurrentRFCs = RFCEmisorTextEdit.Text;
            ((Form)frm).ShowDialog();
            RFCEmisorTextEdit.Text = frm.CurrentRFCs;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the tooltip used by every control in this form: a title, the text indented by 6,
        /// a separator, and a footer title with fixed text, also indented by 6.
        /// </summary>
        private static DevExpress.Utils.SuperToolTip CreateSuperTip(string title, string text)
        {
            DevExpress.Utils.SuperToolTip superTip = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem = new DevExpress.Utils.ToolTipTitleItem();
            titleItem.Text = title;
            textItem.LeftIndent = 6;
            textItem.Text = text;
            footerItem.LeftIndent = 6;
            footerItem.Text = "RalleNia";
            superTip.Items.Add(titleItem);
            superTip.Items.Add(textItem);
            superTip.Items.Add(separatorItem);
            superTip.Items.Add(footerItem);
            return superTip;
        }

        /// <summary>
        /// Designer layout. Every BeginInit and SuspendLayout at the top is matched by an EndInit
        /// or ResumeLayout at the end. The Load and FormClosing handlers wired here keep their
        /// xANC210015 names, so a rename must also change this wiring.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC210016));
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.panelControl7 = new DevExpress.XtraEditors.PanelControl();
            this.groupControl5 = new DevExpress.XtraEditors.GroupControl();
            this.splitContainerControl1 = new DevExpress.XtraEditors.SplitContainerControl();
            this.InvoicesCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.ReceivedCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.RFCEmisorTextEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.RFCReceptorTextEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.labelControl10 = new DevExpress.XtraEditors.LabelControl();
            this.labelControl9 = new DevExpress.XtraEditors.LabelControl();
            this.groupControl4 = new DevExpress.XtraEditors.GroupControl();
            this.ProEmpCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.ClientsCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.ProSupCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.SuppliersCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.ProductsCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.EmployeesCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.KeepFilescheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.labelControl8 = new DevExpress.XtraEditors.LabelControl();
            this.PartDayReComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.TryMounthCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.OverwriteCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.labelControl7 = new DevExpress.XtraEditors.LabelControl();
            this.DaysSpinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.labelControl3 = new DevExpress.XtraEditors.LabelControl();
            this.PartDayInComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.groupControl2 = new DevExpress.XtraEditors.GroupControl();
            this.labelControl2 = new DevExpress.XtraEditors.LabelControl();
            this.labelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.FinalDateEdit = new DevExpress.XtraEditors.DateEdit();
            this.InitialDateEdit = new DevExpress.XtraEditors.DateEdit();
            this.groupControl1 = new DevExpress.XtraEditors.GroupControl();
            this.labelControl4 = new DevExpress.XtraEditors.LabelControl();
            this.ComplementsComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.panelControl6 = new DevExpress.XtraEditors.PanelControl();
            this.CompanyLabelControl = new DevExpress.XtraEditors.LabelControl();
            this.GeneralRibbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ProcessPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.StartBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.StopBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.RetryBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.panelControl3 = new DevExpress.XtraEditors.PanelControl();
            this.panelControl4 = new DevExpress.XtraEditors.PanelControl();
            this.ProgressPanelControl = new DevExpress.XtraEditors.PanelControl();
            this.ResultTimer = new System.Windows.Forms.Timer();
            this.ParamsNavigationPane = new DevExpress.XtraBars.Navigation.NavigationPane();
            this.BasicNavigationPage = new DevExpress.XtraBars.Navigation.NavigationPage();
            this.XtrasNavigationPage = new DevExpress.XtraBars.Navigation.NavigationPage();
            this.AdvancedNavigationPage = new DevExpress.XtraBars.Navigation.NavigationPage();
            this.groupControl6 = new DevExpress.XtraEditors.GroupControl();
            this.groupControl7 = new DevExpress.XtraEditors.GroupControl();
            this.groupControl8 = new DevExpress.XtraEditors.GroupControl();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl7)).BeginInit();
            this.panelControl7.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl5)).BeginInit();
            this.groupControl5.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerControl1)).BeginInit();
            this.splitContainerControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.InvoicesCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReceivedCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RFCEmisorTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RFCReceptorTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl4)).BeginInit();
            this.groupControl4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ProEmpCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientsCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProSupCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SuppliersCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProductsCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EmployeesCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.KeepFilescheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PartDayReComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TryMounthCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.OverwriteCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DaysSpinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PartDayInComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl2)).BeginInit();
            this.groupControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.FinalDateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FinalDateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.InitialDateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.InitialDateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).BeginInit();
            this.groupControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ComplementsComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl6)).BeginInit();
            this.panelControl6.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProgressPanelControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ParamsNavigationPane)).BeginInit();
            this.ParamsNavigationPane.SuspendLayout();
            this.BasicNavigationPage.SuspendLayout();
            this.XtrasNavigationPage.SuspendLayout();
            this.AdvancedNavigationPage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl6)).BeginInit();
            this.groupControl6.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl7)).BeginInit();
            this.groupControl7.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl8)).BeginInit();
            this.groupControl8.SuspendLayout();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.StartBarButtonItem,
            this.StopBarButtonItem,
            this.RetryBarButtonItem});
            this.RibbonControl.MaxItemId = 12;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.GeneralRibbonPage});
            this.RibbonControl.Size = new System.Drawing.Size(790, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.ProgressPanelControl);
            this.ClientPanel.Controls.Add(this.panelControl4);
            this.ClientPanel.Controls.Add(this.panelControl3);
            this.ClientPanel.Controls.Add(this.panelControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(790, 438);
            // 
            // GeneralSmallImageCollection
            // 
            this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
            this.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
            // 
            // panelControl1
            // 
            this.panelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelControl1.Controls.Add(this.panelControl7);
            this.panelControl1.Controls.Add(this.panelControl6);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelControl1.Location = new System.Drawing.Point(0, 0);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(790, 251);
            this.panelControl1.TabIndex = 0;
            // 
            // panelControl7
            // 
            this.panelControl7.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelControl7.Controls.Add(this.ParamsNavigationPane);
            this.panelControl7.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelControl7.Location = new System.Drawing.Point(0, 24);
            this.panelControl7.Name = "panelControl7";
            this.panelControl7.Size = new System.Drawing.Size(790, 227);
            this.panelControl7.TabIndex = 1;
            // 
            // groupControl5
            // 
            this.groupControl5.Controls.Add(this.splitContainerControl1);
            this.groupControl5.Location = new System.Drawing.Point(3, 86);
            this.groupControl5.Name = "groupControl5";
            this.groupControl5.Size = new System.Drawing.Size(662, 77);
            this.groupControl5.TabIndex = 4;
            this.groupControl5.Text = "Tipo de Comprobante";
            // 
            // splitContainerControl1
            // 
            this.splitContainerControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainerControl1.Location = new System.Drawing.Point(2, 20);
            this.splitContainerControl1.Name = "splitContainerControl1";
            this.splitContainerControl1.Panel1.Controls.Add(this.InvoicesCheckEdit);
            this.splitContainerControl1.Panel1.Controls.Add(this.ReceivedCheckEdit);
            this.splitContainerControl1.Panel1.Text = "Panel1";
            this.splitContainerControl1.Panel2.Controls.Add(this.RFCEmisorTextEdit);
            this.splitContainerControl1.Panel2.Controls.Add(this.RFCReceptorTextEdit);
            this.splitContainerControl1.Panel2.Controls.Add(this.labelControl10);
            this.splitContainerControl1.Panel2.Controls.Add(this.labelControl9);
            this.splitContainerControl1.Panel2.Text = "Panel2";
            this.splitContainerControl1.Size = new System.Drawing.Size(658, 55);
            this.splitContainerControl1.SplitterPosition = 89;
            this.splitContainerControl1.TabIndex = 0;
            this.splitContainerControl1.Text = "splitContainerControl1";
            // 
            // InvoicesCheckEdit
            // 
            this.InvoicesCheckEdit.Location = new System.Drawing.Point(7, 3);
            this.InvoicesCheckEdit.MenuManager = this.RibbonControl;
            this.InvoicesCheckEdit.Name = "InvoicesCheckEdit";
            this.InvoicesCheckEdit.Properties.Caption = "Emitidos";
            this.InvoicesCheckEdit.Size = new System.Drawing.Size(75, 19);
            this.InvoicesCheckEdit.SuperTip = CreateSuperTip("Emitidos", "Seleccione esta opción para buscar comprobantes emitidos.");
            this.InvoicesCheckEdit.TabIndex = 0;
            // 
            // ReceivedCheckEdit
            // 
            this.ReceivedCheckEdit.Location = new System.Drawing.Point(7, 28);
            this.ReceivedCheckEdit.MenuManager = this.RibbonControl;
            this.ReceivedCheckEdit.Name = "ReceivedCheckEdit";
            this.ReceivedCheckEdit.Properties.Caption = "Recibidos";
            this.ReceivedCheckEdit.Size = new System.Drawing.Size(71, 19);
            this.ReceivedCheckEdit.SuperTip = CreateSuperTip("Recibidos", "Seleccione esta opción para buscar comprobantes recibidos.");
            this.ReceivedCheckEdit.TabIndex = 1;
            // 
            // RFCEmisorTextEdit
            // 
            this.RFCEmisorTextEdit.EditValue = "";
            this.RFCEmisorTextEdit.Location = new System.Drawing.Point(89, 28);
            this.RFCEmisorTextEdit.MenuManager = this.RibbonControl;
            this.RFCEmisorTextEdit.Name = "RFCEmisorTextEdit";
            this.RFCEmisorTextEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.RFCEmisorTextEdit.Properties.NullText = "RFC de Trabajadores (RFC1,RFC2...n)";
            this.RFCEmisorTextEdit.Properties.ReadOnly = true;
            this.RFCEmisorTextEdit.Size = new System.Drawing.Size(472, 20);
            this.RFCEmisorTextEdit.SuperTip = CreateSuperTip("RFC Emisor", "Seleccione los RFCs a filtrar.");
            this.RFCEmisorTextEdit.TabIndex = 6;
            this.RFCEmisorTextEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.RFCEmisorTextEdit_ButtonClick);
            // 
            // RFCReceptorTextEdit
            // 
            this.RFCReceptorTextEdit.EditValue = "";
            this.RFCReceptorTextEdit.Location = new System.Drawing.Point(89, 3);
            this.RFCReceptorTextEdit.MenuManager = this.RibbonControl;
            this.RFCReceptorTextEdit.Name = "RFCReceptorTextEdit";
            this.RFCReceptorTextEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.RFCReceptorTextEdit.Properties.NullText = "RFC de Trabajadores (RFC1,RFC2...n)";
            this.RFCReceptorTextEdit.Properties.ReadOnly = true;
            this.RFCReceptorTextEdit.Size = new System.Drawing.Size(472, 20);
            this.RFCReceptorTextEdit.SuperTip = CreateSuperTip("RFC Receptor", "Seleccione los RFCs a filtrar.");
            this.RFCReceptorTextEdit.TabIndex = 0;
            this.RFCReceptorTextEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.RFCReceptorTextEdit_ButtonClick);
            // 
            // labelControl10
            // 
            this.labelControl10.Location = new System.Drawing.Point(9, 31);
            this.labelControl10.Name = "labelControl10";
            this.labelControl10.Size = new System.Drawing.Size(54, 13);
            this.labelControl10.TabIndex = 5;
            this.labelControl10.Text = "RFC Emisor";
            // 
            // labelControl9
            // 
            this.labelControl9.Location = new System.Drawing.Point(9, 6);
            this.labelControl9.Name = "labelControl9";
            this.labelControl9.Size = new System.Drawing.Size(67, 13);
            this.labelControl9.TabIndex = 4;
            this.labelControl9.Text = "RFC Receptor";
            // 
            // groupControl4
            // 
            this.groupControl4.Controls.Add(this.ProEmpCheckEdit);
            this.groupControl4.Controls.Add(this.ClientsCheckEdit);
            this.groupControl4.Controls.Add(this.ProSupCheckEdit);
            this.groupControl4.Controls.Add(this.SuppliersCheckEdit);
            this.groupControl4.Controls.Add(this.ProductsCheckEdit);
            this.groupControl4.Controls.Add(this.EmployeesCheckEdit);
            this.groupControl4.Location = new System.Drawing.Point(337, 3);
            this.groupControl4.Name = "groupControl4";
            this.groupControl4.Size = new System.Drawing.Size(328, 103);
            this.groupControl4.TabIndex = 2;
            this.groupControl4.Text = "Alta automática";
            // 
            // ProEmpCheckEdit
            // 
            this.ProEmpCheckEdit.Location = new System.Drawing.Point(177, 50);
            this.ProEmpCheckEdit.MenuManager = this.RibbonControl;
            this.ProEmpCheckEdit.Name = "ProEmpCheckEdit";
            this.ProEmpCheckEdit.Properties.Caption = "Trabajador - Concepto";
            this.ProEmpCheckEdit.Size = new System.Drawing.Size(146, 19);
            this.ProEmpCheckEdit.SuperTip = CreateSuperTip("Trabajador - Concepto", "Seleccione esta opción para llenar el catálogo de percepciones y deducciones del sistema con la información de los comprobantes descargados.");
            this.ProEmpCheckEdit.TabIndex = 5;
            // 
            // ClientsCheckEdit
            // 
            this.ClientsCheckEdit.Location = new System.Drawing.Point(5, 24);
            this.ClientsCheckEdit.MenuManager = this.RibbonControl;
            this.ClientsCheckEdit.Name = "ClientsCheckEdit";
            this.ClientsCheckEdit.Properties.Caption = "Clientes";
            this.ClientsCheckEdit.Size = new System.Drawing.Size(75, 19);
            this.ClientsCheckEdit.SuperTip = CreateSuperTip("Clientes", "Seleccione esta opción para llenar el catálogo de clientes del sistema con la información de los comprobantes descargados.");
            this.ClientsCheckEdit.TabIndex = 0;
            // 
            // ProSupCheckEdit
            // 
            this.ProSupCheckEdit.Location = new System.Drawing.Point(177, 24);
            this.ProSupCheckEdit.MenuManager = this.RibbonControl;
            this.ProSupCheckEdit.Name = "ProSupCheckEdit";
            this.ProSupCheckEdit.Properties.Caption = "Proveedor - Producto";
            this.ProSupCheckEdit.Size = new System.Drawing.Size(127, 19);
            this.ProSupCheckEdit.SuperTip = CreateSuperTip("Proveedor - Producto", "Seleccione esta opción para llenar el catálogo de Proveedor - Producto del sistema con la información de los comprobantes descargados.");
            this.ProSupCheckEdit.TabIndex = 2;
            // 
            // SuppliersCheckEdit
            // 
            this.SuppliersCheckEdit.Location = new System.Drawing.Point(86, 25);
            this.SuppliersCheckEdit.MenuManager = this.RibbonControl;
            this.SuppliersCheckEdit.Name = "SuppliersCheckEdit";
            this.SuppliersCheckEdit.Properties.Caption = "Proveedores";
            this.SuppliersCheckEdit.Size = new System.Drawing.Size(92, 19);
            this.SuppliersCheckEdit.SuperTip = CreateSuperTip("Proveedores", "Seleccione esta opción para llenar el catálogo de proveedores del sistema con la información de los comprobantes descargados.");
            this.SuppliersCheckEdit.TabIndex = 1;
            // 
            // ProductsCheckEdit
            // 
            this.ProductsCheckEdit.Location = new System.Drawing.Point(5, 49);
            this.ProductsCheckEdit.MenuManager = this.RibbonControl;
            this.ProductsCheckEdit.Name = "ProductsCheckEdit";
            this.ProductsCheckEdit.Properties.Caption = "Productos";
            this.ProductsCheckEdit.Size = new System.Drawing.Size(75, 19);
            this.ProductsCheckEdit.SuperTip = CreateSuperTip("Productos", "Seleccione esta opción para llenar el catálogo de productos del sistema con la información de los comprobantes descargados.");
            this.ProductsCheckEdit.TabIndex = 3;
            // 
            // EmployeesCheckEdit
            // 
            this.EmployeesCheckEdit.Location = new System.Drawing.Point(86, 49);
            this.EmployeesCheckEdit.MenuManager = this.RibbonControl;
            this.EmployeesCheckEdit.Name = "EmployeesCheckEdit";
            this.EmployeesCheckEdit.Properties.Caption = "Trabajadores";
            this.EmployeesCheckEdit.Size = new System.Drawing.Size(92, 19);
            this.EmployeesCheckEdit.SuperTip = CreateSuperTip("Trabajadores", "Seleccione esta opción para llenar el catálogo de trabajadores del sistema con la información de los comprobantes descargados.");
            this.EmployeesCheckEdit.TabIndex = 4;
            // 
            // KeepFilescheckEdit
            // 
            this.KeepFilescheckEdit.Location = new System.Drawing.Point(10, 48);
            this.KeepFilescheckEdit.MenuManager = this.RibbonControl;
            this.KeepFilescheckEdit.Name = "KeepFilescheckEdit";
            this.KeepFilescheckEdit.Properties.Caption = "Mantener XML's descargados";
            this.KeepFilescheckEdit.Size = new System.Drawing.Size(173, 19);
            this.KeepFilescheckEdit.SuperTip = CreateSuperTip("Mantener XML's", "Seleccione para guardar en el directorio configurado todos los XML descargados, además de guardarlo en el sistema.");
            this.KeepFilescheckEdit.TabIndex = 2;
            // 
            // labelControl8
            // 
            this.labelControl8.Location = new System.Drawing.Point(38, 52);
            this.labelControl8.Name = "labelControl8";
            this.labelControl8.Size = new System.Drawing.Size(141, 13);
            this.labelControl8.TabIndex = 5;
            this.labelControl8.Text = "Número de divisiones por día:";
            // 
            // PartDayReComboBoxEdit
            // 
            this.PartDayReComboBoxEdit.Location = new System.Drawing.Point(183, 49);
            this.PartDayReComboBoxEdit.MenuManager = this.RibbonControl;
            this.PartDayReComboBoxEdit.Name = "PartDayReComboBoxEdit";
            this.PartDayReComboBoxEdit.Properties.Appearance.Options.UseTextOptions = true;
            this.PartDayReComboBoxEdit.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.PartDayReComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.PartDayReComboBoxEdit.Properties.Items.AddRange(new object[] {
            "1", "2", "3", "4", "6", "8", "12", "24", "48", "96"});
            this.PartDayReComboBoxEdit.Properties.NullText = "1";
            this.PartDayReComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.PartDayReComboBoxEdit.Size = new System.Drawing.Size(55, 20);
            this.PartDayReComboBoxEdit.SuperTip = CreateSuperTip("Divisiones por día", "Número de divisiones por día.");
            this.PartDayReComboBoxEdit.TabIndex = 1;
            // 
            // TryMounthCheckEdit
            // 
            this.TryMounthCheckEdit.Location = new System.Drawing.Point(36, 26);
            this.TryMounthCheckEdit.MenuManager = this.RibbonControl;
            this.TryMounthCheckEdit.Name = "TryMounthCheckEdit";
            this.TryMounthCheckEdit.Properties.Caption = "Intentar buscar meses completos";
            this.TryMounthCheckEdit.Properties.GlyphAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.TryMounthCheckEdit.Size = new System.Drawing.Size(202, 19);
            this.TryMounthCheckEdit.SuperTip = CreateSuperTip("Buscar por meses", "Seleccione ésta opción para intentar buscar comprobantes recibidos por meses completos.");
            this.TryMounthCheckEdit.TabIndex = 0;
            // 
            // OverwriteCheckEdit
            // 
            this.OverwriteCheckEdit.Location = new System.Drawing.Point(10, 23);
            this.OverwriteCheckEdit.MenuManager = this.RibbonControl;
            this.OverwriteCheckEdit.Name = "OverwriteCheckEdit";
            this.OverwriteCheckEdit.Properties.Caption = "Sobrescribir Comprobantes Existentes";
            this.OverwriteCheckEdit.Size = new System.Drawing.Size(231, 19);
            this.OverwriteCheckEdit.SuperTip = CreateSuperTip("Sobreescribir", "Seleccione esta opción para actualizar en el sistema los comprobantes que se descargarán.");
            this.OverwriteCheckEdit.TabIndex = 0;
            // 
            // labelControl7
            // 
            this.labelControl7.Location = new System.Drawing.Point(33, 54);
            this.labelControl7.Name = "labelControl7";
            this.labelControl7.Size = new System.Drawing.Size(141, 13);
            this.labelControl7.TabIndex = 1;
            this.labelControl7.Text = "Número de divisiones por día:";
            // 
            // DaysSpinEdit
            // 
            this.DaysSpinEdit.EditValue = new decimal(new int[] { 30, 0, 0, 0 });
            this.DaysSpinEdit.Location = new System.Drawing.Point(215, 25);
            this.DaysSpinEdit.MenuManager = this.RibbonControl;
            this.DaysSpinEdit.Name = "DaysSpinEdit";
            this.DaysSpinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.DaysSpinEdit.Properties.IsFloatValue = false;
            this.DaysSpinEdit.Properties.Mask.EditMask = "N00";
            this.DaysSpinEdit.Size = new System.Drawing.Size(55, 20);
            this.DaysSpinEdit.SuperTip = CreateSuperTip("Número de días", "Rango de divisiones en días.");
            this.DaysSpinEdit.TabIndex = 0;
            // 
            // labelControl3
            // 
            this.labelControl3.Location = new System.Drawing.Point(33, 28);
            this.labelControl3.Name = "labelControl3";
            this.labelControl3.Size = new System.Drawing.Size(176, 13);
            this.labelControl3.TabIndex = 2;
            this.labelControl3.Text = "Número de días de división de fecha:";
            // 
            // PartDayInComboBoxEdit
            // 
            this.PartDayInComboBoxEdit.Location = new System.Drawing.Point(215, 51);
            this.PartDayInComboBoxEdit.MenuManager = this.RibbonControl;
            this.PartDayInComboBoxEdit.Name = "PartDayInComboBoxEdit";
            this.PartDayInComboBoxEdit.Properties.Appearance.Options.UseTextOptions = true;
            this.PartDayInComboBoxEdit.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.PartDayInComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.PartDayInComboBoxEdit.Properties.Items.AddRange(new object[] {
            "1", "2", "3", "4", "6", "8", "12", "24", "48", "96"});
            this.PartDayInComboBoxEdit.Properties.NullText = "1";
            this.PartDayInComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.PartDayInComboBoxEdit.Size = new System.Drawing.Size(55, 20);
            this.PartDayInComboBoxEdit.SuperTip = CreateSuperTip("Divisiones del día", "Número de divisiones por día.");
            this.PartDayInComboBoxEdit.TabIndex = 1;
            // 
            // groupControl2
            // 
            this.groupControl2.Controls.Add(this.labelControl2);
            this.groupControl2.Controls.Add(this.labelControl1);
            this.groupControl2.Controls.Add(this.FinalDateEdit);
            this.groupControl2.Controls.Add(this.InitialDateEdit);
            this.groupControl2.Location = new System.Drawing.Point(337, 3);
            this.groupControl2.Name = "groupControl2";
            this.groupControl2.Size = new System.Drawing.Size(328, 77);
            this.groupControl2.TabIndex = 1;
            this.groupControl2.Text = "Período";
            // 
            // labelControl2
            // 
            this.labelControl2.Location = new System.Drawing.Point(5, 50);
            this.labelControl2.Name = "labelControl2";
            this.labelControl2.Size = new System.Drawing.Size(54, 13);
            this.labelControl2.TabIndex = 5;
            this.labelControl2.Text = "Fecha Final";
            // 
            // labelControl1
            // 
            this.labelControl1.Location = new System.Drawing.Point(5, 27);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.Size = new System.Drawing.Size(59, 13);
            this.labelControl1.TabIndex = 4;
            this.labelControl1.Text = "Fecha Inicial";
            // 
            // FinalDateEdit
            // 
            this.FinalDateEdit.EditValue = null;
            this.FinalDateEdit.Location = new System.Drawing.Point(70, 47);
            this.FinalDateEdit.MenuManager = this.RibbonControl;
            this.FinalDateEdit.Name = "FinalDateEdit";
            this.FinalDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FinalDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.FinalDateEdit.Size = new System.Drawing.Size(177, 20);
            this.FinalDateEdit.SuperTip = CreateSuperTip("Fecha Final", "Establezca la fecha final a buscar.");
            this.FinalDateEdit.TabIndex = 1;
            // 
            // InitialDateEdit
            // 
            this.InitialDateEdit.EditValue = null;
            this.InitialDateEdit.Location = new System.Drawing.Point(70, 24);
            this.InitialDateEdit.MenuManager = this.RibbonControl;
            this.InitialDateEdit.Name = "InitialDateEdit";
            this.InitialDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.InitialDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.InitialDateEdit.Size = new System.Drawing.Size(177, 20);
            this.InitialDateEdit.SuperTip = CreateSuperTip("Fecha Inicial", "Establezca la fecha inicial a buscar.");
            this.InitialDateEdit.TabIndex = 0;
            // 
            // groupControl1
            // 
            this.groupControl1.Controls.Add(this.labelControl4);
            this.groupControl1.Controls.Add(this.ComplementsComboBoxEdit);
            this.groupControl1.Location = new System.Drawing.Point(3, 3);
            this.groupControl1.Name = "groupControl1";
            this.groupControl1.Size = new System.Drawing.Size(328, 77);
            this.groupControl1.TabIndex = 0;
            this.groupControl1.Text = "Complemento";
            // 
            // labelControl4
            // 
            this.labelControl4.Location = new System.Drawing.Point(7, 27);
            this.labelControl4.Name = "labelControl4";
            this.labelControl4.Size = new System.Drawing.Size(107, 13);
            this.labelControl4.TabIndex = 3;
            this.labelControl4.Text = "Tipo de Complemento:";
            // 
            // ComplementsComboBoxEdit
            // 
            this.ComplementsComboBoxEdit.Location = new System.Drawing.Point(7, 47);
            this.ComplementsComboBoxEdit.MenuManager = this.RibbonControl;
            this.ComplementsComboBoxEdit.Name = "ComplementsComboBoxEdit";
            this.ComplementsComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.ComplementsComboBoxEdit.Size = new System.Drawing.Size(316, 20);
            this.ComplementsComboBoxEdit.SuperTip = CreateSuperTip("Tipo de Complemento", "Especifique en caso de que requiera buscar comprobantes con algún complemento en específico.");
            this.ComplementsComboBoxEdit.TabIndex = 2;
            // 
            // panelControl6
            // 
            this.panelControl6.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelControl6.Controls.Add(this.CompanyLabelControl);
            this.panelControl6.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelControl6.Location = new System.Drawing.Point(0, 0);
            this.panelControl6.Name = "panelControl6";
            this.panelControl6.Size = new System.Drawing.Size(790, 24);
            this.panelControl6.TabIndex = 0;
            // 
            // CompanyLabelControl
            // 
            this.CompanyLabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.CompanyLabelControl.Appearance.Options.UseFont = true;
            this.CompanyLabelControl.Location = new System.Drawing.Point(19, 6);
            this.CompanyLabelControl.Name = "CompanyLabelControl";
            this.CompanyLabelControl.Size = new System.Drawing.Size(207, 16);
            this.CompanyLabelControl.TabIndex = 0;
            this.CompanyLabelControl.Text = "Datos de la Empresa:   {0} - {1}";
            // 
            // GeneralRibbonPage
            // 
            this.GeneralRibbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ProcessPageGroup});
            this.GeneralRibbonPage.Name = "GeneralRibbonPage";
            this.GeneralRibbonPage.Text = "General";
            // 
            // ProcessPageGroup
            // 
            this.ProcessPageGroup.ItemLinks.Add(this.StartBarButtonItem);
            this.ProcessPageGroup.ItemLinks.Add(this.StopBarButtonItem);
            this.ProcessPageGroup.ItemLinks.Add(this.RetryBarButtonItem);
            this.ProcessPageGroup.Name = "ProcessPageGroup";
            this.ProcessPageGroup.Text = "Proceso";
            // 
            // StartBarButtonItem
            // 
            this.StartBarButtonItem.Caption = "Iniciar";
            this.StartBarButtonItem.Id = 9;
            this.StartBarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("StartBarButtonItem.ImageOptions.LargeImage")));
            this.StartBarButtonItem.Name = "StartBarButtonItem";
            this.StartBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.StartBarButtonItem.SuperTip = CreateSuperTip("Iniciar", "Pulse para iniciar el proceso de búsqueda, descarga e importación de comprobantes.");
            this.StartBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.StartBarButtonItem_ItemClick);
            // 
            // StopBarButtonItem
            // 
            this.StopBarButtonItem.Caption = "Detener";
            this.StopBarButtonItem.Enabled = false;
            this.StopBarButtonItem.Id = 10;
            this.StopBarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("StopBarButtonItem.ImageOptions.LargeImage")));
            this.StopBarButtonItem.Name = "StopBarButtonItem";
            this.StopBarButtonItem.SuperTip = CreateSuperTip("Detener", "Pulse para detener el proceso de búsqueda, descarga e importación de comprobantes.");
            this.StopBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.StopBarButtonItem_ItemClick);
            // 
            // RetryBarButtonItem
            // 
            this.RetryBarButtonItem.Caption = "Reanudar";
            this.RetryBarButtonItem.Id = 11;
            this.RetryBarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("RetryBarButtonItem.ImageOptions.LargeImage")));
            this.RetryBarButtonItem.Name = "RetryBarButtonItem";
            this.RetryBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.RetryBarButtonItem.SuperTip = CreateSuperTip("Reanudar", "Pulse para reanudar el proceso de importación de comprobantes.");
            this.RetryBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
            this.RetryBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.RetryBarButtonItem_ItemClick);
            // 
            // panelControl3
            // 
            this.panelControl3.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelControl3.Dock = System.Windows.Forms.DockStyle.Right;
            this.panelControl3.Location = new System.Drawing.Point(779, 251);
            this.panelControl3.Name = "panelControl3";
            this.panelControl3.Size = new System.Drawing.Size(11, 187);
            this.panelControl3.TabIndex = 2;
            // 
            // panelControl4
            // 
            this.panelControl4.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelControl4.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelControl4.Location = new System.Drawing.Point(0, 251);
            this.panelControl4.Name = "panelControl4";
            this.panelControl4.Size = new System.Drawing.Size(10, 187);
            this.panelControl4.TabIndex = 3;
            // 
            // ProgressPanelControl
            // 
            this.ProgressPanelControl.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.ProgressPanelControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ProgressPanelControl.Location = new System.Drawing.Point(10, 251);
            this.ProgressPanelControl.Name = "ProgressPanelControl";
            this.ProgressPanelControl.Size = new System.Drawing.Size(769, 187);
            this.ProgressPanelControl.TabIndex = 4;
            // 
            // ResultTimer
            // 
            this.ResultTimer.Interval = 5000;
            this.ResultTimer.Tick += new System.EventHandler(this.ResultTimer_Tick);
            // 
            // ParamsNavigationPane
            // 
            this.ParamsNavigationPane.Controls.Add(this.BasicNavigationPage);
            this.ParamsNavigationPane.Controls.Add(this.XtrasNavigationPage);
            this.ParamsNavigationPane.Controls.Add(this.AdvancedNavigationPage);
            this.ParamsNavigationPane.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ParamsNavigationPane.Location = new System.Drawing.Point(0, 0);
            this.ParamsNavigationPane.Name = "ParamsNavigationPane";
            this.ParamsNavigationPane.Pages.AddRange(new DevExpress.XtraBars.Navigation.NavigationPageBase[] {
            this.BasicNavigationPage,
            this.XtrasNavigationPage,
            this.AdvancedNavigationPage});
            this.ParamsNavigationPane.RegularSize = new System.Drawing.Size(790, 227);
            this.ParamsNavigationPane.SelectedPage = this.BasicNavigationPage;
            this.ParamsNavigationPane.Size = new System.Drawing.Size(790, 227);
            this.ParamsNavigationPane.TabIndex = 2;
            this.ParamsNavigationPane.Text = "navigationPane1";
            // 
            // BasicNavigationPage
            // 
            this.BasicNavigationPage.Caption = "Básico";
            this.BasicNavigationPage.Controls.Add(this.groupControl1);
            this.BasicNavigationPage.Controls.Add(this.groupControl2);
            this.BasicNavigationPage.Controls.Add(this.groupControl5);
            this.BasicNavigationPage.Name = "BasicNavigationPage";
            this.BasicNavigationPage.Size = new System.Drawing.Size(703, 167);
            this.BasicNavigationPage.SuperTip = CreateSuperTip("Básico", "Parámetros para la descarga de comprobantes.");
            // 
            // XtrasNavigationPage
            // 
            this.XtrasNavigationPage.Caption = "Extras";
            this.XtrasNavigationPage.Controls.Add(this.groupControl6);
            this.XtrasNavigationPage.Controls.Add(this.groupControl4);
            this.XtrasNavigationPage.Name = "XtrasNavigationPage";
            this.XtrasNavigationPage.Size = new System.Drawing.Size(703, 167);
            this.XtrasNavigationPage.SuperTip = CreateSuperTip("Extras", "Opciones de importación adicionales (Preconfigurados).");
            // 
            // AdvancedNavigationPage
            // 
            this.AdvancedNavigationPage.Caption = "Avanzados";
            this.AdvancedNavigationPage.Controls.Add(this.groupControl8);
            this.AdvancedNavigationPage.Controls.Add(this.groupControl7);
            this.AdvancedNavigationPage.Name = "AdvancedNavigationPage";
            this.AdvancedNavigationPage.Size = new System.Drawing.Size(703, 167);
            this.AdvancedNavigationPage.SuperTip = CreateSuperTip("Avanzados", "Opciones de optimización de búsqueda (Preconfigurado).");
            // 
            // groupControl6
            // 
            this.groupControl6.Controls.Add(this.KeepFilescheckEdit);
            this.groupControl6.Controls.Add(this.OverwriteCheckEdit);
            this.groupControl6.Location = new System.Drawing.Point(3, 3);
            this.groupControl6.Name = "groupControl6";
            this.groupControl6.Size = new System.Drawing.Size(328, 103);
            this.groupControl6.TabIndex = 0;
            this.groupControl6.Text = "Opciones";
            // 
            // groupControl7
            // 
            this.groupControl7.Controls.Add(this.labelControl7);
            this.groupControl7.Controls.Add(this.labelControl3);
            this.groupControl7.Controls.Add(this.DaysSpinEdit);
            this.groupControl7.Controls.Add(this.PartDayInComboBoxEdit);
            this.groupControl7.Location = new System.Drawing.Point(3, 3);
            this.groupControl7.Name = "groupControl7";
            this.groupControl7.Size = new System.Drawing.Size(328, 103);
            this.groupControl7.TabIndex = 0;
            this.groupControl7.Text = "Optimización para Emitidos";
            // 
            // groupControl8
            // 
            this.groupControl8.Controls.Add(this.labelControl8);
            this.groupControl8.Controls.Add(this.TryMounthCheckEdit);
            this.groupControl8.Controls.Add(this.PartDayReComboBoxEdit);
            this.groupControl8.Location = new System.Drawing.Point(337, 3);
            this.groupControl8.Name = "groupControl8";
            this.groupControl8.Size = new System.Drawing.Size(328, 103);
            this.groupControl8.TabIndex = 1;
            this.groupControl8.Text = "Optimización para Recibidos";
            // 
            // xANC210016
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(790, 599);
            this.Name = "xANC210016";
            this.Text = "Descargar Comprobantes [Filtro RFC]";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.xANC210015_FormClosing);
            this.Load += new System.EventHandler(this.xANC210015_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.panelControl7)).EndInit();
            this.panelControl7.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.groupControl5)).EndInit();
            this.groupControl5.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerControl1)).EndInit();
            this.splitContainerControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.InvoicesCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReceivedCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RFCEmisorTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RFCReceptorTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl4)).EndInit();
            this.groupControl4.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ProEmpCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientsCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProSupCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SuppliersCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProductsCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EmployeesCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.KeepFilescheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PartDayReComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TryMounthCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.OverwriteCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DaysSpinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PartDayInComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl2)).EndInit();
            this.groupControl2.ResumeLayout(false);
            this.groupControl2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.FinalDateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FinalDateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.InitialDateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.InitialDateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).EndInit();
            this.groupControl1.ResumeLayout(false);
            this.groupControl1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ComplementsComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl6)).EndInit();
            this.panelControl6.ResumeLayout(false);
            this.panelControl6.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProgressPanelControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ParamsNavigationPane)).EndInit();
            this.ParamsNavigationPane.ResumeLayout(false);
            this.BasicNavigationPage.ResumeLayout(false);
            this.XtrasNavigationPage.ResumeLayout(false);
            this.AdvancedNavigationPage.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.groupControl6)).EndInit();
            this.groupControl6.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.groupControl7)).EndInit();
            this.groupControl7.ResumeLayout(false);
            this.groupControl7.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl8)).EndInit();
            this.groupControl8.ResumeLayout(false);
            this.groupControl8.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.ComponentModel.IContainer components;
        private DevExpress.XtraEditors.PanelControl panelControl1;
        private DevExpress.XtraBars.BarButtonItem StartBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage GeneralRibbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ProcessPageGroup;
        /// <summary>
        /// Holds the docked progress control. Retry clears it before adding a new one.
        /// </summary>
        private DevExpress.XtraEditors.PanelControl ProgressPanelControl;
        private DevExpress.XtraEditors.PanelControl panelControl4;
        private DevExpress.XtraEditors.PanelControl panelControl3;
        private DevExpress.XtraEditors.PanelControl panelControl7;
        private DevExpress.XtraEditors.PanelControl panelControl6;
        private DevExpress.XtraEditors.GroupControl groupControl4;
        /// <summary>
        /// Its selected text is mapped to a complement value by GetValueFromCombo in Start and in
        /// the receptor picker.
        /// </summary>
        private DevExpress.XtraEditors.ComboBoxEdit ComplementsComboBoxEdit;
        private DevExpress.XtraEditors.GroupControl groupControl2;
        private DevExpress.XtraEditors.LabelControl labelControl2;
        private DevExpress.XtraEditors.LabelControl labelControl1;
        private DevExpress.XtraEditors.DateEdit FinalDateEdit;
        private DevExpress.XtraEditors.DateEdit InitialDateEdit;
        private DevExpress.XtraEditors.GroupControl groupControl1;
        private DevExpress.XtraEditors.CheckEdit ReceivedCheckEdit;
        private DevExpress.XtraEditors.CheckEdit InvoicesCheckEdit;
        private DevExpress.XtraEditors.LabelControl labelControl3;
        private DevExpress.XtraEditors.CheckEdit TryMounthCheckEdit;
        /// <summary>
        /// The integer mask and the default of 30 are set in the designer, but Load overwrites the
        /// value from IntervalDays. Start casts the decimal value back to int.
        /// </summary>
        private DevExpress.XtraEditors.SpinEdit DaysSpinEdit;
        private DevExpress.XtraEditors.CheckEdit ProEmpCheckEdit;
        private DevExpress.XtraEditors.CheckEdit ProSupCheckEdit;
        private DevExpress.XtraEditors.CheckEdit ProductsCheckEdit;
        private DevExpress.XtraEditors.CheckEdit EmployeesCheckEdit;
        private DevExpress.XtraEditors.CheckEdit SuppliersCheckEdit;
        private DevExpress.XtraEditors.CheckEdit ClientsCheckEdit;
        private DevExpress.XtraEditors.LabelControl CompanyLabelControl;
        /// <summary>
        /// The interval of 5000 ms set in InitializeComponent is the polling period. ShowResults
        /// and Retry start the timer, and the tick stops it once all work is done.
        /// </summary>
        private System.Windows.Forms.Timer ResultTimer;
        /// <summary>
        /// Received-documents part-of-day count (PartDay2). The text editor is disabled, so a value
        /// can only come from the list or from Load.
        /// </summary>
        private DevExpress.XtraEditors.ComboBoxEdit PartDayReComboBoxEdit;
        /// <summary>
        /// Issued-documents part-of-day count (PartDay1), chosen from the same fixed list as the
        /// received combo.
        /// </summary>
        private DevExpress.XtraEditors.ComboBoxEdit PartDayInComboBoxEdit;
        private DevExpress.XtraEditors.CheckEdit OverwriteCheckEdit;
        private DevExpress.XtraEditors.LabelControl labelControl4;
        private DevExpress.XtraEditors.LabelControl labelControl7;
        private DevExpress.XtraEditors.LabelControl labelControl8;
        private DevExpress.XtraBars.BarButtonItem StopBarButtonItem;
        private DevExpress.XtraEditors.GroupControl groupControl5;
        private DevExpress.XtraEditors.SplitContainerControl splitContainerControl1;
        private DevExpress.XtraEditors.LabelControl labelControl10;
        private DevExpress.XtraEditors.LabelControl labelControl9;
        /// <summary>
        /// Read-only in the designer, so it is filled only through the picker dialog or left empty.
        /// </summary>
        private DevExpress.XtraEditors.ButtonEdit RFCReceptorTextEdit;
        private DevExpress.XtraEditors.CheckEdit KeepFilescheckEdit;
        private DevExpress.XtraEditors.ButtonEdit RFCEmisorTextEdit;
        private DevExpress.XtraBars.BarButtonItem RetryBarButtonItem;
        /// <summary>
        /// Disabled when a run starts and when a retry loads, so the options cannot change while a
        /// process is active.
        /// </summary>
        private DevExpress.XtraBars.Navigation.NavigationPane ParamsNavigationPane;
        private DevExpress.XtraBars.Navigation.NavigationPage BasicNavigationPage;
        private DevExpress.XtraBars.Navigation.NavigationPage XtrasNavigationPage;
        private DevExpress.XtraBars.Navigation.NavigationPage AdvancedNavigationPage;
        private DevExpress.XtraEditors.GroupControl groupControl6;
        private DevExpress.XtraEditors.GroupControl groupControl8;
        private DevExpress.XtraEditors.GroupControl groupControl7;
    }
}
