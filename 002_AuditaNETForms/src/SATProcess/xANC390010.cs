/*
 * Runs a search of the SAT portal for CFDI metadata and then imports the results, keeping nearly
 * all of its state in static members of CLS_SATProcess. Load reads the company and general
 * configuration, gets a portal session through a login form and creates a hidden WebBrowser. Start
 * copies the form's inputs into CLS_SATProcess.CurrentSettings and GeneralConfig and begins
 * navigation. Each DocumentCompleted event then advances the step held in
 * CLS_SATProcess.CurrentStep, moving between the portal start page and the issuer or receiver
 * query page until no selected type is left. When the search finishes or fails, a timer tick saves
 * and logs each row of CLS_SATProcess.dtMetadata, shows the results form and closes, so the order
 * is Load, Start, browser events, then the tick.
 */
using DevExpress.XtraEditors;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.EVRERA;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Data;
using System.Windows.Forms;
using AuditaNET.Classes;
using AuditaNET.Controls;
using AuditaNET.Forms.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;

namespace AuditaNET.Forms.SATProcess
{
    public partial class xANC390010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// Set only by the Stop button after the user confirms. It is read once the search reaches
        /// SearchFinished, to record in Comments that the user stopped the run.
        /// </summary>
        private bool IsCancelledByUser;
        /// <summary>
        /// When true, Load logs in through xANC100013, fills the inputs from the existing
        /// CLS_SATProcess.CurrentSettings and clicks Start itself, so the caller must set
        /// CurrentSettings before showing the form.
        /// </summary>
        public bool IsAuto { get; set; }
        /// <summary>
        /// When true, Load skips both login paths and goes straight to creating the hidden browser.
        /// </summary>
        public bool RetryProcess { get; set; }
        /// <summary>
        /// Created in Load and never added to a control. Every search navigation and its
        /// DocumentCompleted handler go through this instance.
        /// </summary>
        public WebBrowser SatBrowserHide;
        /// <summary>
        /// Passed unchanged to NextRankInvoice and NextRankReceived.
        /// </summary>
        public ctrlProgress SATProgress;
        /// <summary>
        /// Percent added per imported row: 100 divided by the metadata row count, or by 1 when the
        /// table is empty, so 4 rows give 25 each.
        /// </summary>
        private double ProgressAmount;
        /// <summary>
        /// Running percent total, reset to zero at the start of each import.
        /// </summary>
        private double ProgressCounter;

