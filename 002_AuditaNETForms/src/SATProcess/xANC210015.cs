/*
 * Drives the download of tax receipts from the SAT web portal through a hidden WebBrowser, one
 * page load at a time. Load checks company and general configuration, logs in (interactively, by
 * up to three silent attempts, or not at all on a retry) and fills the controls. The Start button
 * saves a process record and navigates to the portal home page. From there
 * SATWebBrowser_DocumentCompleted2 acts as a state machine keyed on the shared
 * CLS_SATProcess.CurrentStep and CurrentLink. ShowResults then starts ResultTimer, which polls the
 * download and import stages every five seconds and closes the form once all of them have
 * finished.
 */
using AuditaNET.Classes;
using AuditaNET.Controls;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using LORVAVEX.MINETRA.WinForms;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace AuditaNET.Forms.SATProcess
{
    /// <summary>
    /// Ribbon form whose state lives mostly in CLS_SATProcess static members (CurrentSettings,
    /// GeneralConfig, CurrentStep, CurrentLink), so every handler here reads and writes that shared
    /// state, not fields of its own.
    /// </summary>
    public class xANC210015 : eBookGeneralRibbonForm
    {
        #region Propiedades
        /// <summary>
        /// Set by the caller before the form loads; when true, Load logs in without user input,
        /// copies CurrentSettings into the controls and presses Start itself.
        /// </summary>
        public bool IsAuto { get; set; }
        /// <summary>
        /// Set by the caller before the form loads; when true, Load skips table creation and login,
        /// shows only the Retry button and rebuilds progress from the stored CurrentSettings.
        /// </summary>
        public bool RetryProcess { get; set; }
        /// <summary>
        /// Set only by the Stop button; read when the search reaches SearchFinished to record the
        /// user-stop note in place of an empty comment.
        /// </summary>
        bool IsCancelledByUser;
        /// <summary>
        /// Hidden browser that performs every portal navigation; created in Load and disposed in
        /// Dispose because it is not part of the designer's components container.
        /// </summary>
        public WebBrowser SatBrowserHide;
        /// <summary>
        /// Progress control for the current process Id and date range; replaced each time Start or
        /// Retry runs and passed to the range-walking calls in GetInvoices and GetReceived.
        /// </summary>
        public ctrlProgress SATProgress;
        #endregion
        #region Constructor
        public xANC210015()
        {
            InitializeComponent();
        }
        #endregion

        #region Load
        /// <summary>
        /// Validates setup, performs the login that matches the run mode and prepares the hidden
        /// browser. Any exception thrown here, including the failed auto-login, is shown in a
        /// message box and the form is closed.
        /// </summary>
        private void xANC210015_Load(object sender, EventArgs e)
        {
            try
            {
                CLS_SATProcess_BAL BLL_RESTART = new CLS_SATProcess_BAL();

                // Process tables are created only for a fresh run; a retry keeps working on the
                // tables the earlier run already filled.
                if (RetryProcess == false)
                {
                    BLL_RESTART.CreateTablesSATProcess();
                }



                FormNameBarStaticItem.Caption = Name;
                // Quiet is one of the steps FormClosing allows, so the Close calls on the
                // validation failures below are not blocked.
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.Quiet;

                CLS_CompaniaInfo Compania;
                CLS_CompaniaBAL Compania_BAL = new CLS_CompaniaBAL();
                Compania = Compania_BAL.GetCompaniaInfo();
                // A missing company record stops the form before any portal work, because the
                // label and process need its Rfc and RazonSocial.
                bool Valido = true;
                if (Compania == null) { Valido = false; }
                if (Valido == false)
                {
                    MessageBox.Show("Falta configurar datos de la Empresa", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    Close();
                    return;
                }

                CLS_GeneralConfig_BAL GeneralConfig_BAL = new CLS_GeneralConfig_BAL();
                CLS_SATProcess.GeneralConfig = GeneralConfig_BAL.GetGeneralConfigInfo();

                // The configuration counts as saved only when it exists, has a positive Id and
                // holds a SAT password; any one missing closes the form.
                Valido = true;

                if (CLS_SATProcess.GeneralConfig == null)
                {
                    Valido = false;
                }

                else if (CLS_SATProcess.GeneralConfig.Id <= 0)
                {
                    Valido = false;
                }

                else if (string.IsNullOrEmpty(CLS_SATProcess.GeneralConfig.ContrasenaSAT))
                {
                    Valido = false;
                }


                if (Valido == false)
                {
                    MessageBox.Show("Falta guardar la configuración general", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    Close();
                    return;
                }


                // The designer text holds the placeholders {0} and {1}, which receive the company
                // Rfc and RazonSocial; after this the text no longer contains them.
                CompanyLabelControl.Text = string.Format(CompanyLabelControl.Text, Compania.Rfc, Compania.RazonSocial);

                // Import options and the advanced search options start from the saved
                // configuration; an automatic run keeps these import values, and only a retry
                // overrides them from CurrentSettings.
                ClientsCheckEdit.Checked = CLS_SATProcess.GeneralConfig.AutoImmportClient;
                SuppliersCheckEdit.Checked = CLS_SATProcess.GeneralConfig.AutoImmportSupplier;
                EmployeesCheckEdit.Checked = CLS_SATProcess.GeneralConfig.AutoImmportTrabajador;
                ProductsCheckEdit.Checked = CLS_SATProcess.GeneralConfig.AutoImmportProduct;
                ProSupCheckEdit.Checked = CLS_SATProcess.GeneralConfig.AutoImportSupplierProduct;
                ProEmpCheckEdit.Checked = CLS_SATProcess.GeneralConfig.AutoImportTrabajadorProduct;

                DaysSpinEdit.Value = CLS_SATProcess.GeneralConfig.IntervalDays;
                TryMounthCheckEdit.Checked = CLS_SATProcess.GeneralConfig.TryMonth;
                PartDayInComboBoxEdit.Text = CLS_SATProcess.GeneralConfig.PartDay1.ToString();
                PartDayReComboBoxEdit.Text = CLS_SATProcess.GeneralConfig.PartDay2.ToString();

                InitialDateEdit.EditValue = DateTime.Today;
                FinalDateEdit.EditValue = DateTime.Today;
                // Fills the complement combo, after which the first entry is selected as the
                // default.
                CLS_SATProcess.VerifyComplementsTable(ComplementsComboBoxEdit);
                ComplementsComboBoxEdit.SelectedIndex = 0;

                if (RetryProcess == false)
                {
                    // Interactive login: the login dialog leaves its browser in the static
                    // xANC490010.WebSAT, and a null value there means the user did not log in, so
                    // the form closes.
                    if (IsAuto == false)
                    {
                        xANC490010 LoginForm = new xANC490010();
                        LoginForm.ShowDialog();
                        if (xANC490010.WebSAT == null)
                        {
                            this.Close();
                        }
                    }
                    else
                    {
                        // Silent login loop: each pass shows a 5x5 login form with the attempt
                        // number. A pass succeeds only with no error message, a non-null browser,
                        // the portal home URL and, when a document is loaded, the search panel
                        // element present. Three failures in a row (passes 1, 2, 3) throw, which
                        // the catch below turns into a message and Close.
                        int Attempt = 0;
                        bool TryLogin = true;
                        while (TryLogin)
                        {
                            Attempt++;
                            bool LoggedIn = true;
                            xANC100013 LoginForm = new xANC100013();
                            LoginForm.Size = new System.Drawing.Size(5, 5);
                            LoginForm.AttemptLogin = Attempt;
                            LoginForm.ShowDialog();
                            if (!string.IsNullOrEmpty(LoginForm.ErrorMessage))
                            {
                                LoggedIn = false;
                            }
                            else if (LoginForm.WebBrowserSAT == null)
                            {
                                LoggedIn = false;
                            }
                            else if (LoginForm.WebBrowserSAT.Url.ToString() != "https://portalcfdi.facturaelectronica.sat.gob.mx/")
                            {
                                LoggedIn = false;
                            }
                            else if (LoginForm.WebBrowserSAT.Document != null
                                && LoginForm.WebBrowserSAT.Document.GetElementById("ctl00_MainContent_UpnlBusqueda") == null)
                            {
                                LoggedIn = false;
                            }
                            LoginForm.Dispose();
                            if (LoggedIn == false && Attempt == 3)
                            {
                                throw new Exception("No se pudo iniciar sesión en SAT");
                            }
                            if (LoggedIn)
                            {
                                TryLogin = false;
                            }
                        }
                    }
                }

                // This static WinForms switch turns off the cross-thread check for every control
                // in the process, so controls touched from other threads do not raise
                // InvalidOperationException.
                Control.CheckForIllegalCrossThreadCalls = false;
                SatBrowserHide = new WebBrowser();
                SatBrowserHide.ScriptErrorsSuppressed = true;
                // The handler is attached once here; every later Navigate call on this browser
                // re-enters the state machine when its page finishes loading.
                SatBrowserHide.DocumentCompleted += new WebBrowserDocumentCompletedEventHandler(SATWebBrowser_DocumentCompleted2);

                // Automatic run: the controls receive the caller's CurrentSettings, then
                // PerformClick runs the Start handler, which builds a fresh CurrentSettings from
                // those same controls.
                if (IsAuto)
                {
                    InvoicesCheckEdit.Checked = CLS_SATProcess.CurrentSettings.SaveInvoice;
                    ReceivedCheckEdit.Checked = CLS_SATProcess.CurrentSettings.SaveReceived;
                    InitialDateEdit.DateTime = CLS_SATProcess.CurrentSettings.InitialDate;
                    FinalDateEdit.DateTime = CLS_SATProcess.CurrentSettings.FinalDate;
                    OverwriteCheckEdit.Checked = CLS_SATProcess.CurrentSettings.Overwrite;
                    KeepFilescheckEdit.Checked = CLS_SATProcess.CurrentSettings.KeepFiles;
                    if (!string.IsNullOrEmpty(CLS_SATProcess.CurrentSettings.Complement))
                    {
                        ComplementsComboBoxEdit.EditValue = CLS_SATProcess.GetTextFromCombo(ComplementsComboBoxEdit, CLS_SATProcess.CurrentSettings.Complement);
                    }
                    StartBarButtonItem.PerformClick();
                }

                // Retry mode never searches again; it only shows the stored parameters read-only
                // and waits for the Retry button to relaunch the imports.
                if (RetryProcess == true)
                {
                    StartBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                    StopBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                    RetryBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always;


                    InitialDateEdit.EditValue = CLS_SATProcess.CurrentSettings.InitialDate;
                    FinalDateEdit.EditValue = CLS_SATProcess.CurrentSettings.FinalDate;
                    InvoicesCheckEdit.Checked = CLS_SATProcess.CurrentSettings.SaveInvoice;
                    ReceivedCheckEdit.Checked = CLS_SATProcess.CurrentSettings.SaveReceived;

                    
                    if (!string.IsNullOrEmpty(CLS_SATProcess.CurrentSettings.Complement))
                    {
                        ComplementsComboBoxEdit.EditValue = CLS_SATProcess.GetTextFromCombo(ComplementsComboBoxEdit, CLS_SATProcess.CurrentSettings.Complement);
                    }
                    OverwriteCheckEdit.Checked = CLS_SATProcess.CurrentSettings.Overwrite;
                    KeepFilescheckEdit.Checked = CLS_SATProcess.CurrentSettings.KeepFiles;
                    ClientsCheckEdit.Checked = CLS_SATProcess.CurrentSettings.ImportClients;
                    SuppliersCheckEdit.Checked = CLS_SATProcess.CurrentSettings.ImportSuppliers;
                    EmployeesCheckEdit.Checked = CLS_SATProcess.CurrentSettings.ImportEmployes;
                    ProductsCheckEdit.Checked = CLS_SATProcess.CurrentSettings.ImportProducts;
                    ProSupCheckEdit.Checked = CLS_SATProcess.CurrentSettings.ImportSuplierProduct;
                    ProEmpCheckEdit.Checked = CLS_SATProcess.CurrentSettings.ImportEmployesProduct;
                    
                    ParamsNavigationPane.Enabled = false;
                    // None is not among the steps FormClosing allows, so the form cannot be closed
                    // until ResultTimer_Tick sets Quiet after the relaunched imports end.
                    CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.None;
                    SATProgress = new ctrlProgress(CLS_SATProcess.CurrentSettings.Id,CLS_SATProcess.CurrentSettings.InitialDate,CLS_SATProcess.CurrentSettings.FinalDate);
                    SATProgress.Dock = DockStyle.Top;
                    ProgressPanelControl.Controls.Add(SATProgress);
                    SATProgress.HideWaitPanel();

                    // The last argument pairs 0 with issued receipts (SaveInvoice) and 1 with
                    // received ones (SaveReceived), the same pairing SetStatusImport uses in the
                    // Retry handler.
                    if (CLS_SATProcess.CurrentSettings.SaveInvoice == true)
                    {                      
                        SATProgress.Refresh(CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate, 0);
                    }
                    if (CLS_SATProcess.CurrentSettings.SaveReceived == true)
                    {
                        SATProgress.Refresh(CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate, 1);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                Close();
            }
        }
        #endregion

        #region Metodos
        #region StartBarButtonItem_ItemClick
        /// <summary>
        /// Builds the process settings from the controls, validates them, stores the process and
        /// starts the search by navigating the hidden browser to the portal home page.
        /// </summary>
        private void StartBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            #region Definicion de Toggle
            // FinalDate is pushed to the last second of the chosen day: a final date at 00:00:00
            // plus one day minus one second becomes 23:59:59 of that same day, so the whole day is
            // searched.
            CLS_SATProcess.CurrentSettings = new CLS_SATProcess_Info
            {
                SaveInvoice = InvoicesCheckEdit.Checked,
                SaveReceived = ReceivedCheckEdit.Checked,
                InitialDate = InitialDateEdit.DateTime,
                FinalDate = FinalDateEdit.DateTime.AddDays(1).AddSeconds(-1),
                StartOn = DateTime.Now,
                EndOn = DateTime.Now,
                Complement = string.Empty,
                ProcessUser = gUsuario.Iniciales,
                Overwrite = OverwriteCheckEdit.Checked,
                KeepFiles = KeepFilescheckEdit.Checked,
                ImportClients = ClientsCheckEdit.Checked,
                ImportSuppliers = SuppliersCheckEdit.Checked,
                ImportEmployes = EmployeesCheckEdit.Checked,
                ImportProducts = ProductsCheckEdit.Checked,
                ImportSuplierProduct = ProSupCheckEdit.Checked,
                ImportEmployesProduct = ProEmpCheckEdit.Checked
            };

            // The advanced options overwrite the shared GeneralConfig in memory before validation,
            // so the range-splitting code in CLS_SATProcess sees the values shown on screen.
            CLS_SATProcess.GeneralConfig.IntervalDays = (int)DaysSpinEdit.Value;
            CLS_SATProcess.GeneralConfig.TryMonth = TryMounthCheckEdit.Checked;
            CLS_SATProcess.GeneralConfig.PartDay1 = Convert.ToInt32(PartDayInComboBoxEdit.Text);
            CLS_SATProcess.GeneralConfig.PartDay2 = Convert.ToInt32(PartDayReComboBoxEdit.Text);
            CLS_SATProcess.CurrentSettings.RetryImport = 1;
            CLS_SATProcess.CurrentSettings.RetryImportReceived = 1;
            #endregion
            #region Validaciones
            // At least one receipt type must be chosen; the settings object built above stays
            // assigned even when this returns.
            if (InvoicesCheckEdit.Checked == false && ReceivedCheckEdit.Checked == false)
            {
                MessageBox.Show("Seleccione el tipo de comprobante", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                return;
            }

            // The comparison uses the raw editor values, so equal initial and final days pass and
            // are searched as one full day.
            if (InitialDateEdit.DateTime > FinalDateEdit.DateTime)
            {
                MessageBox.Show("La fecha inicial no puede ser mayor a la fecha final", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                return;
            }

            CLS_SATProcess.CurrentSettings.Complement = CLS_SATProcess.GetValueFromCombo(ComplementsComboBoxEdit, ComplementsComboBoxEdit.Text);

            // The value "-1" means no complement entry was chosen and blocks the start; "0" is
            // turned into an empty Complement, which the combo's message presents as searching
            // all.
            if (CLS_SATProcess.CurrentSettings.Complement == "-1")
            {
                MessageBox.Show("Seleccione el complemento a buscar o seleccione NO APLICA para encontrar todos", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                return;
            }

            if (CLS_SATProcess.CurrentSettings.Complement == "0")
            {
                CLS_SATProcess.CurrentSettings.Complement = string.Empty;
            }
            #endregion
            // InsertProcess returns the new process Id; 0 means the record was not created and the
            // run is not started.
            CLS_SATProcess.CurrentSettings.Id = CLS_SATProcess_DAL.InsertProcess(CLS_SATProcess.CurrentSettings);

            if (CLS_SATProcess.CurrentSettings.Id == 0)
            {
                MessageBox.Show("El proceso no puede inciar.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                return;
            }

            CLS_ResultSATProcess_BAL.SaveFomSATProcess(CLS_SATProcess.CurrentSettings);
            CLS_SATProcess.VerifySATProcessCFDIColumns();
            CLS_SATProcess.VerifySATProcessCANCColumns();
            // Both over-500 lists are cleared so names gathered by an earlier run in the same
            // session do not appear in this run's final message.
            CLS_SATProcess.Times500Invoices = string.Empty;
            CLS_SATProcess.Times500Received = string.Empty;
            SATProgress = new ctrlProgress(CLS_SATProcess.CurrentSettings.Id,CLS_SATProcess.CurrentSettings.InitialDate,CLS_SATProcess.CurrentSettings.FinalDate);
            SATProgress.Dock = DockStyle.Top;
            ProgressPanelControl.Controls.Add(SATProgress);
            // Start is disabled and Stop enabled while the search runs; the parameter pane is
            // locked so the settings stay as stored.
            StartBarButtonItem.Enabled = false;
            StopBarButtonItem.Enabled = true;
            ParamsNavigationPane.Enabled = false;

            // Each checked type is queued in CLS_SATProcess; SearchCFDI later takes types from
            // this queue through GetNextType.
            if (InvoicesCheckEdit.Checked)
            {
                CLS_SATProcess.AddCFDIType(CLS_SATProcess.CFDIType.Invoice);
            }
            if (ReceivedCheckEdit.Checked)
            {
                CLS_SATProcess.AddCFDIType(CLS_SATProcess.CFDIType.Received);
            }

            // Setting the step and link before Navigate matters: the DocumentCompleted handler
            // reads both to decide what the loaded page is for.
            CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.GoToSelectCFDIType;
            CLS_SATProcess.CurrentLink = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
            SatBrowserHide.Navigate(CLS_SATProcess.CurrentLink);
        }
        #endregion
        #region RetryBarButtonItem_ItemClick
        /// <summary>
        /// Resets the import status of each stored receipt type, relaunches its import, starts the
        /// completion timer and rebuilds the progress display from scratch.
        /// </summary>
        private void RetryBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (CLS_SATProcess.CurrentSettings.SaveInvoice)
            {
                CLS_SATProcess_DAL.SetStatusImport(0,CLS_SATProcess.CurrentSettings.Id, false);
                CLS_SATProcess.LaunchImport();
            }
            if (CLS_SATProcess.CurrentSettings.SaveReceived)
            {
                CLS_SATProcess_DAL.SetStatusImport(1, CLS_SATProcess.CurrentSettings.Id, false);
                CLS_SATProcess.LaunchImportReceived();
            }
            RetryBarButtonItem.Enabled = false;
            ResultTimer.Enabled = true;
            ResultTimer.Start();

            // The old progress control is dropped and the panel emptied so only the new one, for
            // the same Id and range, is shown.
            SATProgress = null;
            ProgressPanelControl.Controls.Clear();

            SATProgress = new ctrlProgress(CLS_SATProcess.CurrentSettings.Id, CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate);
            SATProgress.Dock = DockStyle.Top;
            ProgressPanelControl.Controls.Add(SATProgress);

            if (CLS_SATProcess.CurrentSettings.SaveInvoice == true)
            {
                SATProgress.Refresh(CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate, 0);
            }
            if (CLS_SATProcess.CurrentSettings.SaveReceived == true)
            {
                SATProgress.Refresh(CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate, 1);
            }
        }
        #endregion
        #region SATWebBrowser_DocumentCompleted2
        /// <summary>
        /// State machine run on every page load of the hidden browser. GoToSelectCFDIType on the
        /// home page moves to the next type's query page, and IntoSelectCFDIType on that page walks
        /// the date ranges. Any exception marks the search failed, except during OnlyRefresh.
        /// </summary>
        private void SATWebBrowser_DocumentCompleted2(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            try
            {
                // Returning from inside the try still runs the finally block below with the
                // current step.
                if (SatBrowserHide.Document == null)
                {
                    return;
                }
                // Being sent to either of these login pages means the portal session ended.
                // While the search runs, throwing lets the catch block set SearchFailed, so the
                // finally block stops the search and still shows results for what was already found.
                if (SatBrowserHide.Url.ToString().Contains("https://cfdiau.sat.gob.mx/nidp/lofc.jsp") || SatBrowserHide.Url.ToString().Contains("https://cfdiau.sat.gob.mx/nidp/wsfed/ep?id=SATUPCFDiCon"))
                {
                    throw new Exception("La sesión con el SAT expiró, el SAT no respondió.");
                }
                // Steps other than these two (OnlyRefresh, SearchFinished, SearchFailed and the
                // rest) trigger no navigation here; only the finally block reacts to them.
                switch (CLS_SATProcess.CurrentStep)
                {
                    case CLS_SATProcess.SATStep.GoToSelectCFDIType:                    
                        // The check uses CurrentLink, the address this code last asked for, not
                        // the browser's actual URL. When no type remains to search, the search is
                        // marked finished and the finally block shows results.
                        if (CLS_SATProcess.CurrentLink == "https://portalcfdi.facturaelectronica.sat.gob.mx/" 
                            && CLS_SATProcess.CanFindCFDIType())
                        {                           
                            SearchCFDI();
                        }
                        else
                        {                            
                            CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.SearchFinished;
                        }
                        break;
                    case CLS_SATProcess.SATStep.IntoSelectCFDIType:
                        // The query page must match the current type: issued receipts use the
                        // issuer query page, received receipts the receiver query page.
                        if (CLS_SATProcess.CurrentLink == "https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx/"
                            && CLS_SATProcess.CurrentCFDIType == CLS_SATProcess.CFDIType.Invoice)
                        {
                            GetInvoices();
                        }
                        if (CLS_SATProcess.CurrentLink == "https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx/"
                            && CLS_SATProcess.CurrentCFDIType == CLS_SATProcess.CFDIType.Received)
                        {
                            GetReceived();
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                // Errors during an OnlyRefresh keep-alive visit are ignored so a refresh never
                // turns a running process into SearchFailed.
                if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.OnlyRefresh)
                {
                    return;
                }
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.SearchFailed;
                CLS_SATProcess.CurrentSettings.Comments = ex.Message;
            }
            finally {
                // A normal finish stores an empty comment, or the user-stop note when Stop was
                // pressed, before ShowResults records the end of the search.
                if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFinished)
                {
                    CLS_SATProcess.CurrentSettings.Comments = string.Empty;
                    if (IsCancelledByUser)
                    {
                        CLS_SATProcess.CurrentSettings.Comments = "Proceso detenido por el usuario";
                    }
                    ShowResults();
                }
                // The message places the error text after a line break; format argument 1 is "\n"
                // and argument 0 is the stored comment.
                if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFailed)
                {
                    MessageBox.Show(string.Format("Error durante la búsqueda, el proceso se detendrá después de descargar e importar los encontrados.{1}Error: {0}",
                        CLS_SATProcess.CurrentSettings.Comments,"\n"),"Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    ShowResults();
                }
                // On a keep-alive visit to the home page the browser's cookie for that page is
                // stored against the process record.
                if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.OnlyRefresh &&
                    SatBrowserHide.Document.Url.ToString() == "https://portalcfdi.facturaelectronica.sat.gob.mx/")
                {
                    string cookie = XMLSATHandler.getCookie(SatBrowserHide.Document.Url.ToString());
                    CLS_SATProcess_DAL.SetCookieToProcces(CLS_SATProcess.CurrentSettings.Id, cookie);
                }
            }
        }
        #endregion
        #region GetInvoices
        /// <summary>
        /// Runs the issued-receipt search on the loaded query page. A non-empty result from
        /// SelectByDate returns early with the step still IntoSelectCFDIType, so the next page load
        /// comes back here.
        /// </summary>
        private void GetInvoices()
        {           
            CLS_SATProcess.CurrentCFDIType = CLS_SATProcess.CFDIType.Invoice;
            CLS_SATProcess BLL = new CLS_SATProcess();
            if (!string.IsNullOrEmpty(CLS_SATProcess.SelectByDate(SatBrowserHide)))
            {
                return;
            }
            // While ExpiredNumClickSearch is set the ranges are not rebuilt, so a later call
            // carries on with the ranges already stored; otherwise the full period is split again.
            if (!CLS_SATProcess.ExpiredNumClickSearch)
            {
                CLS_SATProcess.SetInitialsRanksInvoice(CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate, CLS_SATProcess.CFDIType.Invoice);
            }          
            BLL.NextRankInvoice(SatBrowserHide,SATProgress);
            // When the flag is clear after the range walk, the type is marked finished and the
            // browser returns home, where the state machine picks the next type or ends the
            // search.
            if (!CLS_SATProcess.ExpiredNumClickSearch)
            {
                CLS_SATProcess.SetCFDITypeAsFinished(CLS_SATProcess.CFDIType.Invoice);
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.GoToSelectCFDIType;
                CLS_SATProcess.CurrentLink = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
                SatBrowserHide.Navigate(CLS_SATProcess.CurrentLink);
            }                      
        }
        #endregion
        #region GetReceived
        /// <summary>
        /// Same flow as GetInvoices for received receipts, using the received-only flag and range
        /// functions.
        /// </summary>
        private void GetReceived()
        {          
            CLS_SATProcess.CurrentCFDIType = CLS_SATProcess.CFDIType.Received;
            CLS_SATProcess BLL = new CLS_SATProcess();
            if (!string.IsNullOrEmpty(CLS_SATProcess.SelectByDate(SatBrowserHide)))
            {
                return;
            }
            if (!CLS_SATProcess.ExpiredNumClickSearchReceived)
            {
                CLS_SATProcess.SetInitialsRanksReceived(CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate, CLS_SATProcess.CFDIType.Received);
            }          
            BLL.NextRankReceived(SatBrowserHide,SATProgress);
            if (!CLS_SATProcess.ExpiredNumClickSearchReceived)
            {
                CLS_SATProcess.SetCFDITypeAsFinished(CLS_SATProcess.CFDIType.Received);
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.GoToSelectCFDIType;
                CLS_SATProcess.CurrentLink  = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
                SatBrowserHide.Navigate(CLS_SATProcess.CurrentLink);
            }          
        }
        #endregion
        #region SearchCFDI
        /// <summary>
        /// Takes the next queued type, points CurrentLink at its query page and sets
        /// IntoSelectCFDIType before navigating, so the next page load runs GetInvoices or
        /// GetReceived.
        /// </summary>
        private void SearchCFDI()
        {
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
        #endregion
        #region ShowResults
        /// <summary>
        /// Stores the search end and its comment, updates the process amounts and starts
        /// ResultTimer, which waits for the download and import stages to end.
        /// </summary>
        private void ShowResults() {
            CLS_SATProcess_DAL.SetFinishSearchToProcces(CLS_SATProcess.CurrentSettings.Id, CLS_SATProcess.CurrentSettings.Comments);
            CLS_ResultSATProcess_BAL.UpdateAmounts(CLS_SATProcess.CurrentSettings.Id);
            ResultTimer.Enabled = true;
            ResultTimer.Start();
        }
        #endregion
        #region xANC210015_FormClosing
        /// <summary>
        /// Closing is allowed only in idle or ending steps (Quiet, SearchFinished, SearchFailed,
        /// OnlyRefresh); during an active search or a retry in progress it is cancelled with a
        /// message.
        /// </summary>
        private void xANC210015_FormClosing(object sender, FormClosingEventArgs e)
        {
            bool Cerrar = false;
            if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.Quiet ||
                CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFinished ||
                CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFailed ||
                CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.OnlyRefresh)
            {
                Cerrar = true;
            }

            if (Cerrar == false)
            {
                MessageBox.Show("No puede detener el proceso en este momento. [En ejecución]", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                e.Cancel = true;
                return;
            }
        }
        #endregion
        #region ResultTimer_Tick
        /// <summary>
        /// Runs every 5000 ms once started. A stage counts as finished when the data layer reports
        /// it finished for this process or its running flag is false; when all three are finished
        /// the run is wrapped up and the form closes.
        /// </summary>
        private void ResultTimer_Tick(object sender, EventArgs e)
        {
            bool DOwnLoadFinish = false;
            bool ImportFinish = false;
            bool ImportReceivedFinish = false;
            
            if (CLS_SATProcess_DAL.IsDownloadFinished(CLS_SATProcess.CurrentSettings.Id) || CLS_SATProcess.DownloadRunning == false)
            {
                DOwnLoadFinish = true;
            }
            if (CLS_SATProcess_DAL.IsImportFinished(CLS_SATProcess.CurrentSettings.Id) || CLS_SATProcess.ImportRunning == false)
            {
                ImportFinish = true;
            }
            if (CLS_SATProcess_DAL.IsImportReceivedFinished(CLS_SATProcess.CurrentSettings.Id) || CLS_SATProcess.ImportReceivedRunning == false)
            {
                ImportReceivedFinish = true;
            }

            if (DOwnLoadFinish & ImportFinish & ImportReceivedFinish)
            {
                StartBarButtonItem.Enabled = true;
                CLS_SATProcess_DAL.SetEndTimeToProcces(CLS_SATProcess.CurrentSettings.Id, DateTime.Now);

                string Message = string.Empty;

                if (!string.IsNullOrEmpty(CLS_SATProcess.Times500Invoices))
                {
                    // The last character of the over-500 list is dropped before it goes into the
                    // message, so a one-character list yields an empty name list.
                    Message += "Mas de 500 comprobantes emitidos en " + CLS_SATProcess.Times500Invoices.Substring(0, CLS_SATProcess.Times500Invoices.Length - 1) + ". No se pueden importar.";
                }
                if (!string.IsNullOrEmpty(CLS_SATProcess.Times500Received))
                {
                    Message += " Mas de 500 comprobantes recibidos en " + CLS_SATProcess.Times500Received.Substring(0, CLS_SATProcess.Times500Received.Length - 1) + ". No se pueden importar.";
                }

                // The over-500 note is stored only when Comments is empty, which after a search
                // holds only for a normal finish without Stop; a failure or stop keeps its own
                // comment.
                if (!string.IsNullOrEmpty(Message) && string.IsNullOrEmpty(CLS_SATProcess.CurrentSettings.Comments))
                {
                    CLS_SATProcess_DAL.AddMssgToProcess(CLS_SATProcess.CurrentSettings.Id, Message);
                }

                if (!CLS_SATProcess.CurrentSettings.KeepFiles)
                {
                    try
                    {
                        // The folders are named by process Id under the configured issued and
                        // received folders, e.g. Id 42 gives a folder "42" inside each.
                        string PathEmitidas = System.IO.Path.Combine(System.IO.Path.GetFullPath(CLS_SATProcess.GeneralConfig.FolderFacturasEmitidas), CLS_SATProcess.CurrentSettings.Id.ToString());
                        string PathRecibidas = System.IO.Path.Combine(System.IO.Path.GetFullPath(CLS_SATProcess.GeneralConfig.FolderFacturasRecibidas), CLS_SATProcess.CurrentSettings.Id.ToString());
                        // The downloaded XML folders are removed only when the process can no
                        // longer be retried, so a resumable import keeps its files.
                        // Any failure is ignored so that the report and the close still run.
                        if (CLS_SATProcess_DAL.CanRetryProcess(CLS_SATProcess.CurrentSettings.Id) == false)
                        {
                            if (Directory.Exists(PathEmitidas))
                            {
                                Directory.Delete(PathEmitidas, true);
                            }
                            if (Directory.Exists(PathRecibidas))
                            {
                                Directory.Delete(PathRecibidas, true);
                            }
                        }
                    }
                    catch
                    { 
                    }
                }
                CLS_SATProcess.LaunchReport();
                ResultTimer.Stop();
                // A retry left the step at None, which FormClosing refuses; Quiet lets the Close
                // below go through.
                if (RetryProcess)
                {
                    CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.Quiet;
                }
                Close();
            }
            else
            {
                // On a fresh run each unfinished tick revisits the portal home page as
                // OnlyRefresh, whose page load stores the cookie in the DocumentCompleted finally
                // block; a retry only waits.
                if (RetryProcess == false)
                {
                    CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.OnlyRefresh;
                    SatBrowserHide.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/");
                }
            }
        }
        #endregion
        #region StopBarButtonItem_ItemClick
        /// <summary>
        /// After confirmation, marks every range processed and every type finished in
        /// CLS_SATProcess's shared state and sets the stop flag; the step is not changed, so the
        /// search ends through the state machine while downloads and imports go on.
        /// </summary>
        private void StopBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (MessageBox.Show("Al detener el proceso, se cancelará la búsqueda, sin embargo la descarga e importación continuará con los comprobantes encontrados hasta el momento.\n¿Realmente desea detenerlo?", "Confirmar", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != System.Windows.Forms.DialogResult.Yes)
                return;

            CLS_SATProcess.SetAllRanksAsProcessed();
            CLS_SATProcess.SetAllCFDITypeAsFinished();
            StopBarButtonItem.Enabled = false;
            IsCancelledByUser = true;
        }
        #endregion
        #region Dispose
        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // The hidden browser is disposed along with the designer components because it was
            // created in code.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            if (disposing && (SatBrowserHide != null))
            {
                SatBrowserHide.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion
        #endregion
        #region Codigo generado por el diseñador de Windows Forms

        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private DevExpress.XtraEditors.PanelControl panelControl1;
        private DevExpress.XtraBars.BarButtonItem StartBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage GeneralRibbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ProcessPageGroup;
        /// <summary>
        /// Host panel for the ctrlProgress instances that Start and Retry add at run time.
        /// </summary>
        private DevExpress.XtraEditors.PanelControl ProgressPanelControl;
        private DevExpress.XtraEditors.PanelControl panelControl4;
        private DevExpress.XtraEditors.PanelControl panelControl3;
        private DevExpress.XtraEditors.PanelControl panelControl7;
        private DevExpress.XtraEditors.PanelControl panelControl6;
        private DevExpress.XtraEditors.GroupControl groupControl4;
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
        private DevExpress.XtraEditors.SpinEdit DaysSpinEdit;
        private DevExpress.XtraEditors.CheckEdit ProEmpCheckEdit;
        private DevExpress.XtraEditors.CheckEdit ProSupCheckEdit;
        private DevExpress.XtraEditors.CheckEdit ProductsCheckEdit;
        private DevExpress.XtraEditors.CheckEdit EmployeesCheckEdit;
        private DevExpress.XtraEditors.CheckEdit SuppliersCheckEdit;
        private DevExpress.XtraEditors.CheckEdit ClientsCheckEdit;
        private DevExpress.XtraEditors.LabelControl CompanyLabelControl;
        /// <summary>
        /// Polling timer started by ShowResults and the Retry handler; ResultTimer_Tick stops it
        /// when all stages have finished.
        /// </summary>
        private System.Windows.Forms.Timer ResultTimer;
        private DevExpress.XtraEditors.ComboBoxEdit PartDayReComboBoxEdit;
        private DevExpress.XtraEditors.ComboBoxEdit PartDayInComboBoxEdit;
        private DevExpress.XtraEditors.CheckEdit OverwriteCheckEdit;
        private DevExpress.XtraEditors.LabelControl labelControl4;
        private DevExpress.XtraEditors.LabelControl labelControl7;
        private DevExpress.XtraEditors.LabelControl labelControl8;
        private DevExpress.XtraBars.BarButtonItem StopBarButtonItem;
        private DevExpress.XtraEditors.CheckEdit KeepFilescheckEdit;
        private DevExpress.XtraBars.BarButtonItem RetryBarButtonItem;
        /// <summary>
        /// Holds the basic, extra and advanced parameter pages; disabled while a process runs or a
        /// retry is shown.
        /// </summary>
        private DevExpress.XtraBars.Navigation.NavigationPane ParamsNavigationPane;
        private DevExpress.XtraBars.Navigation.NavigationPage BasicNavigationPage;
        private DevExpress.XtraBars.Navigation.NavigationPage XtrasNavigationPage;
        private DevExpress.XtraEditors.GroupControl groupControl5;
        private DevExpress.XtraBars.Navigation.NavigationPage AdvancedNavigationPage;
        private DevExpress.XtraEditors.GroupControl groupControl7;
        private DevExpress.XtraEditors.GroupControl groupControl6;

        #region InitializeComponent
        /// <summary>
        /// Designer layout: the two day-division combos offer only the values 1 to 96 and disable
        /// free text, DaysSpinEdit starts at 30 whole days, Stop starts disabled, Retry starts
        /// hidden and ResultTimer is given a 5000 ms interval.
        /// </summary>
        private void InitializeComponent()
        {
            DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem1 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem1 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem1 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip2 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem3 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem2 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem2 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem4 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip3 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem5 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem3 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem3 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem6 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip4 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem7 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem4 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem4 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem8 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip5 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem9 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem5 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem5 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem10 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip6 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem11 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem6 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem6 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem12 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip7 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem13 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem7 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem7 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem14 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip8 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem15 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem8 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem8 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem16 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip9 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem17 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem9 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem9 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem18 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip10 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem19 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem10 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem10 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem20 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip11 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem21 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem11 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem11 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem22 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip12 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem23 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem12 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem12 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem24 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip13 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem25 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem13 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem13 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem26 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip14 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem27 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem14 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem14 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem28 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip15 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem29 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem15 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem15 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem30 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip16 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem31 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem16 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem16 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem32 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip17 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem33 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem17 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem17 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem34 = new DevExpress.Utils.ToolTipTitleItem();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC210015));
            DevExpress.Utils.SuperToolTip superToolTip18 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem35 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem18 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem18 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem36 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip19 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem37 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem19 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem19 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem38 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip20 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem39 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem20 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem20 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem40 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip21 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem41 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem21 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem21 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem42 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip22 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem43 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem22 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem22 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem44 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip23 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem45 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem23 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem23 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem46 = new DevExpress.Utils.ToolTipTitleItem();
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.panelControl7 = new DevExpress.XtraEditors.PanelControl();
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
            this.ReceivedCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.InvoicesCheckEdit = new DevExpress.XtraEditors.CheckEdit();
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
            this.groupControl5 = new DevExpress.XtraEditors.GroupControl();
            this.groupControl6 = new DevExpress.XtraEditors.GroupControl();
            this.groupControl7 = new DevExpress.XtraEditors.GroupControl();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl7)).BeginInit();
            this.panelControl7.SuspendLayout();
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
            ((System.ComponentModel.ISupportInitialize)(this.ReceivedCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.InvoicesCheckEdit.Properties)).BeginInit();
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
            ((System.ComponentModel.ISupportInitialize)(this.groupControl5)).BeginInit();
            this.groupControl5.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl6)).BeginInit();
            this.groupControl6.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl7)).BeginInit();
            this.groupControl7.SuspendLayout();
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
            this.panelControl1.Size = new System.Drawing.Size(790, 214);
            this.panelControl1.TabIndex = 0;
            // 
            // panelControl7
            // 
            this.panelControl7.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelControl7.Controls.Add(this.ParamsNavigationPane);
            this.panelControl7.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelControl7.Location = new System.Drawing.Point(0, 24);
            this.panelControl7.Name = "panelControl7";
            this.panelControl7.Size = new System.Drawing.Size(790, 190);
            this.panelControl7.TabIndex = 1;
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
            this.ProEmpCheckEdit.Properties.Caption = "Trabajador - Conceptos";
            this.ProEmpCheckEdit.Size = new System.Drawing.Size(138, 19);
            toolTipTitleItem1.Text = "Trabajadores - Conceptos";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Seleccione esta opción para llenar el catálogo de percepciones y deducciones del" +
    " sistema con la información de los comprobantes descargados.";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "Brightvale Soft";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipSeparatorItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.ProEmpCheckEdit.SuperTip = superToolTip1;
            this.ProEmpCheckEdit.TabIndex = 5;
            // 
            // ClientsCheckEdit
            // 
            this.ClientsCheckEdit.Location = new System.Drawing.Point(5, 24);
            this.ClientsCheckEdit.MenuManager = this.RibbonControl;
            this.ClientsCheckEdit.Name = "ClientsCheckEdit";
            this.ClientsCheckEdit.Properties.Caption = "Clientes";
            this.ClientsCheckEdit.Size = new System.Drawing.Size(75, 19);
            toolTipTitleItem3.Text = "Clientes";
            toolTipItem2.LeftIndent = 6;
            toolTipItem2.Text = "Seleccione esta opción para llenar el catálogo de clientes del sistema con la i" +
    "nformación de los comprobantes descargados.";
            toolTipTitleItem4.LeftIndent = 6;
            toolTipTitleItem4.Text = "Brightvale Soft";
            superToolTip2.Items.Add(toolTipTitleItem3);
            superToolTip2.Items.Add(toolTipItem2);
            superToolTip2.Items.Add(toolTipSeparatorItem2);
            superToolTip2.Items.Add(toolTipTitleItem4);
            this.ClientsCheckEdit.SuperTip = superToolTip2;
            this.ClientsCheckEdit.TabIndex = 0;
            // 
            // ProSupCheckEdit
            // 
            this.ProSupCheckEdit.Location = new System.Drawing.Point(177, 24);
            this.ProSupCheckEdit.MenuManager = this.RibbonControl;
            this.ProSupCheckEdit.Name = "ProSupCheckEdit";
            this.ProSupCheckEdit.Properties.Caption = "Proveedor - Producto";
            this.ProSupCheckEdit.Size = new System.Drawing.Size(127, 19);
            toolTipTitleItem5.Text = "Proveedor - Producto";
            toolTipItem3.LeftIndent = 6;
            toolTipItem3.Text = "Seleccione esta opción para llenar el catálogo de Proveedor - Producto del sist" +
    "ema con la información de los comprobantes descargados.";
            toolTipTitleItem6.LeftIndent = 6;
            toolTipTitleItem6.Text = "Brightvale Soft";
            superToolTip3.Items.Add(toolTipTitleItem5);
            superToolTip3.Items.Add(toolTipItem3);
            superToolTip3.Items.Add(toolTipSeparatorItem3);
            superToolTip3.Items.Add(toolTipTitleItem6);
            this.ProSupCheckEdit.SuperTip = superToolTip3;
            this.ProSupCheckEdit.TabIndex = 2;
            // 
            // SuppliersCheckEdit
            // 
            this.SuppliersCheckEdit.Location = new System.Drawing.Point(86, 25);
            this.SuppliersCheckEdit.MenuManager = this.RibbonControl;
            this.SuppliersCheckEdit.Name = "SuppliersCheckEdit";
            this.SuppliersCheckEdit.Properties.Caption = "Proveedores";
            this.SuppliersCheckEdit.Size = new System.Drawing.Size(85, 19);
            toolTipTitleItem7.Text = "Proveedores";
            toolTipItem4.LeftIndent = 6;
            toolTipItem4.Text = "Seleccione esta opción para llenar el catálogo de proveedores del sistema con l" +
    "a información de los comprobantes descargados.";
            toolTipTitleItem8.LeftIndent = 6;
            toolTipTitleItem8.Text = "Brightvale Soft";
            superToolTip4.Items.Add(toolTipTitleItem7);
            superToolTip4.Items.Add(toolTipItem4);
            superToolTip4.Items.Add(toolTipSeparatorItem4);
            superToolTip4.Items.Add(toolTipTitleItem8);
            this.SuppliersCheckEdit.SuperTip = superToolTip4;
            this.SuppliersCheckEdit.TabIndex = 1;
            // 
            // ProductsCheckEdit
            // 
            this.ProductsCheckEdit.Location = new System.Drawing.Point(5, 49);
            this.ProductsCheckEdit.MenuManager = this.RibbonControl;
            this.ProductsCheckEdit.Name = "ProductsCheckEdit";
            this.ProductsCheckEdit.Properties.Caption = "Productos";
            this.ProductsCheckEdit.Size = new System.Drawing.Size(75, 19);
            toolTipTitleItem9.Text = "Productos";
            toolTipItem5.LeftIndent = 6;
            toolTipItem5.Text = "Seleccione esta opción para llenar el catálogo de productos del sistema con la " +
    "información de los comprobantes descargados.";
            toolTipTitleItem10.LeftIndent = 6;
            toolTipTitleItem10.Text = "Brightvale Soft";
            superToolTip5.Items.Add(toolTipTitleItem9);
            superToolTip5.Items.Add(toolTipItem5);
            superToolTip5.Items.Add(toolTipSeparatorItem5);
            superToolTip5.Items.Add(toolTipTitleItem10);
            this.ProductsCheckEdit.SuperTip = superToolTip5;
            this.ProductsCheckEdit.TabIndex = 3;
            // 
            // EmployeesCheckEdit
            // 
            this.EmployeesCheckEdit.Location = new System.Drawing.Point(86, 49);
            this.EmployeesCheckEdit.MenuManager = this.RibbonControl;
            this.EmployeesCheckEdit.Name = "EmployeesCheckEdit";
            this.EmployeesCheckEdit.Properties.Caption = "Trabajadores";
            this.EmployeesCheckEdit.Size = new System.Drawing.Size(92, 19);
            toolTipTitleItem11.Text = "Trabajadores";
            toolTipItem6.LeftIndent = 6;
            toolTipItem6.Text = "Seleccione esta opción para llenar el catálogo de trabajadores del sistema con " +
    "la información de los comprobantes descargados.";
            toolTipTitleItem12.LeftIndent = 6;
            toolTipTitleItem12.Text = "Brightvale Soft";
            superToolTip6.Items.Add(toolTipTitleItem11);
            superToolTip6.Items.Add(toolTipItem6);
            superToolTip6.Items.Add(toolTipSeparatorItem6);
            superToolTip6.Items.Add(toolTipTitleItem12);
            this.EmployeesCheckEdit.SuperTip = superToolTip6;
            this.EmployeesCheckEdit.TabIndex = 4;
            // 
            // KeepFilescheckEdit
            // 
            this.KeepFilescheckEdit.Location = new System.Drawing.Point(11, 48);
            this.KeepFilescheckEdit.MenuManager = this.RibbonControl;
            this.KeepFilescheckEdit.Name = "KeepFilescheckEdit";
            this.KeepFilescheckEdit.Properties.Caption = "Mantener XML\'s descargados";
            this.KeepFilescheckEdit.Size = new System.Drawing.Size(173, 19);
            toolTipTitleItem13.Text = "Mantener XML\'s";
            toolTipItem7.LeftIndent = 6;
            toolTipItem7.Text = "Seleccione para guardar en el directorio configurado todos los XML descargados" +
    ", además de guardarlo en el sistema.";
            toolTipTitleItem14.LeftIndent = 6;
            toolTipTitleItem14.Text = "Brightvale Soft";
            superToolTip7.Items.Add(toolTipTitleItem13);
            superToolTip7.Items.Add(toolTipItem7);
            superToolTip7.Items.Add(toolTipSeparatorItem7);
            superToolTip7.Items.Add(toolTipTitleItem14);
            this.KeepFilescheckEdit.SuperTip = superToolTip7;
            this.KeepFilescheckEdit.TabIndex = 2;
            // 
            // labelControl8
            // 
            this.labelControl8.Location = new System.Drawing.Point(22, 53);
            this.labelControl8.Name = "labelControl8";
            this.labelControl8.Size = new System.Drawing.Size(141, 13);
            this.labelControl8.TabIndex = 5;
            this.labelControl8.Text = "Número de divisiones por día:";
            // 
            // PartDayReComboBoxEdit
            // 
            this.PartDayReComboBoxEdit.Location = new System.Drawing.Point(169, 50);
            this.PartDayReComboBoxEdit.MenuManager = this.RibbonControl;
            this.PartDayReComboBoxEdit.Name = "PartDayReComboBoxEdit";
            this.PartDayReComboBoxEdit.Properties.Appearance.Options.UseTextOptions = true;
            this.PartDayReComboBoxEdit.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.PartDayReComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.PartDayReComboBoxEdit.Properties.Items.AddRange(new object[] {
            "1",
            "2",
            "3",
            "4",
            "6",
            "8",
            "12",
            "24",
            "48",
            "96"});
            this.PartDayReComboBoxEdit.Properties.NullText = "1";
            this.PartDayReComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.PartDayReComboBoxEdit.Size = new System.Drawing.Size(53, 20);
            toolTipTitleItem15.Text = "Diviones del día";
            toolTipItem8.LeftIndent = 6;
            toolTipItem8.Text = "Número de divisiones por un día.";
            toolTipTitleItem16.LeftIndent = 6;
            toolTipTitleItem16.Text = "Brightvale Soft";
            superToolTip8.Items.Add(toolTipTitleItem15);
            superToolTip8.Items.Add(toolTipItem8);
            superToolTip8.Items.Add(toolTipSeparatorItem8);
            superToolTip8.Items.Add(toolTipTitleItem16);
            this.PartDayReComboBoxEdit.SuperTip = superToolTip8;
            this.PartDayReComboBoxEdit.TabIndex = 1;
            // 
            // TryMounthCheckEdit
            // 
            this.TryMounthCheckEdit.Location = new System.Drawing.Point(20, 27);
            this.TryMounthCheckEdit.MenuManager = this.RibbonControl;
            this.TryMounthCheckEdit.Name = "TryMounthCheckEdit";
            this.TryMounthCheckEdit.Properties.Caption = "Intentar buscar meses completos";
            this.TryMounthCheckEdit.Properties.GlyphAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.TryMounthCheckEdit.Size = new System.Drawing.Size(202, 19);
            toolTipTitleItem17.Text = "Buscar meses completos";
            toolTipItem9.LeftIndent = 6;
            toolTipItem9.Text = "Intentará buscar comprobantes recibidos por meses completos.";
            toolTipTitleItem18.LeftIndent = 6;
            toolTipTitleItem18.Text = "Brightvale Soft";
            superToolTip9.Items.Add(toolTipTitleItem17);
            superToolTip9.Items.Add(toolTipItem9);
            superToolTip9.Items.Add(toolTipSeparatorItem9);
            superToolTip9.Items.Add(toolTipTitleItem18);
            this.TryMounthCheckEdit.SuperTip = superToolTip9;
            this.TryMounthCheckEdit.TabIndex = 0;
            // 
            // OverwriteCheckEdit
            // 
            this.OverwriteCheckEdit.Location = new System.Drawing.Point(11, 23);
            this.OverwriteCheckEdit.MenuManager = this.RibbonControl;
            this.OverwriteCheckEdit.Name = "OverwriteCheckEdit";
            this.OverwriteCheckEdit.Properties.Caption = "Sobrescribir Comprobantes Existentes";
            this.OverwriteCheckEdit.Size = new System.Drawing.Size(231, 19);
            toolTipTitleItem19.Text = "Sobreescribir";
            toolTipItem10.LeftIndent = 6;
            toolTipItem10.Text = "Seleccione esta opción para actualizar en el sistema los comprobantes que se de" +
    "scargarán.";
            toolTipTitleItem20.LeftIndent = 6;
            toolTipTitleItem20.Text = "Brightvale Soft";
            superToolTip10.Items.Add(toolTipTitleItem19);
            superToolTip10.Items.Add(toolTipItem10);
            superToolTip10.Items.Add(toolTipSeparatorItem10);
            superToolTip10.Items.Add(toolTipTitleItem20);
            this.OverwriteCheckEdit.SuperTip = superToolTip10;
            this.OverwriteCheckEdit.TabIndex = 0;
            // 
            // labelControl7
            // 
            this.labelControl7.Location = new System.Drawing.Point(28, 55);
            this.labelControl7.Name = "labelControl7";
            this.labelControl7.Size = new System.Drawing.Size(141, 13);
            this.labelControl7.TabIndex = 1;
            this.labelControl7.Text = "Número de divisiones por día:";
            // 
            // DaysSpinEdit
            // 
            this.DaysSpinEdit.EditValue = new decimal(new int[] {
            30,
            0,
            0,
            0});
            this.DaysSpinEdit.Location = new System.Drawing.Point(210, 26);
            this.DaysSpinEdit.MenuManager = this.RibbonControl;
            this.DaysSpinEdit.Name = "DaysSpinEdit";
            this.DaysSpinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.DaysSpinEdit.Properties.IsFloatValue = false;
            this.DaysSpinEdit.Properties.Mask.EditMask = "N00";
            this.DaysSpinEdit.Size = new System.Drawing.Size(55, 20);
            toolTipTitleItem21.Text = "Número de Días";
            toolTipItem11.LeftIndent = 6;
            toolTipItem11.Text = "Rango de divisiones en días.";
            toolTipTitleItem22.LeftIndent = 6;
            toolTipTitleItem22.Text = "Brightvale Soft";
            superToolTip11.Items.Add(toolTipTitleItem21);
            superToolTip11.Items.Add(toolTipItem11);
            superToolTip11.Items.Add(toolTipSeparatorItem11);
            superToolTip11.Items.Add(toolTipTitleItem22);
            this.DaysSpinEdit.SuperTip = superToolTip11;
            this.DaysSpinEdit.TabIndex = 0;
            // 
            // labelControl3
            // 
            this.labelControl3.Location = new System.Drawing.Point(28, 29);
            this.labelControl3.Name = "labelControl3";
            this.labelControl3.Size = new System.Drawing.Size(176, 13);
            this.labelControl3.TabIndex = 2;
            this.labelControl3.Text = "Número de días de división de fecha:";
            // 
            // PartDayInComboBoxEdit
            // 
            this.PartDayInComboBoxEdit.Location = new System.Drawing.Point(210, 52);
            this.PartDayInComboBoxEdit.MenuManager = this.RibbonControl;
            this.PartDayInComboBoxEdit.Name = "PartDayInComboBoxEdit";
            this.PartDayInComboBoxEdit.Properties.Appearance.Options.UseTextOptions = true;
            this.PartDayInComboBoxEdit.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.PartDayInComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.PartDayInComboBoxEdit.Properties.Items.AddRange(new object[] {
            "1",
            "2",
            "3",
            "4",
            "6",
            "8",
            "12",
            "24",
            "48",
            "96"});
            this.PartDayInComboBoxEdit.Properties.NullText = "1";
            this.PartDayInComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.PartDayInComboBoxEdit.Size = new System.Drawing.Size(55, 20);
            toolTipTitleItem23.Text = "Divisiones del día";
            toolTipItem12.LeftIndent = 6;
            toolTipItem12.Text = "Número de divisiones por día.";
            toolTipTitleItem24.LeftIndent = 6;
            toolTipTitleItem24.Text = "Brightvale Soft";
            superToolTip12.Items.Add(toolTipTitleItem23);
            superToolTip12.Items.Add(toolTipItem12);
            superToolTip12.Items.Add(toolTipSeparatorItem12);
            superToolTip12.Items.Add(toolTipTitleItem24);
            this.PartDayInComboBoxEdit.SuperTip = superToolTip12;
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
            this.groupControl2.Size = new System.Drawing.Size(328, 103);
            this.groupControl2.TabIndex = 1;
            this.groupControl2.Text = "Período";
            // 
            // labelControl2
            // 
            this.labelControl2.Location = new System.Drawing.Point(5, 54);
            this.labelControl2.Name = "labelControl2";
            this.labelControl2.Size = new System.Drawing.Size(54, 13);
            this.labelControl2.TabIndex = 5;
            this.labelControl2.Text = "Fecha Final";
            // 
            // labelControl1
            // 
            this.labelControl1.Location = new System.Drawing.Point(5, 28);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.Size = new System.Drawing.Size(59, 13);
            this.labelControl1.TabIndex = 4;
            this.labelControl1.Text = "Fecha Inicial";
            // 
            // FinalDateEdit
            // 
            this.FinalDateEdit.EditValue = null;
            this.FinalDateEdit.Location = new System.Drawing.Point(70, 51);
            this.FinalDateEdit.MenuManager = this.RibbonControl;
            this.FinalDateEdit.Name = "FinalDateEdit";
            this.FinalDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FinalDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.FinalDateEdit.Size = new System.Drawing.Size(177, 20);
            toolTipTitleItem25.Text = "Fecha Final";
            toolTipItem13.LeftIndent = 6;
            toolTipItem13.Text = "Establezca la fecha final a buscar.";
            toolTipTitleItem26.LeftIndent = 6;
            toolTipTitleItem26.Text = "Brightvale Soft";
            superToolTip13.Items.Add(toolTipTitleItem25);
            superToolTip13.Items.Add(toolTipItem13);
            superToolTip13.Items.Add(toolTipSeparatorItem13);
            superToolTip13.Items.Add(toolTipTitleItem26);
            this.FinalDateEdit.SuperTip = superToolTip13;
            this.FinalDateEdit.TabIndex = 1;
            // 
            // InitialDateEdit
            // 
            this.InitialDateEdit.EditValue = null;
            this.InitialDateEdit.Location = new System.Drawing.Point(70, 26);
            this.InitialDateEdit.MenuManager = this.RibbonControl;
            this.InitialDateEdit.Name = "InitialDateEdit";
            this.InitialDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.InitialDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.InitialDateEdit.Size = new System.Drawing.Size(177, 20);
            toolTipTitleItem27.Text = "Fecha Inicial";
            toolTipItem14.LeftIndent = 6;
            toolTipItem14.Text = "Establezca la fecha inicial a buscar.";
            toolTipTitleItem28.LeftIndent = 6;
            toolTipTitleItem28.Text = "Brightvale Soft";
            superToolTip14.Items.Add(toolTipTitleItem27);
            superToolTip14.Items.Add(toolTipItem14);
            superToolTip14.Items.Add(toolTipSeparatorItem14);
            superToolTip14.Items.Add(toolTipTitleItem28);
            this.InitialDateEdit.SuperTip = superToolTip14;
            this.InitialDateEdit.TabIndex = 0;
            // 
            // groupControl1
            // 
            this.groupControl1.Controls.Add(this.labelControl4);
            this.groupControl1.Controls.Add(this.ComplementsComboBoxEdit);
            this.groupControl1.Controls.Add(this.ReceivedCheckEdit);
            this.groupControl1.Controls.Add(this.InvoicesCheckEdit);
            this.groupControl1.Location = new System.Drawing.Point(3, 3);
            this.groupControl1.Name = "groupControl1";
            this.groupControl1.Size = new System.Drawing.Size(328, 103);
            this.groupControl1.TabIndex = 0;
            this.groupControl1.Text = "Tipo de Comprobante";
            // 
            // labelControl4
            // 
            this.labelControl4.Location = new System.Drawing.Point(7, 53);
            this.labelControl4.Name = "labelControl4";
            this.labelControl4.Size = new System.Drawing.Size(69, 13);
            this.labelControl4.TabIndex = 3;
            this.labelControl4.Text = "Complemento:";
            // 
            // ComplementsComboBoxEdit
            // 
            this.ComplementsComboBoxEdit.Location = new System.Drawing.Point(7, 72);
            this.ComplementsComboBoxEdit.MenuManager = this.RibbonControl;
            this.ComplementsComboBoxEdit.Name = "ComplementsComboBoxEdit";
            this.ComplementsComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.ComplementsComboBoxEdit.Size = new System.Drawing.Size(317, 20);
            toolTipTitleItem29.Text = "Complemento";
            toolTipItem15.LeftIndent = 6;
            toolTipItem15.Text = "Especifique en caso de que requiera buscar comprobantes con algún complemento e" +
    "n específico.";
            toolTipTitleItem30.LeftIndent = 6;
            toolTipTitleItem30.Text = "Brightvale Soft";
            superToolTip15.Items.Add(toolTipTitleItem29);
            superToolTip15.Items.Add(toolTipItem15);
            superToolTip15.Items.Add(toolTipSeparatorItem15);
            superToolTip15.Items.Add(toolTipTitleItem30);
            this.ComplementsComboBoxEdit.SuperTip = superToolTip15;
            this.ComplementsComboBoxEdit.TabIndex = 2;
            // 
            // ReceivedCheckEdit
            // 
            this.ReceivedCheckEdit.Location = new System.Drawing.Point(86, 25);
            this.ReceivedCheckEdit.MenuManager = this.RibbonControl;
            this.ReceivedCheckEdit.Name = "ReceivedCheckEdit";
            this.ReceivedCheckEdit.Properties.Caption = "Recibidos";
            this.ReceivedCheckEdit.Size = new System.Drawing.Size(75, 19);
            toolTipTitleItem31.Text = "Recibidos";
            toolTipItem16.LeftIndent = 6;
            toolTipItem16.Text = "Seleccione esta opción para buscar comprobantes recibidos.";
            toolTipTitleItem32.LeftIndent = 6;
            toolTipTitleItem32.Text = "Brightvale Soft";
            superToolTip16.Items.Add(toolTipTitleItem31);
            superToolTip16.Items.Add(toolTipItem16);
            superToolTip16.Items.Add(toolTipSeparatorItem16);
            superToolTip16.Items.Add(toolTipTitleItem32);
            this.ReceivedCheckEdit.SuperTip = superToolTip16;
            this.ReceivedCheckEdit.TabIndex = 1;
            // 
            // InvoicesCheckEdit
            // 
            this.InvoicesCheckEdit.Location = new System.Drawing.Point(5, 25);
            this.InvoicesCheckEdit.MenuManager = this.RibbonControl;
            this.InvoicesCheckEdit.Name = "InvoicesCheckEdit";
            this.InvoicesCheckEdit.Properties.Caption = "Emitidos";
            this.InvoicesCheckEdit.Size = new System.Drawing.Size(75, 19);
            toolTipTitleItem33.Text = "Emitidos";
            toolTipItem17.LeftIndent = 6;
            toolTipItem17.Text = "Seleccione esta opción para buscar comprobantes emitidos.";
            toolTipTitleItem34.LeftIndent = 6;
            toolTipTitleItem34.Text = "Brightvale Soft";
            superToolTip17.Items.Add(toolTipTitleItem33);
            superToolTip17.Items.Add(toolTipItem17);
            superToolTip17.Items.Add(toolTipSeparatorItem17);
            superToolTip17.Items.Add(toolTipTitleItem34);
            this.InvoicesCheckEdit.SuperTip = superToolTip17;
            this.InvoicesCheckEdit.TabIndex = 0;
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
            toolTipTitleItem35.Text = "Iniciar";
            toolTipItem18.LeftIndent = 6;
            toolTipItem18.Text = "Pulse para empezar el proceso de búsqueda, descarga e importación de comprobante" +
    "s.";
            toolTipTitleItem36.LeftIndent = 6;
            toolTipTitleItem36.Text = "Brightvale Soft";
            superToolTip18.Items.Add(toolTipTitleItem35);
            superToolTip18.Items.Add(toolTipItem18);
            superToolTip18.Items.Add(toolTipSeparatorItem18);
            superToolTip18.Items.Add(toolTipTitleItem36);
            this.StartBarButtonItem.SuperTip = superToolTip18;
            this.StartBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.StartBarButtonItem_ItemClick);
            // 
            // StopBarButtonItem
            // 
            this.StopBarButtonItem.Caption = "Detener";
            this.StopBarButtonItem.Enabled = false;
            this.StopBarButtonItem.Id = 10;
            this.StopBarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("StopBarButtonItem.ImageOptions.LargeImage")));
            this.StopBarButtonItem.Name = "StopBarButtonItem";
            toolTipTitleItem37.Text = "Detener";
            toolTipItem19.LeftIndent = 6;
            toolTipItem19.Text = "Pulse para detener el proceso de búsqueda, descarga e importación de comprobant" +
    "es.";
            toolTipTitleItem38.LeftIndent = 6;
            toolTipTitleItem38.Text = "Brightvale Soft";
            superToolTip19.Items.Add(toolTipTitleItem37);
            superToolTip19.Items.Add(toolTipItem19);
            superToolTip19.Items.Add(toolTipSeparatorItem19);
            superToolTip19.Items.Add(toolTipTitleItem38);
            this.StopBarButtonItem.SuperTip = superToolTip19;
            this.StopBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.StopBarButtonItem_ItemClick);
            // 
            // RetryBarButtonItem
            // 
            this.RetryBarButtonItem.Caption = "Reanudar";
            this.RetryBarButtonItem.Id = 11;
            this.RetryBarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.StartProcess;
            this.RetryBarButtonItem.Name = "RetryBarButtonItem";
            this.RetryBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            toolTipTitleItem39.Text = "Reanudar";
            toolTipItem20.LeftIndent = 6;
            toolTipItem20.Text = "Pulse para reanudar el proceso de importación de comprobantes.";
            toolTipTitleItem40.LeftIndent = 6;
            toolTipTitleItem40.Text = "Brightvale Soft";
            superToolTip20.Items.Add(toolTipTitleItem39);
            superToolTip20.Items.Add(toolTipItem20);
            superToolTip20.Items.Add(toolTipSeparatorItem20);
            superToolTip20.Items.Add(toolTipTitleItem40);
            this.RetryBarButtonItem.SuperTip = superToolTip20;
            this.RetryBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
            this.RetryBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.RetryBarButtonItem_ItemClick);
            // 
            // panelControl3
            // 
            this.panelControl3.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelControl3.Dock = System.Windows.Forms.DockStyle.Right;
            this.panelControl3.Location = new System.Drawing.Point(746, 214);
            this.panelControl3.Name = "panelControl3";
            this.panelControl3.Size = new System.Drawing.Size(44, 224);
            this.panelControl3.TabIndex = 2;
            // 
            // panelControl4
            // 
            this.panelControl4.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelControl4.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelControl4.Location = new System.Drawing.Point(0, 214);
            this.panelControl4.Name = "panelControl4";
            this.panelControl4.Size = new System.Drawing.Size(10, 224);
            this.panelControl4.TabIndex = 3;
            // 
            // ProgressPanelControl
            // 
            this.ProgressPanelControl.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.ProgressPanelControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ProgressPanelControl.Location = new System.Drawing.Point(10, 214);
            this.ProgressPanelControl.Name = "ProgressPanelControl";
            this.ProgressPanelControl.Size = new System.Drawing.Size(736, 224);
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
            this.ParamsNavigationPane.RegularSize = new System.Drawing.Size(790, 190);
            this.ParamsNavigationPane.SelectedPage = this.BasicNavigationPage;
            this.ParamsNavigationPane.Size = new System.Drawing.Size(790, 190);
            this.ParamsNavigationPane.TabIndex = 0;
            this.ParamsNavigationPane.Text = "navigationPane1";
            // 
            // BasicNavigationPage
            // 
            this.BasicNavigationPage.Caption = "Básico";
            this.BasicNavigationPage.Controls.Add(this.groupControl1);
            this.BasicNavigationPage.Controls.Add(this.groupControl2);
            this.BasicNavigationPage.Name = "BasicNavigationPage";
            this.BasicNavigationPage.Size = new System.Drawing.Size(703, 130);
            toolTipTitleItem41.Text = "Básico";
            toolTipItem21.LeftIndent = 6;
            toolTipItem21.Text = "Parámetros para la descarga de comprobantes.";
            toolTipTitleItem42.LeftIndent = 6;
            toolTipTitleItem42.Text = "Brightvale Soft";
            superToolTip21.Items.Add(toolTipTitleItem41);
            superToolTip21.Items.Add(toolTipItem21);
            superToolTip21.Items.Add(toolTipSeparatorItem21);
            superToolTip21.Items.Add(toolTipTitleItem42);
            this.BasicNavigationPage.SuperTip = superToolTip21;
            // 
            // XtrasNavigationPage
            // 
            this.XtrasNavigationPage.Caption = "Extras";
            this.XtrasNavigationPage.Controls.Add(this.groupControl5);
            this.XtrasNavigationPage.Controls.Add(this.groupControl4);
            this.XtrasNavigationPage.Name = "XtrasNavigationPage";
            this.XtrasNavigationPage.Size = new System.Drawing.Size(703, 130);
            toolTipTitleItem43.Text = "Extras";
            toolTipItem22.LeftIndent = 6;
            toolTipItem22.Text = "Opciones de importación adicionales (Preconfigurados).";
            toolTipTitleItem44.LeftIndent = 6;
            toolTipTitleItem44.Text = "Brightvale Soft";
            superToolTip22.Items.Add(toolTipTitleItem43);
            superToolTip22.Items.Add(toolTipItem22);
            superToolTip22.Items.Add(toolTipSeparatorItem22);
            superToolTip22.Items.Add(toolTipTitleItem44);
            this.XtrasNavigationPage.SuperTip = superToolTip22;
            // 
            // AdvancedNavigationPage
            // 
            this.AdvancedNavigationPage.Caption = "Avanzados";
            this.AdvancedNavigationPage.Controls.Add(this.groupControl7);
            this.AdvancedNavigationPage.Controls.Add(this.groupControl6);
            this.AdvancedNavigationPage.Name = "AdvancedNavigationPage";
            this.AdvancedNavigationPage.Size = new System.Drawing.Size(703, 130);
            toolTipTitleItem45.Text = "Avanzados";
            toolTipItem23.LeftIndent = 6;
            toolTipItem23.Text = "Opciones de optimización de búsqueda (Preconfigurado).";
            toolTipTitleItem46.LeftIndent = 6;
            toolTipTitleItem46.Text = "Brightvale Soft";
            superToolTip23.Items.Add(toolTipTitleItem45);
            superToolTip23.Items.Add(toolTipItem23);
            superToolTip23.Items.Add(toolTipSeparatorItem23);
            superToolTip23.Items.Add(toolTipTitleItem46);
            this.AdvancedNavigationPage.SuperTip = superToolTip23;
            // 
            // groupControl5
            // 
            this.groupControl5.Controls.Add(this.KeepFilescheckEdit);
            this.groupControl5.Controls.Add(this.OverwriteCheckEdit);
            this.groupControl5.Location = new System.Drawing.Point(3, 3);
            this.groupControl5.Name = "groupControl5";
            this.groupControl5.Size = new System.Drawing.Size(328, 103);
            this.groupControl5.TabIndex = 0;
            this.groupControl5.Text = "Opciones";
            // 
            // groupControl6
            // 
            this.groupControl6.Controls.Add(this.labelControl7);
            this.groupControl6.Controls.Add(this.labelControl3);
            this.groupControl6.Controls.Add(this.DaysSpinEdit);
            this.groupControl6.Controls.Add(this.PartDayInComboBoxEdit);
            this.groupControl6.Location = new System.Drawing.Point(3, 3);
            this.groupControl6.Name = "groupControl6";
            this.groupControl6.Size = new System.Drawing.Size(328, 103);
            this.groupControl6.TabIndex = 0;
            this.groupControl6.Text = "Optimización para emitidos";
            // 
            // groupControl7
            // 
            this.groupControl7.Controls.Add(this.labelControl8);
            this.groupControl7.Controls.Add(this.TryMounthCheckEdit);
            this.groupControl7.Controls.Add(this.PartDayReComboBoxEdit);
            this.groupControl7.Location = new System.Drawing.Point(337, 3);
            this.groupControl7.Name = "groupControl7";
            this.groupControl7.Size = new System.Drawing.Size(328, 103);
            this.groupControl7.TabIndex = 1;
            this.groupControl7.Text = "Optimización para recibidos";
            // 
            // xANC210015
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(790, 599);
            this.Name = "xANC210015";
            this.Text = "Descargar Comprobantes";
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
            ((System.ComponentModel.ISupportInitialize)(this.ReceivedCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.InvoicesCheckEdit.Properties)).EndInit();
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
            ((System.ComponentModel.ISupportInitialize)(this.groupControl5)).EndInit();
            this.groupControl5.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.groupControl6)).EndInit();
            this.groupControl6.ResumeLayout(false);
            this.groupControl6.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl7)).EndInit();
            this.groupControl7.ResumeLayout(false);
            this.groupControl7.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        #endregion
    }
}
