/*
 * Searches for documents by UUID on the tax portal with a hidden WebBrowser, driven by a step
 * machine kept in static members of CLS_SATProcess. Load checks the company data and the general
 * configuration, runs a login form and builds the browser. The Start button saves CurrentSettings,
 * registers the process, queues the document types and UUIDs, and opens the portal root. Each
 * DocumentCompleted event then reads CurrentStep and CurrentLink to pick the next page: choose a
 * type, walk its UUIDs, go back to the root, and finally log out. When the search ends or fails,
 * ShowResults starts ResultTimer, which polls for download and import completion, cleans folders,
 * launches the report and closes the form.
 */
using AuditaNET.Classes;

using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using static LORVAVEX.EVRERA.GLOBAL;

using System;
using System.Windows.Forms;

namespace AuditaNET.Forms.SATProcess
{
    public partial class xANC590010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region ATRIBUTOS

        /// <summary>
        /// Set only by the Stop button; when the search reaches SearchFinished, it makes the stored
        /// comment say the process was stopped by the user instead of leaving it empty.
        /// </summary>
        private bool IsCancelledByUser;
        /// <summary>
        /// Created in Load and never placed on the form; every portal navigation here goes through
        /// it, and its DocumentCompleted handler advances the step machine.
        /// </summary>
        public WebBrowser SatBrowserHide;
        /// <summary>
        /// Built either by Start for a new process or by Load in retry mode, docked at the top of
        /// ProgressPanelControl, and refreshed with each UUID as it is processed.
        /// </summary>
        public AuditaNET.Controls.ctrlProgress SATProgress;

        #endregion

        #region PROPIEDADES

        /// <summary>
        /// When true, Load uses the xANC100012 login, copies the UUID properties into the text
        /// boxes and clicks Start itself.
        /// </summary>
        public Boolean IsAuto { get; set; }

        /// <summary>
        /// When true, Load skips creating the process tables, shows only the Reanudar button and
        /// restores the options from CurrentSettings. The timer then does not refresh the portal
        /// between polls and resets the step to Quiet before closing.
        /// </summary>
        public Boolean RetryProcess { get; set; }

        /// <summary>
        /// Comma-separated UUID lists, read only in auto mode, where each is copied into its text
        /// box and a non-empty value checks the matching type. When both lists are equal, including
        /// both null, Load clears Overwrite and KeepFiles instead of restoring them from
        /// CurrentSettings.
        /// </summary>
        public String UUIDEmitidos { get; set; }
        public String UUIDRecibidos { get; set; }

        #endregion

        #region CONSTRUCTORES Y DESTRUCTORES

        public xANC590010()
        {
            InitializeComponent();
        }

        #endregion

        #region EVENTOS