        public xANC390010()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Each failed precondition shows a message, closes the form and returns, so nothing below
        /// runs without company data and a saved general configuration with a positive Id and a SAT
        /// password.
        /// </summary>
        private void xANC210015_Load(object sender, EventArgs e)
        {
            try
            {
                FormNameBarStaticItem.Caption = this.Name;
                // Quiet is set before any Close call because FormClosing cancels the close in any
                // step other than Quiet, SearchFinished, SearchFailed or OnlyRefresh, and the step
                // is static and may still hold a previous run's value.
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.Quiet;

                CLS_CompaniaBAL companiaBAL = new CLS_CompaniaBAL();
                CLS_SATProcess.CompanyInfo = companiaBAL.GetCompaniaInfo();

                if (CLS_SATProcess.CompanyInfo == null)
                {
                    MessageBox.Show("Falta configurar datos de la Empresa", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    this.Close();
                    return;
                }

                var cgBAL = new CLS_GeneralConfig_BAL();
                CLS_SATProcess.GeneralConfig = cgBAL.GetGeneralConfigInfo();

                if (CLS_SATProcess.GeneralConfig == null)
                {
                    MessageBox.Show("Falta guardar la configuración general", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    this.Close();
                    return;
                }

                if (CLS_SATProcess.GeneralConfig.Id <= 0)
                {
                    MessageBox.Show("Falta guardar la configuración general", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    this.Close();
                    return;
                }

                if (string.IsNullOrEmpty(CLS_SATProcess.GeneralConfig.ContrasenaSAT))
                {
                    MessageBox.Show("Falta guardar la configuración general", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    this.Close();
                    return;
                }

                // The label's design text holds the {0} and {1} placeholders, which are replaced
                // here with the company RFC and business name.
                CompanyLabelControl.Text = string.Format(CompanyLabelControl.Text, CLS_SATProcess.CompanyInfo.Rfc, CLS_SATProcess.CompanyInfo.RazonSocial);

                //PARÁMETROS BÁSICOS
                DaysSpinEdit.Value = CLS_SATProcess.GeneralConfig.IntervalDays;

                //PARÁMETROS AVANZADOS
                TryMounthCheckEdit.Checked = CLS_SATProcess.GeneralConfig.TryMonth;
                // The partition counts are written as text and parsed back with Convert.ToInt32
                // when Start runs.
                PartDayInComboBoxEdit.Text = CLS_SATProcess.GeneralConfig.PartDay1.ToString();
                PartDayReComboBoxEdit.Text = CLS_SATProcess.GeneralConfig.PartDay2.ToString();

                //OTROS
                InitialDateEdit.EditValue = DateTime.Today;
                // With both dates left at today, Start searches that single day from midnight
                // through 23:59:59.
                FinalDateEdit.EditValue = DateTime.Today;

                CLS_SATProcess.VerifyComplementsTable(ComplementsComboBoxEdit);
                // Start rejects the value "-1" taken from this combo and turns "0" into an empty
                // complement, meaning no complement filter.
                ComplementsComboBoxEdit.SelectedIndex = 0;

                if (!RetryProcess)
                {
                    if (IsAuto)
                    {
                        // The attempt number, 1 to 3, is passed to the login form as AttemptLogin.
                        int attempt = 0;
                        bool loop = true;

                        while (loop)
                        {
                            attempt = attempt + 1;
                            // The flag starts true and is cleared when the login form reports an
                            // error message, returns no browser, ends on a page other than the
                            // portal start page, or the page lacks the issuer search radio
                            // element. The loop ends only when it stays true. For example, three
                            // attempts that each return an error message reach the throw on
                            // attempt 3.
                            bool hasError = true;

                            var form = new xANC100013();
                            // The login form is shrunk to 5 by 5 pixels before ShowDialog, so it
                            // runs modally while barely visible.
                            form.Size = new System.Drawing.Size(5, 5);
                            form.AttemptLogin = attempt;
                            form.ShowDialog();

                            if (!string.IsNullOrEmpty(form.ErrorMessage))
                            {
                                hasError = false;
                            }
                            else if (form.WebBrowserSAT == null)
                            {
                                hasError = false;
                            }
                            else if (form.WebBrowserSAT != null)
                            {
                                // The URL is compared as an exact string, so the trailing slash
                                // must match.
                                if (form.WebBrowserSAT.Url.ToString() != "https://portalcfdi.facturaelectronica.sat.gob.mx/")
                                {
                                    hasError = false;
                                }
                                else if (form.WebBrowserSAT != null && form.WebBrowserSAT.Document != null && form.WebBrowserSAT.Document.GetElementById("ctl00_MainContent_RdoTipoBusquedaEmisor") == null)
                                {
                                    hasError = false;
                                }
                            }
                            // Disposed only after its ErrorMessage and browser have been read.
                            form.Dispose();

                            // The third failed attempt throws. The outer catch then shows the
                            // message and closes the form.
                            if (!hasError && attempt == 3)
                            {
                                throw (new Exception("No se pudo iniciar sesión en SAT"));
                            }

                            if (hasError)
                            {
                                loop = false;
                            }
                        }
                    }
                    else
                    {
                        // In the manual path, success is judged by the static xANC490010.WebSAT
                        // after the dialog closes. A null value closes this form.
                        var form = new xANC490010();
                        form.ShowDialog();

                        if (xANC490010.WebSAT == null)
                        {
                            Close();
                        }
                    }
                }

                CheckForIllegalCrossThreadCalls = false;
                // The hidden browser is created after login, so the auto-start below has a browser
                // to navigate.
                SatBrowserHide = new WebBrowser();
                // Suppresses script error dialogs from portal pages, because nobody sees this
                // browser.
                SatBrowserHide.ScriptErrorsSuppressed = true;
                // Subscribed once here and removed in the handler's finally block when the search
                // ends, so the import is scheduled only once.
                SatBrowserHide.DocumentCompleted += SATWebBrowser_DocumentCompleted2;

                if (IsAuto)
                {
                    // Start rebuilds CurrentSettings from these controls, so the values taken from
                    // the caller go through the same validation as manual input.
                    InvoicesCheckEdit.Checked = CLS_SATProcess.CurrentSettings.SaveInvoice;
                    ReceivedCheckEdit.Checked = CLS_SATProcess.CurrentSettings.SaveReceived;
                    InitialDateEdit.DateTime = CLS_SATProcess.CurrentSettings.InitialDate;
                    FinalDateEdit.DateTime = CLS_SATProcess.CurrentSettings.FinalDate;

                    // PerformClick raises ItemClick, which runs Start synchronously while Load is
                    // still executing.
                    StartBarButtonItem.PerformClick();
                }
            }
            catch (Exception ex)
            {
                // Any exception from the checks above, including the third failed login, ends here
                // and closes the form.
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                this.Close();
            }
        }

        /// <summary>
        /// The settings and configuration values are written before validation. A rejected start
        /// still replaces CurrentSettings and the GeneralConfig fields but starts no navigation.
        /// </summary>
        private void StartBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            //PARÁMETROS BÁSICOS
            CLS_SATProcess.CurrentSettings = new CLS_SATProcess_Info();
            CLS_SATProcess.CurrentSettings.SaveInvoice = InvoicesCheckEdit.Checked;
            CLS_SATProcess.CurrentSettings.SaveReceived = ReceivedCheckEdit.Checked;
            CLS_SATProcess.CurrentSettings.InitialDate = InitialDateEdit.DateTime;
            // Extends the final date to the last second of that day. A final date at midnight
            // becomes 23:59:59 of the same day.
            CLS_SATProcess.CurrentSettings.FinalDate = FinalDateEdit.DateTime.AddDays(1).AddSeconds(-1);
            CLS_SATProcess.CurrentSettings.StartOn = DateTime.Now;
            CLS_SATProcess.CurrentSettings.EndOn = DateTime.Now;
            CLS_SATProcess.CurrentSettings.Complement = string.Empty;
            CLS_SATProcess.CurrentSettings.ProcessUser = gUsuario.Iniciales;

            // The spin editor holds whole numbers only (IsFloatValue false, mask N00), so the cast
            // drops nothing.
            CLS_SATProcess.GeneralConfig.IntervalDays = (int)DaysSpinEdit.Value; //Rango de días para Emitidos

            //PARÁMETROS AVANZADOS
            CLS_SATProcess.GeneralConfig.TryMonth = TryMounthCheckEdit.Checked;
            // The combo texts are parsed back to integers and written into GeneralConfig, where
            // the static search code reads them.
            CLS_SATProcess.GeneralConfig.PartDay1 = Convert.ToInt32(PartDayInComboBoxEdit.Text);
            CLS_SATProcess.GeneralConfig.PartDay2 = Convert.ToInt32(PartDayReComboBoxEdit.Text);

            // Three import retries are allowed for each of the two CFDI types.
            CLS_SATProcess.CurrentSettings.RetryImport = 3;
            CLS_SATProcess.CurrentSettings.RetryImportReceived = 3;

            if (!InvoicesCheckEdit.Checked && !ReceivedCheckEdit.Checked)
            {
                MessageBox.Show("Seleccione el tipo de comprobante", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            // This check uses the editor values before the end-of-day adjustment, so equal initial
            // and final dates pass.
            if (InitialDateEdit.DateTime > FinalDateEdit.DateTime)
            {
                MessageBox.Show("La fecha inicial no puede ser mayor a la fecha final", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            // The combo lookup returns "-1" when nothing valid is chosen and "0" for the
            // not-applicable entry. Any other value is kept as the complement filter.
            CLS_SATProcess.CurrentSettings.Complement = CLS_SATProcess.GetValueFromCombo(ComplementsComboBoxEdit, ComplementsComboBoxEdit.Text);
            if (CLS_SATProcess.CurrentSettings.Complement == "-1")
            {
                MessageBox.Show("Seleccione el complemento a buscar o seleccione NO APLICA para encontrar todos", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            if (CLS_SATProcess.CurrentSettings.Complement == "0")
            {
                CLS_SATProcess.CurrentSettings.Complement = string.Empty;
            }

            // These three checks run before any search page loads, so they finish before metadata
            // is collected.
            CLS_SATProcess.VerifySATProcessCFDIColumns();
            CLS_SATProcess.VerifySATProcessCANCColumns();
            CLS_SATProcess.VerifyMetadataColumns();

            // Cleared on every start so that values from a previous run do not carry over.
            CLS_SATProcess.Times500Invoices = string.Empty;
            CLS_SATProcess.Times500Received = string.Empty;

            CLS_SATProcess.IsMetadata = true;

            // Inputs are locked and Stop enabled while the search runs. The form re-enables
            // neither, because it closes after the import.
            StartBarButtonItem.Enabled = false;
            StopBarButtonItem.Enabled = true;
            ParamsNavigationPane.Enabled = false;

            // Each checked type is added to CLS_SATProcess.CFDITypeSelected, which GetNextType and
            // CanFindCFDIType later read.
            if (InvoicesCheckEdit.Checked)
                CLS_SATProcess.AddCFDIType(CLS_SATProcess.CFDIType.Invoice);

            if (ReceivedCheckEdit.Checked)
                CLS_SATProcess.AddCFDIType(CLS_SATProcess.CFDIType.Received);

            // The search span in seconds multiplied by the number of selected types. For one day
            // with both types this is 86399 × 2 = 172798.
            var TotalSeconds = ((CLS_SATProcess.CurrentSettings.FinalDate - CLS_SATProcess.CurrentSettings.InitialDate).TotalSeconds * CLS_SATProcess.CFDITypeSelected.Rows.Count);

            // A new progress bar is placed at the position and size of BusqProgressBarControl, and
            // the designer bar is hidden.
            CLS_SATProcess.ProgressMetadata = new ProgressBarControl();
            CLS_SATProcess.ProgressMetadata.Size = new System.Drawing.Size(BusqProgressBarControl.Size.Width, BusqProgressBarControl.Size.Height);
            CLS_SATProcess.ProgressMetadata.Location = new System.Drawing.Point(BusqProgressBarControl.Location.X, BusqProgressBarControl.Location.Y);
            CLS_SATProcess.ProgressMetadata.Properties.ShowTitle = true;
            // The Tag holds "total|0". The EditValueChanged handler splits it on '|' and reads a
            // third field, values[2], so the label text depends on the Tag being rewritten with
            // more fields. Until then the handler's empty catch leaves the labels unchanged.
            CLS_SATProcess.ProgressMetadata.Tag = string.Format("{0}|{1}", TotalSeconds, 0);
            CLS_SATProcess.ProgressMetadata.EditValueChanged += ProgressMetadata_EditValueChanged;

            ProgresoGroupControl.Controls.Add(CLS_SATProcess.ProgressMetadata);
            BusqProgressBarControl.Visible = false;

            // The step and link are set before Navigate because the DocumentCompleted handler
            // decides what to do from them alone.
            CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.GoToSelectCFDIType;
            CLS_SATProcess.CurrentLink = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
            SatBrowserHide.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/");
        }

        /// <summary>
        /// Runs on every page load of the hidden browser, including frames and redirects. A load
        /// with no document is ignored.
        /// </summary>
        private void SATWebBrowser_DocumentCompleted2(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            try
            {
                /* Validamos que el estatus de navegación no sea nulo. */
                if (SatBrowserHide.Document == null) return;

                // Landing on the login pages means the session is gone. The throw turns the run
                // into SearchFailed.
                if (SatBrowserHide.Url.ToString().Contains("https://cfdiau.sat.gob.mx/nidp/lofc.jsp") || SatBrowserHide.Url.ToString().Contains("https://cfdiau.sat.gob.mx/nidp/wsfed/ep?id=SATUPCFDiCon"))
                {
                    throw new Exception("La sesión con el SAT expiró, el SAT no respondió.");
                }

                switch (CLS_SATProcess.CurrentStep)
                {
                    case CLS_SATProcess.SATStep.GoToSelectCFDIType:

                        // On the start page, a type still left to search leads to its query page.
                        // Otherwise the search ends, and the finally block schedules the import.
                        if (CLS_SATProcess.CurrentLink == "https://portalcfdi.facturaelectronica.sat.gob.mx/" && CLS_SATProcess.CanFindCFDIType())
                        {
                            SearchCFDI();
                        }
                        else
                        {
                            CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.SearchFinished;
                        }
                    break;

                    case CLS_SATProcess.SATStep.IntoSelectCFDIType:

                        // The link must match the current type. At most one of the two branches
                        // runs for a page load.
                        if (CLS_SATProcess.CurrentLink == "https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx/" && CLS_SATProcess.CurrentCFDIType == CLS_SATProcess.CFDIType.Invoice)
                        {
                            GetInvoices();
                        }

                        if (CLS_SATProcess.CurrentLink == "https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx/" && CLS_SATProcess.CurrentCFDIType == CLS_SATProcess.CFDIType.Received)
                        {
                            GetReceived();
                        }
                    break;
                }
            }
            catch (Exception ex)
            {
                // The failure text is kept in Comments, and the finally block shows it.
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.SearchFailed;
                CLS_SATProcess.CurrentSettings.Comments = ex.Message;
            }
            finally
            {
                // Both end states remove the handler and then start the timer, so the import runs
                // after this handler returns rather than inside it.
                if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFinished)
                {
                    CLS_SATProcess.CurrentSettings.Comments = string.Empty;

                    if (IsCancelledByUser)
                        CLS_SATProcess.CurrentSettings.Comments = "Proceso detenido por el usuario";

                    SatBrowserHide.DocumentCompleted -= SATWebBrowser_DocumentCompleted2;
                    ExecuteImport();
                }

                if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFailed)
                {
                    MessageBox.Show(string.Format("Error en la conexión.{1}Error: {0}", CLS_SATProcess.CurrentSettings.Comments, "\n"), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    SatBrowserHide.DocumentCompleted -= SATWebBrowser_DocumentCompleted2;
                    ExecuteImport();
                }
            }
        }

        /// <summary>
        /// If SelectByDate returns a message, the method returns without changing the step or link,
        /// so a later load of the same page calls it again.
        /// </summary>
        private void GetInvoices()
        {
            CLS_SATProcess.CurrentCFDIType = CLS_SATProcess.CFDIType.Invoice;
            CLS_SATProcess CFDI = new CLS_SATProcess();

            string Message = CLS_SATProcess.SelectByDate(SatBrowserHide);
            if (!string.IsNullOrEmpty(Message)) return;

            // While ExpiredNumClickSearch is false, the date ranges are rebuilt from the full
            // period. When it is true, the existing ranges are kept, so NextRankInvoice continues
            // from where it stopped.
            if (!CLS_SATProcess.ExpiredNumClickSearch)
            {
                CLS_SATProcess.SetInitialsRanksInvoice(CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate, CLS_SATProcess.CFDIType.Invoice);
            }

            CFDI.NextRankInvoice(SatBrowserHide, SATProgress);

            // Only when the flag is still false is the type marked finished and the browser sent
            // back to the start page to pick the next type. Otherwise no navigation happens here.
            if (!CLS_SATProcess.ExpiredNumClickSearch)
            {
                CLS_SATProcess.SetCFDITypeAsFinished(CLS_SATProcess.CFDIType.Invoice);
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.GoToSelectCFDIType;
                CLS_SATProcess.CurrentLink = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
                SatBrowserHide.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/");
            }
        }

        /// <summary>
        /// Same sequence as GetInvoices, for received CFDIs, using the
        /// ExpiredNumClickSearchReceived flag.
        /// </summary>
        private void GetReceived()
        {
            CLS_SATProcess.CurrentCFDIType = CLS_SATProcess.CFDIType.Received;
            CLS_SATProcess CFDI = new CLS_SATProcess();

            string Message = CLS_SATProcess.SelectByDate(SatBrowserHide);
            if (!string.IsNullOrEmpty(Message)) return;

            if (!CLS_SATProcess.ExpiredNumClickSearchReceived)
            {
                CLS_SATProcess.SetInitialsRanksReceived(CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate, CLS_SATProcess.CFDIType.Received);
            }

            CFDI.NextRankReceived(SatBrowserHide, SATProgress);

            if (!CLS_SATProcess.ExpiredNumClickSearchReceived)
            {
                CLS_SATProcess.SetCFDITypeAsFinished(CLS_SATProcess.CFDIType.Received);
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.GoToSelectCFDIType;
                CLS_SATProcess.CurrentLink = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
                SatBrowserHide.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/");
            }
        }

        private void SearchCFDI()
        {
            // The next unfinished type decides the query page. If the type is neither Invoice nor
            // Received, CurrentLink keeps the start page, and that page is loaded again under
            // IntoSelectCFDIType, where neither branch matches.
            CLS_SATProcess.CurrentCFDIType = CLS_SATProcess.GetNextType();

            if (CLS_SATProcess.CurrentCFDIType == CLS_SATProcess.CFDIType.Invoice)
            {
                CLS_SATProcess.CurrentLink = "https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx/";
            }

            if (CLS_SATProcess.CurrentCFDIType == CLS_SATProcess.CFDIType.Received)
            {
                CLS_SATProcess.CurrentLink = "https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx/";
            }

            CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.IntoSelectCFDIType;
            SatBrowserHide.Navigate(CLS_SATProcess.CurrentLink);
        }

        /// <summary>
        /// The timer interval is 5000 ms, so the import begins about five seconds later on the UI
        /// thread.
        /// </summary>
        private void ExecuteImport()
        {
            ResultTimer.Enabled = true;
            ResultTimer.Start();
        }

        /// <summary>
        /// Saves each metadata row through two calls and returns one result row per metadata row.
        /// Each row is added to the result table before saving, or in the catch if building it
        /// failed. Every row is logged, with "OK" or its error.
        /// </summary>
        public DataTable ImportCFDIs()
        {
            var bitacora = new CLS_Bitacora_BAL() { ConnectionString = CONFIG.CONN_STRING_BOOK };
            var gMaestraSAT = new CLS_gMaestraSAT_BAL();
            var gCompanhanteSAT = new CLS_gComproanteSAT_BAL();
            var SATProc = new CLS_SATProcess();

            // With 3 rows each step adds 33.33, and IncrementProgress rounds the running total to
            // 33, 67 and 100.
            ProgressAmount = 100.0 / ((CLS_SATProcess.dtMetadata.Rows.Count > 0 ? CLS_SATProcess.dtMetadata.Rows.Count : 1d));
            ProgressCounter = (double)0;
            int i = 0;

            CLS_ImportarCFDISAT importarCFDISAT = new CLS_ImportarCFDISAT();

            foreach (DataRow drCFDI in CLS_SATProcess.dtMetadata.Rows)
            {
                // The counter is incremented first, so the label shows 1 to N.
                this.IncrementProgress(++i, drCFDI["UUID"].ToString());
                string errMessage = string.Empty;

                var gMaestraInfo = new CLS_gMaestraInfo();
                // Records whether the row is already in the result table, so the catch adds it
                // only when the failure happened before AddRowToImported.
                bool rowAdded = false;

                try
                {
                    gMaestraInfo = SATProc.GetMaestraFromMetadata(drCFDI);
                    importarCFDISAT.AddRowToImported(gMaestraInfo);
                    rowAdded = true;

                    // The ID returned by the save is used as IdgMaestra in the log entry below.
                    gMaestraInfo.ID = gMaestraSAT.SaveMetadata(gMaestraInfo);

                    var gComprobanteInfo = SATProc.GetComprobanteFromMaestra(gMaestraInfo);
                    gCompanhanteSAT.SaveMetadata(gComprobanteInfo);

                    // Cancelled CFDIs also get their SAT status date updated.
                    if (gMaestraInfo.Cancelado)
                    {
                        gMaestraSAT.ActualizarFechaEstatusSAT(gMaestraInfo);
                    }
                }
                catch (Exception ex)
                {
                    // The error text is cut to 1000 characters, with "..." marking the cut, before
                    // it is logged and stored.
                    errMessage = Funciones.StringLimit(ex.Message, 1000, "...");
                    if (!rowAdded)
                    {
                        // A row that failed before conversion is added with only its UUID, so it
                        // still appears in the results.
                        gMaestraInfo.uuid = drCFDI["UUID"].ToString();
                        importarCFDISAT.AddRowToImported(gMaestraInfo);
                    }
                }
                finally
                {
                    bitacora.Save(new CLS_BitacoraInfo()
                    {
                        IdgMaestra = gMaestraInfo.ID,
                        Origen = gMaestraInfo.Origen,
                        Message = !string.IsNullOrEmpty(errMessage) ? errMessage : "OK",
                        Evento = "Importación",
                        FechaImportacion = DateTime.Now,
                        FechaDeEvento = DateTime.Now,
                        Usuario = gUsuario.Iniciales,
                        FileName = string.Empty,
                        FullFileName = string.Empty,
                        XML = string.Empty,
                        Id = 0
                    });

                    // The success flag is true only when no error message was recorded for the
                    // row.
                    importarCFDISAT.SetResultToImported(gMaestraInfo.uuid, !string.IsNullOrEmpty(errMessage) ? errMessage : "OK", string.IsNullOrEmpty(errMessage));
                }
            }

            return importarCFDISAT.dtImported;
        }

        private void IncrementProgress(int i, string uuid)
        {
            this.ProgressCounter += ProgressAmount;
            int cntr = (int)Math.Round(this.ProgressCounter);

            GralProgressBarControl.EditValue = cntr;
            ImportLabelControl.Text = string.Format("Progreso de Importación {0} de {1} [{2}]", i, CLS_SATProcess.dtMetadata.Rows.Count, uuid);
            // DoEvents repaints the bar during the synchronous loop. It also lets other queued UI
            // events, such as clicks and timer ticks, run in the middle of the import.
            Application.DoEvents();
        }

        private void ShowResult()
        {
        }

        private void ResultTimer_Tick(object sender, EventArgs e)
        {
            // The timer is stopped first because DoEvents inside the import would otherwise let it
            // tick again and start the import a second time.
            ResultTimer.Stop();
            StopBarButtonItem.Enabled = false;
            var dtResult = ImportCFDIs();

            new xANC370010() { dtResult = dtResult, FechaInicial = CLS_SATProcess.CurrentSettings.InitialDate, FechaFinal = CLS_SATProcess.CurrentSettings.FinalDate }.ShowDialog();
            // This close succeeds because the step is SearchFinished or SearchFailed by now.
            Close();
        }

        private void xANC210015_FormClosing(object sender, FormClosingEventArgs e)
        {
            Boolean _bo = false;

            // Closing is allowed only in these four steps. In any other step, including a running
            // search, the close is cancelled after a message.
            if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.Quiet ||
                CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFinished ||
                CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFailed ||
                CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.OnlyRefresh)
            {
                _bo = true;
            }

            if (!_bo)
            {
                MessageBox.Show("No puede detener el proceso en este momento. [En ejecución]", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                e.Cancel = true;
            }
        }

        private void StopBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (MessageBox.Show("¿Realmente desea detener la búsqueda?", "Confirmar", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
            {
                return;
            }

            // Marks every date range as processed and every type as finished without touching the
            // browser. The search ends when the next page loads and the step logic reads these
            // marks.
            CLS_SATProcess.SetAllRanksAsProcessed();
            CLS_SATProcess.SetAllCFDITypeAsFinished();
            StopBarButtonItem.Enabled = false;
            IsCancelledByUser = true;
        }

        private void ProgressMetadata_EditValueChanged(object sender, EventArgs e)
        {
            try
            {
                string[] values = CLS_SATProcess.ProgressMetadata.Tag.ToString().Split(new char[] { '|' });
                // The label shows the third Tag field and the date range currently being searched.
                BusquedaLabelControl.Text = string.Format("Progreso de Búsqueda de {0} ({1} a {2})", values[2].ToString(), CLS_SATProcess.CurrentInitialDate.ToString("dd-MM-yyyy H:mm:ss"), CLS_SATProcess.CurrentFinalDate.ToString("dd-MM-yyyy H:mm:ss"));

                if (CLS_SATProcess.dtMetadata.Rows != null)
                {
                    // The counts filter dtMetadata by the company RFC in the issuer or receiver
                    // column. The RFC is placed inside single quotes in the filter expression.
                    string rEmisor = string.Format("{0}='{1}'", "RFCEmisor", CLS_SATProcess.CompanyInfo.Rfc);
                    string rReceptor = string.Format("{0}='{1}'", "RFCReceptor", CLS_SATProcess.CompanyInfo.Rfc);
                    InvoicesLabelControl.Text = string.Format("Emitidos: {0}", CLS_SATProcess.dtMetadata.Select(rEmisor).Length);
                    ReceivedLabelControl.Text = string.Format("Recibidos: {0}", CLS_SATProcess.dtMetadata.Select(rReceptor).Length);
                    // The total counts every row, so it can exceed issued plus received when rows
                    // match neither RFC column.
                    TotalLabelControl.Text = string.Format("Total: {0}", CLS_SATProcess.dtMetadata.Rows.Count);
                }
            }
            catch { }
        }
    }
}
