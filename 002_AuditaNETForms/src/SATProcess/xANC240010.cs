/*
 * Lets a user, or an automatic run, pick issued and/or received vouchers, a date range and a
 * complement, then drives a hidden WebBrowser through the SAT CFDI portal to find cancelled
 * vouchers. Load checks the company data, loads the general configuration and opens a portal
 * session through a login dialog, retried up to three times in auto mode. Start writes the chosen
 * parameters into the shared static CLS_SATProcess state and navigates to the portal home page.
 * From then on, each DocumentCompleted reads CLS_SATProcess.CurrentStep and CurrentLink to pick
 * the next navigation: choose a type, query it range by range, return home, then log out. When the
 * step becomes SearchFinished or SearchFailed, results are shown, handed to a child process, or
 * the application exits, and FormClosing refuses to close while any other step is active.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraLayout;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using System.Web;
using System.Collections.Generic;

using System.Security.Cryptography;
using System.Linq;
using System.ComponentModel.Design;
using DevExpress.Data.Filtering;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA;
using static LORVAVEX.EVRERA.GLOBAL;

using System.Diagnostics;
using AuditaNET.Classes;
using AuditaNET.Controls;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core;
using AuditaNET.Forms.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using CFDLib;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using DevExpress.Data;

namespace AuditaNET.Forms.SATProcess
{
    public partial class xANC240010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// Request record, loaded in Start only when SolicitudId is positive; at the end of a
        /// search it decides between launching the report process and exiting the application.
        /// </summary>
        CLS_SolicitudInfo Solicitud = null;
        /// <summary>
        /// When true, Load logs in through the retrying dialog, copies the saved settings into the
        /// editors and clicks Start itself, and the error boxes in Load and CancellValidInProcess
        /// are suppressed.
        /// </summary>
        public bool IsAuto { get; set; }
        /// <summary>
        /// True after construction; while true, the finish path calls ShowResults and the
        /// request-based branches are never reached.
        /// </summary>
        public bool showResult { get; set; }
        /// <summary>
        /// Only a value above zero triggers the request lookup in Start and lets
        /// ShowResultsByDownload launch anything.
        /// </summary>
        public int SolicitudId { get; set; }
        /// <summary>
        /// Only affects the auto-mode login dialog size: 800x600 when true, 5x5 otherwise.
        /// </summary>
        public bool TestMode { get; set; }

        /// <summary>
        /// Never added to the form's controls; every portal navigation of the search goes through
        /// it, and its DocumentCompleted handler advances the steps.
        /// </summary>
        public WebBrowser SatBrowserHide;
        /// <summary>
        /// Created on the first Start pass and handed to the range methods of CLS_SATProcess so
        /// they can report progress.
        /// </summary>
        public ctrlProgress SATProgress;
        /// <summary>
        /// Created lazily by MessageToSplash and disposed by CloseSplash.
        /// </summary>
        private DevExpress.XtraSplashScreen.SplashScreenManager splash;
        /// <summary>
        /// Copied into the progress control. When true, a home-page load with no type left marks
        /// the search finished for a second pass instead of logging out, and ShowResults runs
        /// CancellValidInProcess.
        /// </summary>
        public bool SearchCancelledInProcess { get; set; }
        /// <summary>
        /// Set by DocumentCompleted when the first pass ends with SearchCancelledInProcess on; the
        /// next Start then reuses the existing progress control and clears the shared tables
        /// instead of adding a new control.
        /// </summary>
        public bool SearchingCancelledInProcess { get; set; }


        public xANC240010()
        {
            InitializeComponent();
            // Results are shown in this process by default; callers that run by request can set
            // this to false after construction.
            showResult = true;
        }

        #region Eventos de formulario

        private void xANC210015_Load(object sender, EventArgs e)
        {
            try
            {
                this.FormNameBarStaticItem.Caption = this.Name;
                // Quiet is one of the steps FormClosing accepts, so every Close call made during
                // Load goes through.
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.Quiet;

                #region Datos Empresa
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL _CompaniaBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
                CLS_CompaniaInfo _CompaniaInfo = _CompaniaBAL.GetCompaniaInfo();
                // A missing record and a record with a non-positive Id both count as an
                // unconfigured company.
                bool hasCompany = true;
                if(_CompaniaInfo == null)
                {
                    hasCompany = false;
                }
                else if(_CompaniaInfo.Id <= 0)
                {
                    hasCompany = false;
                }
                if(!hasCompany)
                {
                    MessageBox.Show("Falta configurar datos de esta Empresa", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    this.Close();
                }
                // The label's design-time text holds two placeholders, filled here with the RFC
                // and the business name; formatting the text a second time would find no
                // placeholders left.
                this.CompanyLabelControl.Text = string.Format(this.CompanyLabelControl.Text, _CompaniaInfo.Rfc, _CompaniaInfo.RazonSocial);
                #endregion

                #region Obtener Configuración General
                CLS_GeneralConfig_BAL _GeneralConfig_BAL = new CLS_GeneralConfig_BAL();
                // Kept in shared static state; Start later overwrites its interval and day-part
                // fields.
                CLS_SATProcess.GeneralConfig = _GeneralConfig_BAL.GetGeneralConfigInfo();
                #endregion

                // Both dates default to today; Start later stretches the final date to the last
                // second of its day.
                this.InitialDateEdit.EditValue = DateTime.Today;
                this.FinalDateEdit.EditValue = DateTime.Today;
                
                // Fills the combo from the complements table; selecting index 0 gives Start a
                // value to read even if the user never touches it.
                CLS_SATProcess.VerifyComplementsTable(ComplementsComboBoxEdit);
                
                this.ComplementsComboBoxEdit.SelectedIndex = 0;

                // Auto login loop. For example, if attempts 1 and 2 fail, the loop repeats; if
                // attempt 3 also fails, a mail is sent and the exception thrown here is caught
                // below, which closes the form.
                if(IsAuto)
                {
                    int attempt = 0;
                    bool tryAgain = true;
                    while (tryAgain)
                    {
                        attempt++;
                        bool canClose = true;
                        // A fresh dialog is built for each attempt, and it is told which attempt
                        // number it is running.
                        xANC100013 _xANC100013 = new xANC100013();
                        if(TestMode)
                        {
                            _xANC100013.Size = new Size(800, 600);
                        }
                        else
                        {
                            _xANC100013.Size = new Size(5, 5);
                        }
                        _xANC100013.AttemptLogin = attempt;
                        _xANC100013.ShowDialog();
                        
                        // An attempt succeeds only when the dialog reports no error, exposes a
                        // browser, ends on the portal home page, and that page contains the search
                        // panel element.
                        if(!string.IsNullOrEmpty(_xANC100013.ErrorMessage))
                        {
                            canClose = false;
                        }
                        else
                        {
                            if(_xANC100013.WebBrowserSAT == null)
                            {
                                canClose = false;
                            }
                            else if (_xANC100013.WebBrowserSAT != null)
                            {                                
                                if (_xANC100013.WebBrowserSAT.Url.ToString() != "https://portalcfdi.facturaelectronica.sat.gob.mx/")
                                {
                                    canClose = false;
                                }
                                else if (_xANC100013.WebBrowserSAT != null && _xANC100013.WebBrowserSAT.Document != null && _xANC100013.WebBrowserSAT.Document.GetElementById("ctl00_MainContent_UpnlBusqueda") == null)
                                {
                                    canClose = false;
                                }                               
                            }
                        }                        
                        // The error text is read before Dispose so it can still go into the
                        // failure mail.
                        string loginError = _xANC100013.ErrorMessage;
                        _xANC100013.Dispose();
                        if (!canClose && attempt == 3)
                        {                            
                            SendMailLoginFail(loginError);
                            throw new Exception("No se pudo iniciar sesión en SAT");
                        }
                        if (canClose)
                        {
                            tryAgain = false;
                        }
                    }                   
                }
                else
                {
                    // Interactive mode uses a different login dialog; a null static WebSAT after
                    // it closes means no session, and the form closes.
                    xANC490010 _xANC490010 = new xANC490010();
                    _xANC490010.ShowDialog();
                    if (xANC490010.WebSAT == null)
                    {
                        this.Close();
                    }
                }

                Control.CheckForIllegalCrossThreadCalls = false;

                SatBrowserHide = new WebBrowser();
                // Script errors are suppressed so portal script errors do not raise dialogs while
                // pages load in the background.
                SatBrowserHide.ScriptErrorsSuppressed = true;                                
                SatBrowserHide.DocumentCompleted += new WebBrowserDocumentCompletedEventHandler(SATWebBrowser_DocumentCompleted2);
                // In auto mode the stored settings fill the editors and Start is clicked
                // programmatically, so the search begins without any user input.
                if (IsAuto)
                {
                    this.InvoicesCheckEdit.Checked = CLS_SATProcess.CurrentSettings.SaveInvoice;
                    this.ReceivedCheckEdit.Checked = CLS_SATProcess.CurrentSettings.SaveReceived;
                    this.InitialDateEdit.DateTime = CLS_SATProcess.CurrentSettings.InitialDate;
                    this.FinalDateEdit.DateTime = CLS_SATProcess.CurrentSettings.FinalDate;
                    this.StartBarButtonItem.PerformClick();
                }
            }
            catch(Exception ex)
            {
                // Every load failure is traced; the message box appears only in interactive runs,
                // and the form closes in both cases.
                Trace.TraceError(ex.ToString());
                if (!IsAuto)
                {
                    MessageBox.Show(string.Format("Error al cargar el formulario.{1}Error: {0}", ex.Message, "\n"), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                this.Close();
            }
        }

        private void StartBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Each click builds fresh shared settings from the editors, before validation, so the
            // shared state reflects the editors even when the click is rejected below.
            CLS_SATProcess.CurrentSettings = new CLS_SATProcess_Info();
            CLS_SATProcess.CurrentSettings.SaveInvoice = this.InvoicesCheckEdit.Checked;
            CLS_SATProcess.CurrentSettings.SaveReceived = this.ReceivedCheckEdit.Checked;
            CLS_SATProcess.CurrentSettings.InitialDate = this.InitialDateEdit.DateTime;
            // The final date is moved to the last second of the chosen day, so picking day D gives
            // D 23:59:59 and the whole day falls inside the range.
            CLS_SATProcess.CurrentSettings.FinalDate = this.FinalDateEdit.DateTime.AddDays(1).AddSeconds(-1);
            CLS_SATProcess.CurrentSettings.StartOn = DateTime.Now;
            CLS_SATProcess.CurrentSettings.EndOn = DateTime.Now;
            CLS_SATProcess.CurrentSettings.Complement = string.Empty;
            CLS_SATProcess.CurrentSettings.ProcessUser = gUsuario.Iniciales;           
            // Fixed partitioning values replace whatever the general configuration loaded.
            CLS_SATProcess.GeneralConfig.IntervalDays = 31;
            CLS_SATProcess.GeneralConfig.TryMonth = true;
            CLS_SATProcess.GeneralConfig.PartDay1 = 1;
            CLS_SATProcess.GeneralConfig.PartDay2 = 1;

            if (!this.InvoicesCheckEdit.Checked && !this.ReceivedCheckEdit.Checked)
            {
                MessageBox.Show("Seleccione el tipo de comprobante", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            
            // Compares the raw editor dates, before the end-of-day extension above.
            if(this.InitialDateEdit.DateTime > this.FinalDateEdit.DateTime)
            {
                MessageBox.Show("La fecha inicial no puede ser mayor a la fecha final", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            // The combo value "-1" means nothing was chosen and is rejected; "0" means not
            // applicable and is stored as empty, so all complements are searched.
            CLS_SATProcess.CurrentSettings.Complement = CLS_SATProcess.GetValueFromCombo(ComplementsComboBoxEdit, ComplementsComboBoxEdit.Text);
            if(CLS_SATProcess.CurrentSettings.Complement == "-1")
            {
                MessageBox.Show("Seleccione el complemento a buscar o seleccione NO APLICA para encontrar todos", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            if (CLS_SATProcess.CurrentSettings.Complement == "0")
            {
                CLS_SATProcess.CurrentSettings.Complement = string.Empty;
            }

            // Shared flags and table schemas are prepared before any navigation; the two Times500
            // lists are reset so ShowResults reports only this run's overflow periods.
            CLS_SATProcess.SearchCancelled = true;
            CLS_SATProcess.VerifySATProcessCFDIColumns();
            CLS_SATProcess.VerifySATProcessCANCColumns();
            CLS_SATProcess.VerifyCANCEnProcesoColumns();
            CLS_SATProcess.Times500Invoices = string.Empty;
            CLS_SATProcess.Times500Received = string.Empty;
            // On the first pass a progress control is added. SearchBothCFDIType compares the two
            // checkboxes: because at least one is checked by now, equality can only mean both are
            // checked.
            if (!SearchingCancelledInProcess)
            {
                SATProgress = new ctrlProgress(CLS_SATProcess.CurrentSettings.Id, CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate);
                SATProgress.SearchCancelled = true;
                SATProgress.SearchBothCFDIType = (this.InvoicesCheckEdit.Checked == this.ReceivedCheckEdit.Checked);
                SATProgress.SearchCancelledInProcess = SearchCancelledInProcess;
                SATProgress.Dock = DockStyle.Top;
                this.ProgressPanelControl.Controls.Add(SATProgress);
            }
            else
            {
                // On the second pass the shared type, range and month tables are cleared so
                // nothing from the previous pass is reused.
                CLS_SATProcess.CFDITypeSelected.Rows.Clear();
                CLS_SATProcess.AllRanks.Rows.Clear();                
                if (CLS_SATProcess.MonthsOfReceived != null && CLS_SATProcess.MonthsOfReceived.Rows.Count > 0)
                {
                    CLS_SATProcess.MonthsOfReceived.Rows.Clear();
                }
            }


            // Parameters stay locked during the search; only the second-pass path in
            // DocumentCompleted re-enables Start.
            this.StartBarButtonItem.Enabled = false;
            this.ParamsNavigationPane.Enabled = false;

            // Queues the checked types; SearchCFDI later takes the current one through
            // GetNextType.
            if(this.InvoicesCheckEdit.Checked)
            {
                CLS_SATProcess.AddCFDIType(CLS_SATProcess.CFDIType.Invoice);
            }
            if (this.ReceivedCheckEdit.Checked)
            {
                CLS_SATProcess.AddCFDIType(CLS_SATProcess.CFDIType.Received);
            }

            // Step and link must be set before Navigate, because DocumentCompleted compares both
            // to decide what the loaded page means.
            CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.GoToSelectCFDIType;
            CLS_SATProcess.CurrentLink = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
            SatBrowserHide.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/");

            // The request lookup runs after navigation has started; on failure Solicitud stays
            // null, which only disables the request-based finish branches.
            try
            {
                if(SolicitudId > 0)
                {
                    CLS_Solicitud_BAL _CLS_Solicitud_BAL = new CLS_Solicitud_BAL();
                    Solicitud = _CLS_Solicitud_BAL.GetEntityObject(SolicitudId);
                }
            }
            catch(Exception)
            {
                //No hacemos nada, no detiene el proceso
            }
        }

        /// <summary>
        /// State machine for the search. GoToSelectCFDIType on the home page with a type pending
        /// calls SearchCFDI; with none pending it either prepares a second pass or logs out.
        /// IntoSelectCFDIType dispatches to GetInvoices or GetReceived by link and type, and Logout
        /// becomes SearchFinished.
        /// </summary>
        private void SATWebBrowser_DocumentCompleted2(object sender, WebBrowserDocumentCompletedEventArgs e)
        {           
            try
            {
                // A load without a document changes nothing, so the step waits for the next
                // completion.
                if(SatBrowserHide.Document == null)
                {
                    return;
                }

                if (CLS_SATProcess.CurrentStep==CLS_SATProcess.SATStep.GoToSelectCFDIType)
                {
                    if (CLS_SATProcess.CurrentLink == "https://portalcfdi.facturaelectronica.sat.gob.mx/" && CLS_SATProcess.CanFindCFDIType())
                    {
                        this.SearchCFDI();
                    }
                    else if (this.SearchCancelledInProcess && !this.SearchingCancelledInProcess)
                    {
                        CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.SearchFinished;
                        SearchingCancelledInProcess = true;
                    }
                    else
                    {
                        CloseSessionSAT();
                    }
                }
                else if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.IntoSelectCFDIType)
                {
                    if (CLS_SATProcess.CurrentLink == "https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx/" && CLS_SATProcess.CurrentCFDIType == CLS_SATProcess.CFDIType.Invoice)
                    {
                        GetInvoices();
                    }
                    if (CLS_SATProcess.CurrentLink == "https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx/" && CLS_SATProcess.CurrentCFDIType == CLS_SATProcess.CFDIType.Received)
                    {
                        GetReceived();
                    }
                }
                else if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.Logout)
                {
                    if(CLS_SATProcess.CurrentLink == "https://cfdiau.sat.gob.mx/nidp/lofc.jsp")
                    {
                        CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.SearchFinished;
                    }
                }
            }
            catch(Exception _Error)
            {
                // Any exception becomes SearchFailed, and its message is stored in Comments for
                // the error box below.
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.SearchFailed;
                CLS_SATProcess.CurrentSettings.Comments = _Error.Message;
            }
            finally
            {
                // The finally block runs after every completion, so finish handling happens on
                // whichever load sets the final step.
                if(CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFinished)
                {
                    CLS_SATProcess.CurrentSettings.Comments = string.Empty;
                    // Only a finish reached through logout shows results; a finish set for a
                    // second pass leaves the link on the home page and goes to the branch below.
                    if (CLS_SATProcess.CurrentLink == "https://cfdiau.sat.gob.mx/nidp/lofc.jsp")
                    {
                        if (showResult)
                        {
                            ShowResults();
                        }
                        else if(Solicitud != null && Solicitud.VerReporte)
                        {
                            ShowResultsByDownload(SolicitudId);
                        }
                        else if(Solicitud != null && Solicitud.Id > 0)
                        {
                            Application.Exit();
                        }
                    }
                    else if (this.SearchingCancelledInProcess)
                    {
                        // Start is re-enabled and clicked again, and this time takes its
                        // second-pass branch because SearchingCancelledInProcess is now true.
                        CLS_SATProcess.SearchCancelledInProcess = true;
                        this.StartBarButtonItem.Enabled = true;
                        this.StartBarButtonItem.PerformClick();
                    }
                }

                if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFailed)
                {
                    // This error box is shown in auto mode too, before results are shown or handed
                    // off.
                    MessageBox.Show(string.Format("Error durante la búsqueda, el proceso se detendrá.{1}Error: {0}", CLS_SATProcess.CurrentSettings.Comments, "\n"), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    if (showResult)
                    {
                        ShowResults();
                    }
                    else if (Solicitud != null && Solicitud.VerReporte)
                    {
                        ShowResultsByDownload(SolicitudId);
                    }
                }
            }
        }

        /// <summary>
        /// A non-empty result from SelectByDate stops the method before any range is set up or any
        /// navigation happens.
        /// </summary>
        private void GetInvoices()
        {
            CLS_SATProcess.CurrentCFDIType = CLS_SATProcess.CFDIType.Invoice;
            CLS_SATProcess _CLS_SATProcess = new CLS_SATProcess();            
            if (!string.IsNullOrEmpty(CLS_SATProcess.SelectByDate(SatBrowserHide)))
            {
                return;
            }            
            // Ranges are initialised only while the click-limit flag is clear; when it is set, the
            // ranges already stored are carried on instead.
            if(!CLS_SATProcess.ExpiredNumClickSearch)
            {
                CLS_SATProcess.SetInitialsRanksInvoice(CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate, CLS_SATProcess.CFDIType.Invoice);
            }                        
            _CLS_SATProcess.NextRankInvoice(SatBrowserHide, SATProgress);
            
            // If the flag is still clear after the next range, issued vouchers are marked finished
            // and the browser returns home, where DocumentCompleted picks the next type.
            if (!CLS_SATProcess.ExpiredNumClickSearch)
            {
                CLS_SATProcess.SetCFDITypeAsFinished(CLS_SATProcess.CFDIType.Invoice);
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.GoToSelectCFDIType;
                CLS_SATProcess.CurrentLink = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
                SatBrowserHide.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/");
            }            
        }

        /// <summary>
        /// Same flow as GetInvoices for received vouchers, using the separate click-limit flag for
        /// received vouchers.
        /// </summary>
        private void GetReceived()
        {
            CLS_SATProcess.CurrentCFDIType = CLS_SATProcess.CFDIType.Received;
            CLS_SATProcess _CLS_SATProcess = new CLS_SATProcess();            
            if (!string.IsNullOrEmpty(CLS_SATProcess.SelectByDate(SatBrowserHide)))
            {
                return;
            }
            if (!CLS_SATProcess.ExpiredNumClickSearchReceived)
            {
                CLS_SATProcess.SetInitialsRanksReceived(CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate, CLS_SATProcess.CFDIType.Received);
            }
            _CLS_SATProcess.NextRankReceived(SatBrowserHide, SATProgress);
            if (!CLS_SATProcess.ExpiredNumClickSearchReceived)
            {
                CLS_SATProcess.SetCFDITypeAsFinished(CLS_SATProcess.CFDIType.Received);
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.GoToSelectCFDIType;
                CLS_SATProcess.CurrentLink = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
                SatBrowserHide.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/");
            }
        }

        /// <summary>
        /// Points the link at the query page of the chosen type and sets IntoSelectCFDIType, so the
        /// next load of that page dispatches to GetInvoices or GetReceived.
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

        /// <summary>
        /// The stored link is the logout landing page, not the address navigated to; because
        /// DocumentCompleted checks CurrentLink rather than the browser's address, the first
        /// completion after this marks the search finished.
        /// </summary>
        private void CloseSessionSAT()
        {
            CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.Logout;
            CLS_SATProcess.CurrentLink = "https://cfdiau.sat.gob.mx/nidp/lofc.jsp";
            SatBrowserHide.Navigate(string.Format("{0}{1}", "https://portalcfdi.facturaelectronica.sat.gob.mx/", "/logout.aspx?salir=y"));
        }

        /// <summary>
        /// Each overflow list loses its final character before it is put into the message text.
        /// </summary>
        private void ShowResults()
        {
            string msgerrorMas500 = string.Empty;
            if (!string.IsNullOrEmpty(CLS_SATProcess.Times500Invoices))
            {
                msgerrorMas500 = msgerrorMas500 + "Mas de 500 comprobantes emitidos en " + CLS_SATProcess.Times500Invoices.Substring(0, CLS_SATProcess.Times500Invoices.Length - 1) + " .No se pueden verificar.";
            }
            if (!string.IsNullOrEmpty(CLS_SATProcess.Times500Received))
            {
                msgerrorMas500 = msgerrorMas500 + " Mas de 500 comprobantes recibidos en " + CLS_SATProcess.Times500Received.Substring(0, CLS_SATProcess.Times500Received.Length - 1) + " .No se pueden verificar.";
            }
            if (this.SearchCancelledInProcess)
            {
                CancellValidInProcess();
            }

            // The report is launched only in interactive runs; Close then succeeds because the
            // step is already finished or failed.
            if (!IsAuto)
            {
                CLS_SATProcess.LaunchReportCancelled(StadisticsString(CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate, CLS_SATProcess.CurrentSettings.StartOn, DateTime.Now, CLS_SATProcess.AmountUUIDsCancelled, CLS_SATProcess.AmountUUIDsInvoicesCancelled, CLS_SATProcess.AmountUUIDsReceivedCancelled));
            }
            this.Close();
        }

        /// <summary>
        /// Goes through the documents still in process and collects those to be marked cancelled.
        /// Any failure is logged and, in interactive runs, shown, and the splash is always closed.
        /// </summary>
        private void CancellValidInProcess()
        {
            try
            {
                // Runs only when the in-process table exists and has rows; the splash counts
                // progress as "Comprobante i de n".
                if(CLS_SATProcess.CANCEnProceso != null && CLS_SATProcess.CANCEnProceso.Rows.Count > 0)
                {
                    MessageToSplash("Vigentes-EnProceso...", string.Empty);

                    LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL _CLS_ComprobanteBAL = new LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL();
                    List<string[]> UUIDsToChange = new List<string[]>();
                    int _i = 0;
                    foreach (DataRow row in CLS_SATProcess.CANCEnProceso.Rows)
                    {
                        MessageToSplash("Vigentes-EnProceso...", string.Format("Comprobante {0} de {1}", ++_i, CLS_SATProcess.CANCEnProceso.Rows.Count));
                        // DoEvents lets the splash repaint while the loop runs on the UI thread.
                        Application.DoEvents();
                        string _status = string.Empty;
                        if (_status == "CANCELADO")
                        {
                            UUIDsToChange.Add(new string[2] { row["UUID"].ToString(), _status });
                        }
                    }
                    MessageToSplash("Actualizando Estatus...", "Espere un momento...");
                    // All collected UUID and status pairs go to the data layer in a single call
                    // with a fixed note.
                    LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess.CLS_SATProcess_DAL.SetStatusByUUIDs(UUIDsToChange, "Estatus inconsistente por SAT");
                }
            }
            catch (Exception ex)
            {
                Trace.TraceError(ex.ToString());
                if (!IsAuto)
                {
                    MessageBox.Show(string.Format("Error al validar comprobantes en proceso.{1}Error: {0}", ex.Message, "\n"), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }

            }
            finally
            {
                CloseSplash();
            }
        }

        /// <summary>
        /// Creates the splash manager once, shows the wait form if it is hidden, then updates both
        /// texts, so repeated calls only refresh the caption and description.
        /// </summary>
        private void MessageToSplash(string _caption, string _description)
        {
            if (splash == null)
            {
                splash = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(LORVAVEX.MINETRA.WinForms.WaitForm1), false, false);
            }

            if (!splash.IsSplashFormVisible)
            {
                splash.ShowWaitForm();
            }
            splash.SetWaitFormCaption(_caption);
            splash.SetWaitFormDescription(_description);
        }
        
        /// <summary>
        /// Closes the wait form if it is visible, then disposes the manager.
        /// </summary>
        private void CloseSplash()
        {
            if (splash != null)
            {
                if (splash.IsSplashFormVisible)
                {
                    splash.CloseWaitForm();
                }
                splash.Dispose();
            }
        }

        /// <summary>
        /// Starts AuditaNET.exe from the startup folder with the quoted login and password, the
        /// mode tag ANCP and the request id, in a hidden window, then closes this form; an id of
        /// zero or less does nothing.
        /// </summary>
        private void ShowResultsByDownload(int num_doc)
        {
            if (num_doc > 0)
            {
                Process myProcess = new Process();
                myProcess.StartInfo.FileName = System.IO.Path.Combine(Application.StartupPath, "AuditaNET.exe");
                string vargs = string.Format("{0} {1} {2} {3}", QuoteArgument(gUsuario.Login), QuoteArgument(gUsuario.Password), "ANCP", num_doc);
                myProcess.StartInfo.Arguments = vargs;

                myProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden; //Comentar estás linea para ver la ventana
                myProcess.StartInfo.WorkingDirectory = Environment.CurrentDirectory;

                myProcess.Start();

                this.Close();
            }
        }

        /// <summary>
        /// Quotes a value for a Windows command line. Backslashes are doubled only before a quote
        /// or at the end. For example, a\"b becomes "a\\\"b" (three backslashes: one pair plus one
        /// to escape the quote), and dir\ becomes "dir\\"; null or empty becomes "".
        /// </summary>
        private static string QuoteArgument(string value)
        {
            if (string.IsNullOrEmpty(value))
            {
                return "\"\"";
            }
            System.Text.StringBuilder builder = new System.Text.StringBuilder("\"");
            int backslashes = 0;
            foreach (char c in value)
            {
                if (c == '\\')
                {
                    backslashes++;
                    continue;
                }
                if (c == '"')
                {
                    builder.Append('\\', backslashes * 2 + 1);
                }
                else
                {
                    builder.Append('\\', backslashes);
                }
                backslashes = 0;
                builder.Append(c);
            }
            builder.Append('\\', backslashes * 2);
            builder.Append('"');
            return builder.ToString();
        }
        
        private string StadisticsString(DateTime StartDate, DateTime EndDate, DateTime StartTime, DateTime EndTime, int FoundTotal, int FoundIssued, int FoundReceived)
        {
            try
            {
                // Seven fields joined by asterisks. Spaces become underscores and slashes become
                // dashes, so a short date such as d/M/yyyy turns into d-M-yyyy and the space
                // inside each time stamp turns into an underscore.
                return string.Format("{0}*{1}*{2}*{3}*{4}*{5}*{6}", StartDate.ToShortDateString(), EndDate.ToShortDateString(), StartTime.ToString("yyyy-MM-dd H:mm:ss"), EndTime.ToString("yyyy-MM-dd H:mm:ss"), FoundTotal.ToString(), FoundIssued.ToString(), FoundReceived.ToString()).Replace(" ", "_").Replace("/", "-").Trim();
            }
            catch (Exception ex)
            {
                // Rethrows with the method name prefixed to the message.
                throw new Exception(string.Format("StadisticsString: {0}", ex.Message));
            }
        }
        #endregion

        private void xANC210015_FormClosing(object sender, FormClosingEventArgs e)
        {
            bool canClose = false;
            // Closing is allowed only in Quiet, SearchFinished or SearchFailed; in any other step
            // the close is cancelled with a message, including the automatic closes made by the
            // result methods.
            if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.Quiet || CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFinished || CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFailed)
            {
                canClose = true;
            }

            if (!canClose)
            {
                MessageBox.Show("No puede detener el proceso en este momento. [En ejecución]", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                e.Cancel = true;
            }
        }

        private void SendMailLoginFail(string msg)
        {
            try
            {
                CLS_EstuderConfigurationInfo conf_mail_info = new CLS_EstuderConfigurationInfo();
                CLS_ClientConfiguration _CLS_ClientConfiguration = new CLS_ClientConfiguration();
                conf_mail_info = _CLS_ClientConfiguration.GetConfig();

                // A mail is sent only when the SMTP login is non-empty and differs from one fixed
                // excluded account.
                if (conf_mail_info.SmtpLogin != "rallenia@gmail.com" && !string.IsNullOrEmpty(conf_mail_info.SmtpLogin))
                {
                    #region DATOS_EMAIL
                    char[] delimitersEmail = { ',', ';' };
                    // Recipients are the SMTP login followed by each entry of the administrator
                    // field, split on commas and semicolons.
                    List<string> email_adic = new List<string>();
                    email_adic.Add(conf_mail_info.SmtpLogin);
                    if (conf_mail_info.AdministratorEmail.Split(delimitersEmail).Length > 0)
                    {
                        foreach (string email_admin in conf_mail_info.AdministratorEmail.Split(delimitersEmail))
                        {
                            email_adic.Add(email_admin);
                        }
                    }
                    List<string> addiresses = email_adic;
                    #endregion
                    LORVAVEX.EVRERA.BusinessLayer.CLS_Email.SendEmailMessage(conf_mail_info.SmtpServer, conf_mail_info.SmtpPort, conf_mail_info.SmtpLogin, conf_mail_info.SmtpPass,
                    conf_mail_info.SmtpLogin, string.Format("AuditaNet - {0}", CONFIG.ProjectName), addiresses, "Proceso Automático", msg, false, true, null, conf_mail_info.SmtpSSL);
                }
            }
            catch (Exception ex)
            {
                // Any failure is rethrown with the method name prefixed; when called from Load,
                // this exception replaces the login one and is handled by Load's catch.
                throw new Exception(string.Format("SendMailLoginFail: {0}", ex.Message));
            }
        }
    }
}