        /// <summary>
        /// Runs the checks in a fixed order: company data first, then the general configuration,
        /// then the login form. Each failed check shows a message and closes the form before the
        /// hidden browser is created.
        /// </summary>
        private void xANC590010_Load(object sender, EventArgs e)
        {
            CLS_SATProcess_BAL bal = new CLS_SATProcess_BAL();
            // Tables are created only for a fresh run; a retry works on the rows the earlier run
            // left in them.
            if (!RetryProcess)
                bal.CreateTablesSATProcess();

            FormNameBarStaticItem.Caption = Name;
            // Quiet is one of the steps that FormClosing accepts, so the Close calls on the
            // failure paths below are not cancelled.
            CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.Quiet;

            // se obtiene el rfc de la empresa configurada
            CLS_CompaniaBAL balComp = new CLS_CompaniaBAL();
            CLS_CompaniaInfo infoComp = balComp.GetCompaniaInfo();
            if (infoComp == null)
            {
                MessageBox.Show("Falta configurar datos de la Empresa", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                Close();
                return;
            }

            // se obtiene la configuración general para saber si la contraseña esta guardada y no pedirla
            CLS_GeneralConfig_BAL balGeneral = new CLS_GeneralConfig_BAL();
            CLS_SATProcess.GeneralConfig = balGeneral.GetGeneralConfigInfo();

            // The configuration counts as valid only if it exists, has an Id above zero and has a
            // non-empty SAT password; any other case closes the form.
            Boolean configuracionValida = true;
            if (CLS_SATProcess.GeneralConfig == null)
                configuracionValida = false;
            else if (CLS_SATProcess.GeneralConfig.Id <= 0)
                configuracionValida = false;
            else if (String.IsNullOrEmpty(CLS_SATProcess.GeneralConfig.ContrasenaSAT))
                configuracionValida = false;
            if (!configuracionValida)
            {
                MessageBox.Show("Falta guardar la configuración general", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                Close();
                return;
            }

            // The designer text holds {0} and {1} placeholders, which are replaced here with the
            // RFC and the company name.
            CompanyLabelControl.Text = String.Format(CompanyLabelControl.Text, infoComp.Rfc, infoComp.RazonSocial);

            // Defaults for automatic catalog import come from the general configuration; retry
            // mode overwrites them further down with the values of the stored process.
            ClientsCheckEdit.Checked = CLS_SATProcess.GeneralConfig.AutoImmportClient;
            SuppliersCheckEdit.Checked = CLS_SATProcess.GeneralConfig.AutoImmportSupplier;
            EmployeesCheckEdit.Checked = CLS_SATProcess.GeneralConfig.AutoImmportTrabajador;
            ProductsCheckEdit.Checked = CLS_SATProcess.GeneralConfig.AutoImmportProduct;
            ProSupCheckEdit.Checked = CLS_SATProcess.GeneralConfig.AutoImportSupplierProduct;
            ProEmpCheckEdit.Checked = CLS_SATProcess.GeneralConfig.AutoImportTrabajadorProduct;

            // Both UUID boxes start disabled and are enabled only through the CheckedChanged
            // handlers of the two type boxes, so a box is editable only while its type is checked.
            UUIDEmitidostextEdit.Enabled = false;
            UUIDRecibidostextEdit.Enabled = false;

            // Auto mode uses its own login form, and the portal browser it exposes decides whether
            // to carry on. Without a browser the form closes and Load stops there.
            if (IsAuto)
            {
                xANC100012 f = new xANC100012();
                f.ShowDialog();
                if (!String.IsNullOrEmpty(f.ErrorMessage))
                    MessageBox.Show(f.ErrorMessage);
                f.Dispose();
                // en el login se puede llamar al close porque lo llamo desde este mismo form
                if (f.WebBrowserSAT == null)
                {
                    Close();
                    return;
                }
            }
            else
            {
                // In manual mode, success of the login is judged by the static WebSAT of
                // xANC490010, not by anything the dialog returns.
                xANC490010 wf = new xANC490010();
                wf.ShowDialog();
                if (xANC490010.WebSAT == null)
                    Close();
            }

            // Turns off the WinForms check that throws when a control is touched from a thread
            // other than the one that created it.
            System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = false;
            // Script errors are suppressed so portal script failures do not raise dialogs. The
            // handler is attached before Start can call Navigate, so the first page load is
            // already caught by the step machine.
            SatBrowserHide = new WebBrowser();
            SatBrowserHide.ScriptErrorsSuppressed = true;
            SatBrowserHide.DocumentCompleted += SATWebBrowser_DocumentCompleted2;
            if (IsAuto)
            {
                if (UUIDEmitidos == UUIDRecibidos)
                {
                    OverwriteCheckEdit.Checked = false;
                    KeepFilescheckEdit.Checked = false;
                }
                else
                {
                    OverwriteCheckEdit.Checked = CLS_SATProcess.CurrentSettings.Overwrite;
                    KeepFilescheckEdit.Checked = CLS_SATProcess.CurrentSettings.KeepFiles;
                }

                // The type boxes follow which lists are non-empty; if both are empty, the Start
                // handler shows its message and returns without starting a process.
                InvoicesCheckEdit.Checked = !String.IsNullOrEmpty(UUIDEmitidos);
                ReceivedCheckEdit.Checked = !String.IsNullOrEmpty(UUIDRecibidos);

                UUIDEmitidostextEdit.Text = UUIDEmitidos;
                UUIDRecibidostextEdit.Text = UUIDRecibidos;

                // Runs the Start handler synchronously inside Load, which is why this must stay
                // after SatBrowserHide is created: Start navigates it at its end.
                StartBarButtonItem.PerformClick();
            }


            // In retry mode the options shown are those of the stored process and cannot be
            // edited, because the navigation pane is disabled below.
            if (RetryProcess)
            {
                StartBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                StopBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                RetryBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always;

                OverwriteCheckEdit.Checked = CLS_SATProcess.CurrentSettings.Overwrite;
                KeepFilescheckEdit.Checked = CLS_SATProcess.CurrentSettings.KeepFiles;
                ClientsCheckEdit.Checked = CLS_SATProcess.CurrentSettings.ImportClients;
                SuppliersCheckEdit.Checked = CLS_SATProcess.CurrentSettings.ImportSuppliers;
                EmployeesCheckEdit.Checked = CLS_SATProcess.CurrentSettings.ImportEmployes;
                ProductsCheckEdit.Checked = CLS_SATProcess.CurrentSettings.ImportProducts;
                ProSupCheckEdit.Checked = CLS_SATProcess.CurrentSettings.ImportSuplierProduct;
                ProEmpCheckEdit.Checked = CLS_SATProcess.CurrentSettings.ImportEmployesProduct;

                ParamsNavigationPane.Enabled = false;

                // None is not a step FormClosing accepts, and DocumentCompleted has no case for
                // it, so the form stays open and the browser idle until the step changes.
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.None;
                SATProgress = new AuditaNET.Controls.ctrlProgress(CLS_SATProcess.CurrentSettings.Id, CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate);
                SATProgress.Dock = DockStyle.Top;
                ProgressPanelControl.Controls.Add(SATProgress);
                SATProgress.HideWaitPanel();
                // The progress control is refreshed once for each type the stored process saved,
                // passing 0 for invoices and 1 for received documents.
                if (CLS_SATProcess.CurrentSettings.SaveInvoice)
                    SATProgress.Refresh(CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate, 0);
                if (CLS_SATProcess.CurrentSettings.SaveReceived)
                    SATProgress.Refresh(CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate, 1);
            }
        }

        /// <summary>
        /// Builds CurrentSettings for today only. InitialDate is midnight and FinalDate is the next
        /// midnight minus one second, so 00:00:00 to 23:59:59 of the same day.
        /// </summary>
        private void StartBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            CLS_SATProcess.CurrentSettings = new CLS_SATProcess_Info
            {
                SaveInvoice = InvoicesCheckEdit.Checked,
                SaveReceived = ReceivedCheckEdit.Checked,
                InitialDate = DateTime.Today,
                FinalDate = DateTime.Today.AddDays(1).AddSeconds(-1),
                StartOn = DateTime.Now,
                EndOn = DateTime.Now,
                Complement = String.Empty,
                ProcessUser = gUsuario.Iniciales,
                Overwrite = OverwriteCheckEdit.Checked,
                KeepFiles = KeepFilescheckEdit.Checked,
                ImportClients = ClientsCheckEdit.Checked,
                ImportSuppliers = SuppliersCheckEdit.Checked,
                ImportEmployes = EmployeesCheckEdit.Checked,
                ImportProducts = ProductsCheckEdit.Checked,
                ImportSuplierProduct = ProSupCheckEdit.Checked,
                ImportEmployesProduct = ProEmpCheckEdit.Checked,
            };

            // The check runs after CurrentSettings has already been replaced, so an early return
            // here still leaves the new, unregistered settings in the shared state.
            if (!(InvoicesCheckEdit.Checked || ReceivedCheckEdit.Checked))
            {
                MessageBox.Show("Seleccione el tipo de comprobante", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            if (CLS_SATProcess.CurrentSettings.Complement == "0")
                CLS_SATProcess.CurrentSettings.Complement = string.Empty;

            // An Id of 0 from InsertProcess means the process was not registered; the handler
            // returns before any button, queue or progress control is touched.
            CLS_SATProcess.CurrentSettings.Id = CLS_SATProcess_DAL.InsertProcess(CLS_SATProcess.CurrentSettings);
            if (CLS_SATProcess.CurrentSettings.Id == 0)
            {
                MessageBox.Show("El proceso no puede inciar.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            CLS_ResultSATProcess_BAL.SaveFomSATProcess(CLS_SATProcess.CurrentSettings);


            //CFDI columns
            CLS_SATProcess.VerifySATProcessCFDIColumns();

            //CANC columns
            CLS_SATProcess.VerifySATProcessCANCColumns();

            //uuids columns
            CLS_SATProcess.VerifyUUIDsColumns();




            // These lists are filled during the search and read by ResultTimer_Tick, which reports
            // them only when they are non-empty, so each run starts them empty.
            CLS_SATProcess.Times500Invoices = string.Empty;
            CLS_SATProcess.Times500Received = string.Empty;

            // From here until ShowResults, Start is disabled and Stop is enabled, so only one
            // search runs in this form and the user can cut it short.
            StartBarButtonItem.Enabled = false;
            StopBarButtonItem.Enabled = true;

            ParamsNavigationPane.Enabled = false;
            // Types are queued here and taken one by one by SearchCFDI through GetNextType, so the
            // order of these two calls decides which type is searched first.
            if (InvoicesCheckEdit.Checked)
                CLS_SATProcess.AddCFDIType(CLS_SATProcess.CFDIType.Invoice);
            if (ReceivedCheckEdit.Checked)
                CLS_SATProcess.AddCFDIType(CLS_SATProcess.CFDIType.Received);

            // Items are trimmed, and only 36-character ones are queued, which is the length of a
            // hyphenated UUID. Items that are empty after a trailing comma are silently
            // skipped.
            foreach (String uuid in UUIDEmitidostextEdit.Text.Split(','))
                if (uuid.Trim().Length == 36)
                    CLS_SATProcess.AddUUID(uuid.Trim(), CLS_SATProcess.CFDIType.Invoice);

            foreach (String uuid in UUIDRecibidostextEdit.Text.Split(','))
                if (uuid.Trim().Length == 36)
                    CLS_SATProcess.AddUUID(uuid.Trim(), CLS_SATProcess.CFDIType.Received);

            // SearchByRFC receives the number of queued UUID rows, counted after both lists have
            // been added.
            SATProgress = new AuditaNET.Controls.ctrlProgress(CLS_SATProcess.CurrentSettings.Id, CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate);
            SATProgress.Dock = DockStyle.Top;
            SATProgress.SearchByRFC = CLS_SATProcess.UUIDs.Rows.Count;
            ProgressPanelControl.Controls.Add(SATProgress);
            // The step and CurrentLink must both be set before Navigate. The first
            // DocumentCompleted enters the GoToSelectCFDIType case, which searches only when
            // CurrentLink equals the portal root.
            CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.GoToSelectCFDIType;


            CLS_SATProcess.CurrentLink = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
            SatBrowserHide.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/");
        }

        /// <summary>
        /// Handles every finished page load of the hidden browser. The usual path is
        /// GoToSelectCFDIType, then SearchCFDI sets IntoSelectCFDIType, GetInvoices or GetReceived
        /// walk the UUIDs, and the handler returns to GoToSelectCFDIType. Once no type is left,
        /// CloseSessionSAT sets Logout, and the logout page ends in SearchFinished. Any exception
        /// turns into SearchFailed.
        /// </summary>
        private void SATWebBrowser_DocumentCompleted2(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            try
            {
                if (SatBrowserHide.Document == null)
                    return;
                // Landing on a login page in any step other than Logout means the session was
                // lost. The throw is caught below and turned into SearchFailed with this message.
                if (SatBrowserHide.Url.ToString().Contains("https://cfdiau.sat.gob.mx/nidp/lofc.jsp") || SatBrowserHide.Url.ToString().Contains("https://cfdiau.sat.gob.mx/nidp/wsfed/ep?id=SATUPCFDiCon"))
                    if (CLS_SATProcess.CurrentStep != CLS_SATProcess.SATStep.Logout)
                        throw new Exception("La sesión con el SAT expiró, el SAT no respondió.");

                switch (CLS_SATProcess.CurrentStep)
                {
                    case CLS_SATProcess.SATStep.GoToSelectCFDIType:
                        // The branch tests the expected CurrentLink kept in shared state, not the
                        // page the browser actually loaded.
                        if (CLS_SATProcess.CurrentLink == @"https://portalcfdi.facturaelectronica.sat.gob.mx/" && CLS_SATProcess.CanFindCFDIType())
                            SearchCFDI();
                        else
                            CloseSessionSAT();
                        break;

                    case CLS_SATProcess.SATStep.IntoSelectCFDIType:
                        // Both checks are evaluated; a UUID walk starts only when the expected
                        // page and CurrentCFDIType agree.
                        if (CLS_SATProcess.CurrentLink == @"https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx/")
                            if (CLS_SATProcess.CurrentCFDIType == CLS_SATProcess.CFDIType.Invoice)
                                GetInvoices();

                        if (CLS_SATProcess.CurrentLink == @"https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx/")
                            if (CLS_SATProcess.CurrentCFDIType == CLS_SATProcess.CFDIType.Received)
                                GetReceived();
                        break;

                    case CLS_SATProcess.SATStep.Logout:
                        // The search ends only when CurrentLink holds the value CloseSessionSAT
                        // set, which is what the logout navigation is expected to reach.
                        if (CLS_SATProcess.CurrentLink == @"https://cfdiau.sat.gob.mx/nidp/lofc.jsp")
                            CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.SearchFinished;
                        break;
                }
                // Returning from the try block still runs the finally block, so every page load
                // gets the end-state checks.
                return;
            }
            catch (Exception eX)
            {
                // The exception text becomes the process comment, which the finally block shows
                // and ShowResults stores.
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.SearchFailed;
                CLS_SATProcess.CurrentSettings.Comments = eX.Message;
            }
            finally
            {
                // In both end states the handler detaches itself before ShowResults, so later page
                // loads no longer run this method and the results are recorded once.
                if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFinished)
                {
                    CLS_SATProcess.CurrentSettings.Comments = string.Empty;
                    // Comments is cleared first, so a finished search stores either nothing or the
                    // stop message.
                    if (IsCancelledByUser)
                        CLS_SATProcess.CurrentSettings.Comments = "Proceso detenido por el usuario";
                    SatBrowserHide.DocumentCompleted -= SATWebBrowser_DocumentCompleted2;
                    ShowResults();
                }
                if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFailed)
                {
                    // Argument {1} is a line break, which places the error text on a second line
                    // under the notice.
                    MessageBox.Show(String.Format("Error durante la búsqueda, el proceso se detendrá después de descargar e importar los encontrados.{1}Error: {0}", CLS_SATProcess.CurrentSettings.Comments, "\n"), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    SatBrowserHide.DocumentCompleted -= SATWebBrowser_DocumentCompleted2;
                    ShowResults();
                }
                // OnlyRefresh is set by ResultTimer_Tick while it waits; when the portal root
                // loads, its cookie is stored against the process Id.
                if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.OnlyRefresh)
                {
                    if (SatBrowserHide.Document.Url.ToString() == "https://portalcfdi.facturaelectronica.sat.gob.mx/")
                    {
                        var Cookie = XMLSATHandler.getCookie(SatBrowserHide.Document.Url.ToString());
                        CLS_SATProcess_DAL.SetCookieToProcces(CLS_SATProcess.CurrentSettings.Id, Cookie);
                    }
                }
            }
        }

        /// <summary>
        /// Closing is allowed only while idle (Quiet), after the search ended or failed, or during
        /// OnlyRefresh. Any other step cancels the close with a message.
        /// </summary>
        private void xANC210015_FormClosing(object sender, FormClosingEventArgs e)
        {
            Boolean puedeCerrar = false;
            if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.Quiet ||
                CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFinished ||
                CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFailed ||
                CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.OnlyRefresh)
                puedeCerrar = true;
            if (!puedeCerrar)
            {
                MessageBox.Show("No puede detener el proceso en este momento. [En ejecución]", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                e.Cancel = true;
            }
        }

        /// <summary>
        /// Fires every 5000 ms once ShowResults starts it. Each of the three stages counts as done
        /// when the data layer reports it finished or when its in-memory running flag is false.
        /// </summary>
        private void ResultTimer_Tick(object sender, EventArgs e)
        {
            Boolean _DownFinish = false;
            Boolean _ImportFinish = false;
            Boolean _ImportReceivedFinish = false;

            if (CLS_SATProcess_DAL.IsDownloadFinished(CLS_SATProcess.CurrentSettings.Id) || !CLS_SATProcess.DownloadRunning)
                _DownFinish = true;
            if (CLS_SATProcess_DAL.IsImportFinished(CLS_SATProcess.CurrentSettings.Id) || !CLS_SATProcess.ImportRunning)
                _ImportFinish = true;
            if (CLS_SATProcess_DAL.IsImportReceivedFinished(CLS_SATProcess.CurrentSettings.Id) || !CLS_SATProcess.ImportReceivedRunning)
                _ImportReceivedFinish = true;

            // The non-short-circuit & evaluates every flag; the form is finished only when all
            // three stages are done.
            if (_DownFinish & _ImportFinish & _ImportReceivedFinish)
            {
                StartBarButtonItem.Enabled = true;
                CLS_SATProcess_DAL.SetEndTimeToProcces(CLS_SATProcess.CurrentSettings.Id, DateTime.Now);

                String str = String.Empty;
                // Substring with Length - 1 drops the final character of each accumulated list
                // before it goes into the message.
                if (!String.IsNullOrEmpty(CLS_SATProcess.Times500Invoices))
                    str += "Mas de 500 comprobantes emitidos en " + CLS_SATProcess.Times500Invoices.Substring(0, CLS_SATProcess.Times500Invoices.Length - 1) + ". No se pueden importar.";
                if (!String.IsNullOrEmpty(CLS_SATProcess.Times500Received))
                    str += " Mas de 500 comprobantes recibidos en " + CLS_SATProcess.Times500Received.Substring(0, CLS_SATProcess.Times500Received.Length - 1) + ". No se pueden importar.";

                // The count warning is stored only when the process has no comment yet, so a stop
                // or failure message is not joined by it.
                if (!String.IsNullOrEmpty(str))
                    if (String.IsNullOrEmpty(CLS_SATProcess.CurrentSettings.Comments))
                        CLS_SATProcess_DAL.AddMssgToProcess(CLS_SATProcess.CurrentSettings.Id, str);

                if (!CLS_SATProcess.CurrentSettings.KeepFiles)
                {
                    try
                    {
                        // Each folder is the configured root plus the process Id, so process 42
                        // uses a subfolder named 42 under each root. Any error in this cleanup is
                        // swallowed, so the report and the close still run.
                        var folderEmitidas = System.IO.Path.Combine(System.IO.Path.GetFullPath(CLS_SATProcess.GeneralConfig.FolderFacturasEmitidas), CLS_SATProcess.CurrentSettings.Id.ToString());
                        var folderRecibidas = System.IO.Path.Combine(System.IO.Path.GetFullPath(CLS_SATProcess.GeneralConfig.FolderFacturasRecibidas), CLS_SATProcess.CurrentSettings.Id.ToString());
                        // The per-process folders are kept while the process can still be retried,
                        // because a retry reads the downloaded files from them.
                        if (!CLS_SATProcess_DAL.CanRetryProcess(CLS_SATProcess.CurrentSettings.Id)) {
                            if (System.IO.Directory.Exists(folderEmitidas))
                                System.IO.Directory.Delete(folderEmitidas, true);

                            if (System.IO.Directory.Exists(folderRecibidas))
                                System.IO.Directory.Delete(folderRecibidas, true);
                        }

                    }
                    catch (Exception) { }
                }

                //envio a report
                CLS_SATProcess.LaunchReport();

                // The timer stops before Close so no further tick runs. In retry mode the step is
                // set to Quiet so FormClosing accepts the close; otherwise the step is already one
                // it accepts.
                ResultTimer.Stop();
                if (RetryProcess)
                    CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.Quiet;
                Close();
            }
            else
            {
                // While waiting, a fresh run reloads the portal root under OnlyRefresh on every
                // tick; retry mode just waits for the next tick.
                if (!RetryProcess)
                {
                    CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.OnlyRefresh;
                    SatBrowserHide.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/");
                }
            }
        }

        /// <summary>
        /// After confirmation, marks all RFCs, ranges and types as processed, so the UUID walks and
        /// SearchCFDI find nothing more and the step machine moves toward logout. Downloads and
        /// imports of what was already found carry on.
        /// </summary>
        private void StopBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (MessageBox.Show("Al detener el proceso, se cancelará la búsqueda, sin embargo la descarga e importación continuará con los comprobantes encontrados hasta el momento.\n¿Realmente desea detenerlo?", "Confirmar", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
                return;
            CLS_SATProcess.SetAllRFCsAsProcessed();
            CLS_SATProcess.SetAllRanksAsProcessed();
            CLS_SATProcess.SetAllCFDITypeAsFinished();

            // Disabling the button keeps the marking and the flag from being applied twice; it is
            // re-enabled only by a new form.
            StopBarButtonItem.Enabled = false;

            IsCancelledByUser = true;
        }

        #endregion

        #region METODOS

        #region METODOS DEL PROCESO

        #region METODOS DE INVOICES

        /// <summary>
        /// Works through the UUID queue for invoices, one recursive call per UUID, all inside one
        /// DocumentCompleted call. Each UUID is fetched with NextUUIDInvoice and then marked
        /// processed. With the queue empty and ExpiredNumClickSearch false, the type is marked
        /// finished and the portal root is reloaded, so the next page load picks another type or
        /// logs out.
        /// </summary>
        private void GetInvoices()
        {
            CLS_SATProcess.CurrentCFDIType = CLS_SATProcess.CFDIType.Invoice;
            var file = new CLS_SATProcess();
            if (CLS_SATProcess.CanGetNextUUID())
            {
                CLS_SATProcess.CurrentUUID = CLS_SATProcess.GetNextUUID();
                SATProgress.Refresh(CLS_SATProcess.CurrentUUID, (int)CLS_SATProcess.CurrentCFDIType);
                file.NextUUIDInvoice(SatBrowserHide, SATProgress);
                CLS_SATProcess.SetUUIDAsProcessed(CLS_SATProcess.CurrentUUID);
                GetInvoices();
            }
            else
            {
                // con esta validacion el proceso puede reintentarse desde un rango, si el total de comprobantes encontrados
                // superó los 500 el proceso se finalizará.
                if (!CLS_SATProcess.ExpiredNumClickSearch)
                {
                    CLS_SATProcess.SetCFDITypeAsFinished(CLS_SATProcess.CFDIType.Invoice);
                    CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.GoToSelectCFDIType;
                    CLS_SATProcess.CurrentLink = @"https://portalcfdi.facturaelectronica.sat.gob.mx/";
                    SatBrowserHide.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/");
                }
            }
        }

        #endregion

        #region METODOS DE RECEIVED

        /// <summary>
        /// Same walk for received documents through NextUUIDReceived. Finishing also returns to the
        /// portal root under GoToSelectCFDIType, so the shared step machine continues the same way
        /// after either type.
        /// </summary>
        private void GetReceived()
        {
            CLS_SATProcess.CurrentCFDIType = CLS_SATProcess.CFDIType.Received;
            var file = new CLS_SATProcess();
            if (CLS_SATProcess.CanGetNextUUID())
            {
                CLS_SATProcess.CurrentUUID = CLS_SATProcess.GetNextUUID();
                SATProgress.Refresh(CLS_SATProcess.CurrentUUID, (int)CLS_SATProcess.CurrentCFDIType);
                file.NextUUIDReceived(SatBrowserHide, SATProgress);
                CLS_SATProcess.SetUUIDAsProcessed(CLS_SATProcess.CurrentUUID);
                GetReceived();
            }
            else
            {
                // con esta validacion el proceso puede reintentarse desde un rango, si el total de comprobantes encontrados
                // superó los 500 el proceso se finalizará.
                if (!CLS_SATProcess.ExpiredNumClickSearch)
                {
                    CLS_SATProcess.SetCFDITypeAsFinished(CLS_SATProcess.CFDIType.Received);
                    CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.GoToSelectCFDIType;
                    CLS_SATProcess.CurrentLink = @"https://portalcfdi.facturaelectronica.sat.gob.mx/";
                    SatBrowserHide.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/");
                }
            }
        }

        #endregion

        #region SEARCH & END
        
        /// <summary>
        /// Takes the next queued type and sets the expected page for it. IntoSelectCFDIType must be
        /// set before Navigate, so the next load runs the UUID walk that matches CurrentCFDIType.
        /// </summary>
        private void SearchCFDI()
        {
            CLS_SATProcess.CurrentCFDIType = CLS_SATProcess.GetNextType();
            if (CLS_SATProcess.CurrentCFDIType == CLS_SATProcess.CFDIType.Invoice)
                CLS_SATProcess.CurrentLink = @"https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx/";
            if (CLS_SATProcess.CurrentCFDIType == CLS_SATProcess.CFDIType.Received)
                CLS_SATProcess.CurrentLink = @"https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx/";
            CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.IntoSelectCFDIType;
            SatBrowserHide.Navigate(CLS_SATProcess.CurrentLink);
        }

        /// <summary>
        /// Records the end of the search with the current comment, updates the totals, and starts
        /// the polling timer; its first tick comes one interval later.
        /// </summary>
        private void ShowResults()
        {
            CLS_SATProcess_DAL.SetFinishSearchToProcces(CLS_SATProcess.CurrentSettings.Id, CLS_SATProcess.CurrentSettings.Comments);
            CLS_ResultSATProcess_BAL.UpdateAmounts(CLS_SATProcess.CurrentSettings.Id);
            ResultTimer.Enabled = true;
            ResultTimer.Start();
        }

        /// <summary>
        /// Sets the Logout step and the expected login-page link before navigating to the logout
        /// page. The login page that follows is then read as the normal end, not as an expired
        /// session.
        /// </summary>
        private void CloseSessionSAT()
        {
            CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.Logout;
            CLS_SATProcess.CurrentLink = @"https://cfdiau.sat.gob.mx/nidp/lofc.jsp";
            SatBrowserHide.Navigate(@"https://portalcfdi.facturaelectronica.sat.gob.mx/" + "/logout.aspx?salir=y");
        }
        
        #endregion

        #endregion
       
        #endregion

        /// <summary>
        /// Ties each UUID box to its type box, so a list can be typed only while its type is
        /// selected.
        /// </summary>
        private void InvoicesCheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            UUIDEmitidostextEdit.Enabled = InvoicesCheckEdit.Checked;
        }

        private void ReceivedCheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            UUIDRecibidostextEdit.Enabled = ReceivedCheckEdit.Checked;
        }
    }
}
