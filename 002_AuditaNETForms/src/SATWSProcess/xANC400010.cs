using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraBars.Ribbon;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using AuditaNET.Classes;
using AuditaNET.Controls;
using AuditaNET.Forms.SATProcess;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

namespace AuditaNET.Forms.SATWSProcess
{
    public partial class xANC400010 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Read only in the DocumentCompleted finally block, where a true value replaces the
        /// finished-run comment with a user-stop message.
        /// </summary>
        private bool IsCancelledByUser = false;
        /// <summary>
        /// Set by the caller; selects the three-attempt automatic login in Load, auto-clicks Start
        /// after setup, and suppresses the completion message box in SaveAnalysis.
        /// </summary>
        public bool IsAuto { get; set; }

        /// <summary>
        /// Created in Load and never shown; every portal navigation goes through it, and its
        /// DocumentCompleted event advances the step machine.
        /// </summary>
        public WebBrowser SatBrowserHide = null;
        /// <summary>
        /// Passed through to NextRankInvoice and NextRankReceived; this form never assigns it.
        /// </summary>
        public ctrlProgress SATProgress = null;
        /// <summary>
        /// When true, Load skips both login paths and continues with whatever session already
        /// exists.
        /// </summary>
        public bool RetryProcess { get; set; }

        private double ProgressAmount;
        private double ProgressCounter;

        public xANC400010()
        {
            InitializeComponent();
            this.FormNameBarStaticItem.Caption = this.Name;
        }
        #region "CHECK"
        /// <summary>
        /// Método para obtener los comprobantes emitidos de acuerdo a una fecha
        /// </summary>
        private void GetInvoices()
        {
            // CurrentCFDIType is static and is set before anything else, so the IntoSelectCFDIType
            // dispatch, which checks it, sends the next page load back to this method.
            CLS_SATProcess.CurrentCFDIType = CLS_SATProcess.CFDIType.Invoice;

            CLS_SATProcess searchCFDI = new CLS_SATProcess();

            // A non-empty result from SelectByDate reloads CurrentLink and keeps the step at
            // IntoSelectCFDIType, so the next completed load re-enters this method for another
            // try; an empty result continues with the range search.
            if (!string.IsNullOrEmpty(CLS_SATProcess.SelectByDate(SatBrowserHide)))
            {
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.IntoSelectCFDIType;
                SatBrowserHide.Navigate(CLS_SATProcess.CurrentLink);
            }
            else
            {
                // While ExpiredNumClickSearch is set, the initial ranges are not rebuilt, so the
                // ranges CLS_SATProcess already holds are kept for NextRankInvoice.
                if (!CLS_SATProcess.ExpiredNumClickSearch)
                {
                    CLS_SATProcess.SetInitialsRanksInvoice(CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate, CLS_SATProcess.CFDIType.Invoice);
                }

                searchCFDI.NextRankInvoice(SatBrowserHide, SATProgress);

                // Only when the flag is still clear after the search is Invoice marked finished
                // and the browser sent back to the portal home with step GoToSelectCFDIType, where
                // the dispatcher picks the next type or logs out; otherwise this method starts no
                // navigation.
                if (!CLS_SATProcess.ExpiredNumClickSearch)
                {
                    CLS_SATProcess.SetCFDITypeAsFinished(CLS_SATProcess.CFDIType.Invoice);

                    CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.GoToSelectCFDIType;
                    CLS_SATProcess.CurrentLink = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
                    SatBrowserHide.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/");
                }
            }
        }
        /// <summary>
        /// Método para obtener los comprobantes recibidos de acuerdo a una fecha
        /// </summary>
        private void GetReceived()
        {
            CLS_SATProcess.CurrentCFDIType = CLS_SATProcess.CFDIType.Received;

            CLS_SATProcess searchCFDI = new CLS_SATProcess();

            if (!string.IsNullOrEmpty(CLS_SATProcess.SelectByDate(SatBrowserHide)))
            {
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.IntoSelectCFDIType;
                SatBrowserHide.Navigate(CLS_SATProcess.CurrentLink);
            }
            else
            {
                // Same flow as GetInvoices, but it uses the received flag, the received range
                // setup and NextRankReceived, and finishes the Received type.
                if (!CLS_SATProcess.ExpiredNumClickSearchReceived)
                {
                    CLS_SATProcess.SetInitialsRanksReceived(CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate, CLS_SATProcess.CFDIType.Received);
                }

                searchCFDI.NextRankReceived(SatBrowserHide, SATProgress);

                if (!CLS_SATProcess.ExpiredNumClickSearchReceived)
                {
                    CLS_SATProcess.SetCFDITypeAsFinished(CLS_SATProcess.CFDIType.Received);

                    CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.GoToSelectCFDIType;
                    CLS_SATProcess.CurrentLink = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
                    SatBrowserHide.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/");
                }
            }
        }
        /// <summary>
        /// Método que navega a la página de emitidos o recibidos
        /// </summary>
        private void SearchCFDI()
        {
            // GetNextType picks the next registered type. Invoice maps to the issuer query page
            // and Received to the receiver page. If neither matches, CurrentLink keeps its
            // previous value, and neither branch of the IntoSelectCFDIType dispatch will match it.
            CLS_SATProcess.CurrentCFDIType = CLS_SATProcess.GetNextType();

            if (CLS_SATProcess.CurrentCFDIType == CLS_SATProcess.CFDIType.Invoice)
            {
                CLS_SATProcess.CurrentLink = "https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx/";
            }
            if (CLS_SATProcess.CurrentCFDIType == CLS_SATProcess.CFDIType.Received)
            {
                CLS_SATProcess.CurrentLink = "https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx/";
            }

            // The step must be set before Navigate, because DocumentCompleted reads it as soon as
            // the page finishes loading.
            CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.IntoSelectCFDIType;
            SatBrowserHide.Navigate(CLS_SATProcess.CurrentLink);
        }
        /// <summary>
        /// Método que realiza la importación una vez que concluyó la descarga
        /// </summary>
        private void ExecuteImport()
        {
            // Nothing is imported here. The 5000 ms timer runs SaveAnalysis from a later
            // message-loop tick, after the DocumentCompleted handler that called this method has
            // returned.
            ResultTimer.Enabled = true;
            ResultTimer.Start();
        }
        /// <summary>
        /// Builds the day list from the date editors rather than from CurrentSettings. For each day
        /// and each checked type it counts the matching dtMetadata rows, sets MasQuinientos, saves
        /// the record and advances the progress bar. It then re-enables Start and closes the form.
        /// </summary>
        public void SaveAnalysis()
        {
            List<CLS_SatCfdiDiarioInfo> arrDays = CLS_SatCfdiDiario_BAL.GetDaysFromRank(InitialDateEdit.DateTime, FinalDateEdit.DateTime);

            CLS_SatCfdiDiario_BAL BAL = new CLS_SatCfdiDiario_BAL();

            string[] arr500Received = new string[] { };
            string[] arr500Invoices = new string[] { };

            // Times500Invoices and Times500Received are comma-separated time lists. When null or
            // empty, the arrays stay empty and the day scans below do nothing; empty pieces, such
            // as the one after a trailing comma, are skipped at the IsNullOrEmpty check.
            if (!string.IsNullOrEmpty(CLS_SATProcess.Times500Received))
            { arr500Received = CLS_SATProcess.Times500Received.Split(','); }
            if (!string.IsNullOrEmpty(CLS_SATProcess.Times500Invoices))
            { arr500Invoices = CLS_SATProcess.Times500Invoices.Split(','); }

            #region Proceso para SAT

            int contadorLiteral = 0;
            foreach (CLS_SatCfdiDiarioInfo diaInfo in arrDays)
            {
                if (InvoicesCheckEdit.Checked)
                {

                    diaInfo.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Emitido;
                    // The window runs from Fecha to one second before the next day, so a Fecha at
                    // midnight covers 00:00:00 through 23:59:59 of that day. A row counts as
                    // issued when RFCEmisor equals the company RFC.
                    var rows = CLS_SATProcess.dtMetadata.Select(string.Format("FechaEmision>='{0}' AND FechaEmision<='{1}' AND RFCEmisor='{2}'", diaInfo.Fecha, diaInfo.Fecha.AddDays(1).AddSeconds(-1), CLS_SATProcess.CompanyInfo.Rfc));
                    diaInfo.Cantidad = rows != null ? rows.Length : 0;

                    if (arr500Invoices != null && arr500Invoices.Length > 0)
                    {
                        foreach (String hora50 in arr500Invoices)
                        {
                            if (!string.IsNullOrEmpty(hora50))
                            {
                                DateTime hora = Convert.ToDateTime(hora50);
                                // The first listed time that falls inside the day's window sets
                                // MasQuinientos and ends the scan for that day.
                                if (hora >= diaInfo.Fecha && hora <= diaInfo.Fecha.AddDays(1).AddSeconds(-1))
                                {
                                    diaInfo.MasQuinientos = true; break;
                                }
                            }
                        }
                    }
                    // After a SearchFailed run, only days with at least one matching row are
                    // saved. In every other case each day is saved, including zero counts.
                    if (CLS_SATProcess.CurrentStep != CLS_SATProcess.SATStep.SearchFailed || diaInfo.Cantidad > 0)
                    {
                        BAL.Save(diaInfo);
                    }
                }

                // The same diaInfo object is reused for the received pass, so MasQuinientos is
                // cleared before the received ranges are checked for the record saved below.
                if (ReceivedCheckEdit.Checked)
                {
                    diaInfo.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Recibido;
                    diaInfo.MasQuinientos = false;
                    // Received requires RFCReceptor to be the company and RFCEmisor not to be the
                    // company. A comprobante the company issued to itself is therefore counted
                    // only under Emitido.
                    var rows = CLS_SATProcess.dtMetadata.Select(string.Format("FechaEmision>='{0}' AND FechaEmision<='{1}' AND RFCReceptor='{2}' AND RFCEmisor<>'{2}'", diaInfo.Fecha, diaInfo.Fecha.AddDays(1).AddSeconds(-1), CLS_SATProcess.CompanyInfo.Rfc));
                    diaInfo.Cantidad = rows != null ? rows.Length : 0;

                    if (arr500Received != null && arr500Received.Length > 0)
                    {
                        foreach (String hora50 in arr500Received)
                        {
                            if (!string.IsNullOrEmpty(hora50))
                            {
                                DateTime hora = Convert.ToDateTime(hora50);
                                if (hora >= diaInfo.Fecha && hora <= diaInfo.Fecha.AddDays(1).AddSeconds(-1))
                                {
                                    diaInfo.MasQuinientos = true; break;
                                }
                            }
                        }
                    }
                    if (CLS_SATProcess.CurrentStep != CLS_SATProcess.SATStep.SearchFailed || diaInfo.Cantidad > 0)
                    {
                        BAL.Save(diaInfo);
                    }
                }

                // Progress is measured in days. The 500 ms sleep blocks the UI thread on every
                // iteration, so a 31-day range adds about 15.5 seconds.
                contadorLiteral++;
                IncrementProgress(contadorLiteral, diaInfo.Fecha.ToString(), arrDays.Count);
                System.Threading.Thread.Sleep(500);
            }
            #endregion
            #region Cierre de proceso

            // ExecuteImport is reached only when the step is SearchFinished or SearchFailed, and
            // FormClosing allows both, so this Close is not cancelled.
            this.startbarButtonItem.Enabled = true;
            IncrementProgress(arrDays.Count, "COMPLETADO", arrDays.Count);
            if (!IsAuto) { MessageBox.Show("Proceso finalizado correctamente", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information); }
            this.Close();
            #endregion
        }
        /// <summary>
        /// Método para construir array de fechas a ser analizadas por metadatos
        /// </summary>
        /// <returns></returns>
        public List<CLS_SatCfdiDiarioInfo> BuiltArrayDates()
        {
            // Returns one entry per day from InitialDate up to, but not including, FinalDate; for
            // example, day D to day D+3 yields D, D+1 and D+2. Equal or reversed dates return null
            // rather than an empty list. The loop stops only on reaching FinalDate exactly, so
            // both values need the same time of day.
            try
            {
                DateTime InitialDate = InitialDateEdit.DateTime;
                DateTime FinalDate = FinalDateEdit.DateTime;
                List<CLS_SatCfdiDiarioInfo> arrDates = new List<CLS_SatCfdiDiarioInfo>();


                if (InitialDate < FinalDate)
                {
                    for (DateTime date = InitialDate; date != FinalDate; date = date.AddDays(1))
                    {
                        arrDates.Add(new CLS_SatCfdiDiarioInfo() { Fecha = date });
                    }
                    return arrDates;
                }
                return null;
            }
            catch (Exception ex)
            {
                // Only the message is carried over, prefixed with the method name.
                throw new Exception(String.Format("BuiltArrayDates: {0}", ex.Message));
            }
        }
        /// <summary>
        /// The percentage is i/total*100; for example, 10 of 40 shows 25. The uuid text is shown in
        /// brackets, and SaveAnalysis passes the day's date or "COMPLETADO". DoEvents lets the bar
        /// and label repaint while SaveAnalysis holds the UI thread.
        /// </summary>
        private void IncrementProgress(int i, string uuid, int total)
        {
            GralProgressBarControl.EditValue = Convert.ToDouble((double)i / (double)total * 100);
            ImportLabelControl.Text = string.Format("Progreso de Importación {0} de {1} [{2}]", i, total, uuid);
            System.Windows.Forms.Application.DoEvents();
        }
        /// <summary>
        /// Método para cerrar la sesión del SAT para evitar errores
        /// </summary>
        private void CloseSessionSAT()
        {
            // CurrentLink is set to the address expected after logout, not the one navigated to.
            // The Logout case compares CurrentLink rather than the loaded URL, so the first
            // completed document after this call marks the search finished. Because the step is
            // Logout, the session-expiry check lets the authentication page through.
            CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.Logout;
            CLS_SATProcess.CurrentLink = "https://cfdiau.sat.gob.mx/nidp/lofc.jsp";
            SatBrowserHide.Navigate(string.Format("{0}{1}", "https://portalcfdi.facturaelectronica.sat.gob.mx/", "/logout.aspx?salir=y"));
        }
        #endregion
        #region "EVENTOS"

        private void ResultTimer_Tick(object sender, EventArgs e)
        {
            // Stopped first so that SaveAnalysis runs once; SaveAnalysis ends by closing the form.
            ResultTimer.Stop();
            SaveAnalysis();
        }
        private void xANC400010_Load(object sender, EventArgs e)
        {
            try
            {
                this.FormNameBarStaticItem.Caption = this.Name;


                // Quiet is one of the steps FormClosing accepts, so the Close calls on the
                // validation failures below are not blocked.
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.Quiet;

                CLS_CompaniaBAL cSATNBC = new CLS_CompaniaBAL();
                CLS_SATProcess.CompanyInfo = cSATNBC.GetCompaniaInfo();
                bool irAdelante = true;
                if (CLS_SATProcess.CompanyInfo == null) { irAdelante = false; }
                if (!irAdelante)
                {
                    MessageBox.Show("Falta configurar datos de la Empresa", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    this.Close();
                    return;
                }

                CLS_GeneralConfig_BAL BAL = new CLS_GeneralConfig_BAL();
                CLS_SATProcess.GeneralConfig = BAL.GetGeneralConfigInfo();
                bool irAdelante2 = true;
                if (CLS_SATProcess.GeneralConfig == null) { irAdelante2 = false; }
                // The configuration must exist, have an Id above zero and have a non-empty
                // ContrasenaSAT.
                if (CLS_SATProcess.GeneralConfig != null && CLS_SATProcess.GeneralConfig.Id <= 0) { irAdelante2 = false; }
                if (CLS_SATProcess.GeneralConfig != null && string.IsNullOrEmpty(CLS_SATProcess.GeneralConfig.ContrasenaSAT)) { irAdelante2 = false; }
                if (!irAdelante2)
                {
                    MessageBox.Show("Falta guardar la configuración general", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    this.Close();
                    return;
                }

                // The designer text holds {0} and {1} placeholders, which are filled with the RFC
                // and RazonSocial. Formatting again on a later load would find no placeholders
                // left.
                CompanyLabelControl.Text = string.Format(CompanyLabelControl.Text, CLS_SATProcess.CompanyInfo.Rfc, CLS_SATProcess.CompanyInfo.RazonSocial);

                // The optimisation editors start from the saved general configuration, and both
                // dates default to today.
                DaysSpinEdit.Value = CLS_SATProcess.GeneralConfig.IntervalDays;
                TryMounthCheckEdit.Checked = CLS_SATProcess.GeneralConfig.TryMonth;
                PartDayInComboBoxEdit.Text = CLS_SATProcess.GeneralConfig.PartDay1.ToString();
                PartDayReComboBoxEdit.Text = CLS_SATProcess.GeneralConfig.PartDay2.ToString();
                InitialDateEdit.EditValue = DateTime.Today;
                FinalDateEdit.EditValue = DateTime.Today;


                if (!RetryProcess)
                {
                    if (IsAuto)
                    {
                        // Makes up to three attempts with a tiny xANC100013 dialog. An attempt
                        // succeeds only when ErrorMessage is empty, a browser exists, its URL is
                        // exactly the portal home and, if a document is loaded, the search panel
                        // element is present. The third failure throws, and the catch below closes
                        // the form.
                        int attempLogin = 0;
                        bool confirmation = true;
                        while (confirmation)
                        {
                            attempLogin += 1;
                            bool confirm = true;
                            xANC100013 SATLogin = new xANC100013();
                            SATLogin.Size = new Size(5, 5);
                            SATLogin.AttemptLogin = attempLogin;
                            SATLogin.ShowDialog();

                            if (!string.IsNullOrEmpty(SATLogin.ErrorMessage))
                            {
                                confirm = false;
                            }
                            else if (SATLogin.WebBrowserSAT == null)
                            {
                                confirm = false;
                            }
                            else if (SATLogin.WebBrowserSAT != null)
                            {
                                if (SATLogin.WebBrowserSAT.Url.ToString() != "https://portalcfdi.facturaelectronica.sat.gob.mx/")
                                {
                                    confirm = false;
                                }
                                else
                                {
                                    if (SATLogin.WebBrowserSAT != null && SATLogin.WebBrowserSAT.Document != null)
                                    {
                                        if (SATLogin.WebBrowserSAT.Document.GetElementById("ctl00_MainContent_UpnlBusqueda") == null)
                                        {
                                            confirm = false;
                                        }
                                    }
                                }
                            }

                            SATLogin.Dispose();

                            if (!confirm && attempLogin == 3)
                            {
                                throw new Exception("No se pudo iniciar sesión en SAT");
                            }

                            if (confirm) { confirmation = false; }
                        }
                    }
                    else
                    {
                        // Manual mode shows the xANC490010 login dialog; when it leaves WebSAT
                        // null, Close is requested.
                        xANC490010 formSAT = new xANC490010();
                        formSAT.ShowDialog();

                        if (xANC490010.WebSAT == null)
                        {
                            this.Close();
                        }
                    }
                }


                Control.CheckForIllegalCrossThreadCalls = false;
                // The hidden browser is created once per load and suppresses script error dialogs.
                // Its handler is detached in the DocumentCompleted finally block once the search
                // ends.
                SatBrowserHide = new WebBrowser();
                SatBrowserHide.ScriptErrorsSuppressed = true;
                SatBrowserHide.DocumentCompleted += new WebBrowserDocumentCompletedEventHandler(SATWebBrowser_DocumentCompleted2);

                // The Start handler rebuilds CurrentSettings from these editors, so the values
                // copied here become the settings for the automatic run.
                if (IsAuto)
                {
                    InvoicesCheckEdit.Checked = CLS_SATProcess.CurrentSettings.SaveInvoice;
                    ReceivedCheckEdit.Checked = CLS_SATProcess.CurrentSettings.SaveReceived;
                    InitialDateEdit.DateTime = CLS_SATProcess.CurrentSettings.InitialDate;
                    FinalDateEdit.DateTime = CLS_SATProcess.CurrentSettings.FinalDate;
                    startbarButtonItem.PerformClick();
                }
            }
            catch (Exception)
            {
                // Any failure during load, including three failed automatic logins, closes the
                // form without a message.
                this.Close();
            }
        }
        private void xANC400010_FormClosing(object sender, FormClosingEventArgs e)
        {
            bool temp = false;

            // Closing is allowed only in the Quiet, SearchFinished, SearchFailed and OnlyRefresh
            // steps; during any other step the close is cancelled with a message.
            if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.Quiet) { temp = true; }
            if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFinished) { temp = true; }
            if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFailed) { temp = true; }
            if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.OnlyRefresh) { temp = true; }

            if (!temp)
            {
                MessageBox.Show("No puede detener el proceso en este momento. [En ejecución]", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                e.Cancel = true;
            }
        }
        private void ProgressMetadata_EditValueChanged(object sender, EventArgs e)
        {
            try
            {
                // Expects at least three '|'-separated fields in Tag and uses the third as the
                // description. A shorter Tag throws, and the empty catch leaves the labels
                // unchanged.
                string[] arrTag = CLS_SATProcess.ProgressMetadata.Tag.ToString().Split('|');

                BusquedaLabelControl.Text = string.Format("Progreso de Búsqueda de {0} ({1} a {2})",
                arrTag[2].ToString(), CLS_SATProcess.CurrentInitialDate.ToString("dd-MM-yyyy H:mm:ss"), CLS_SATProcess.CurrentFinalDate.ToString("dd-MM-yyyy H:mm:ss"));

                if (CLS_SATProcess.dtMetadata.Rows != null)
                {
                    // These use the same RFC rules as SaveAnalysis. Total counts all rows,
                    // including rows where neither RFC is the company's.
                    string strEmitidosQuery = string.Format("{0}='{1}'", "RFCEmisor", CLS_SATProcess.CompanyInfo.Rfc);
                    string strRecibidosQuery = string.Format("{0}='{1}' AND {2}<>'{3}' ", "RFCReceptor", CLS_SATProcess.CompanyInfo.Rfc, "RFCEmisor", CLS_SATProcess.CompanyInfo.Rfc);

                    InvoicesLabelControl.Text = string.Format("Emitidos: {0}", CLS_SATProcess.dtMetadata.Select(strEmitidosQuery).Length);
                    ReceivedLabelControl.Text = string.Format("Recibidos: {0}", CLS_SATProcess.dtMetadata.Select(strRecibidosQuery).Length);
                    TotalLabelControl.Text = string.Format("Total: {0}", CLS_SATProcess.dtMetadata.Rows.Count);
                }
            }
            catch
            {
            }
        }
        private void startbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                #region Preparar configuración
                // CurrentSettings is replaced before validation, so a click rejected below still
                // leaves the new settings in place.
                CLS_SATProcess.CurrentSettings = new CLS_SATProcess_Info();
                CLS_SATProcess.CurrentSettings.SaveInvoice = InvoicesCheckEdit.Checked;
                CLS_SATProcess.CurrentSettings.SaveReceived = ReceivedCheckEdit.Checked;
                CLS_SATProcess.CurrentSettings.InitialDate = InitialDateEdit.DateTime;
                // Extends the final date to the last second of the day; an editor value at
                // midnight becomes 23:59:59 of the same day.
                CLS_SATProcess.CurrentSettings.FinalDate = FinalDateEdit.DateTime.AddDays(1).AddSeconds(-1);
                CLS_SATProcess.CurrentSettings.StartOn = DateTime.Now;
                CLS_SATProcess.CurrentSettings.EndOn = DateTime.Now;
                CLS_SATProcess.CurrentSettings.Complement = string.Empty;
                CLS_SATProcess.CurrentSettings.ProcessUser = gUsuario.Iniciales;
                // Copies the editor values into the in-memory GeneralConfig. Convert.ToInt32 reads
                // the combo text, so an empty text throws into the catch below; NullText only
                // affects display.
                CLS_SATProcess.GeneralConfig.IntervalDays = (int)DaysSpinEdit.Value;
                CLS_SATProcess.GeneralConfig.TryMonth = TryMounthCheckEdit.Checked;
                CLS_SATProcess.GeneralConfig.PartDay1 = Convert.ToInt32(PartDayInComboBoxEdit.Text);
                CLS_SATProcess.GeneralConfig.PartDay2 = Convert.ToInt32(PartDayReComboBoxEdit.Text);
                CLS_SATProcess.CurrentSettings.RetryImport = 4;
                CLS_SATProcess.CurrentSettings.RetryImportReceived = 4;
                #endregion
                #region Validar y no continuar
                if (!InvoicesCheckEdit.Checked && !ReceivedCheckEdit.Checked)
                {
                    MessageBox.Show("Seleccione el tipo de comprobante", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                // Compares the raw editor values, before the end-of-day extension, so equal dates
                // pass and cover one whole day.
                if (InitialDateEdit.DateTime > FinalDateEdit.DateTime)
                {
                    MessageBox.Show("La fecha inicial no puede ser mayor a la fecha final", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                CLS_SATProcess.VerifySATProcessCFDIColumns();
                CLS_SATProcess.VerifySATProcessCANCColumns();
                CLS_SATProcess.VerifyMetadataColumns();
                #endregion
                #region Conteos

                // Both lists are cleared at the start of each run, so SaveAnalysis does not see
                // entries from an earlier run.
                CLS_SATProcess.Times500Invoices = string.Empty;
                CLS_SATProcess.Times500Received = string.Empty;
                CLS_SATProcess.IsMetadata = true;
                // Start is re-enabled only in SaveAnalysis, and the parameters stay locked for the
                // rest of the form's life.
                this.startbarButtonItem.Enabled = false;
                ParamsNavigationPane.Enabled = false;

                if (InvoicesCheckEdit.Checked)
                {
                    CLS_SATProcess.AddCFDIType(CLS_SATProcess.CFDIType.Invoice);
                }
                if (ReceivedCheckEdit.Checked)
                {
                    CLS_SATProcess.AddCFDIType(CLS_SATProcess.CFDIType.Received);
                }

                // The total seconds in the range multiplied by the number of selected types; for
                // example, one whole day spans 86399 s, and with both types that gives 172798. The
                // value goes into the first Tag field.
                double MaxSecods = ((CLS_SATProcess.CurrentSettings.FinalDate - CLS_SATProcess.CurrentSettings.InitialDate).TotalSeconds * CLS_SATProcess.CFDITypeSelected.Rows.Count);

                // A new bar is placed over the designer bar, which is hidden, and is stored on
                // CLS_SATProcess so code outside this form can update it. Each change refreshes
                // the labels through ProgressMetadata_EditValueChanged.
                CLS_SATProcess.ProgressMetadata = new DevExpress.XtraEditors.ProgressBarControl();
                CLS_SATProcess.ProgressMetadata.Size = new Size(BusqProgressBarControl.Size.Width, BusqProgressBarControl.Size.Height);
                CLS_SATProcess.ProgressMetadata.Location = new Point(BusqProgressBarControl.Location.X, BusqProgressBarControl.Location.Y);
                CLS_SATProcess.ProgressMetadata.Properties.ShowTitle = true;
                CLS_SATProcess.ProgressMetadata.Tag = string.Format("{0}|{1}", MaxSecods, 0);
                CLS_SATProcess.ProgressMetadata.EditValueChanged += ProgressMetadata_EditValueChanged;
                ProgresoGroupControl.Controls.Add(CLS_SATProcess.ProgressMetadata);

                BusqProgressBarControl.Visible = false;

                // From here on, progress depends entirely on DocumentCompleted reacting to this
                // first navigation.
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.GoToSelectCFDIType;
                CLS_SATProcess.CurrentLink = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
                SatBrowserHide.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/");
                #endregion
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("startbarButtonItem_ItemClick: {0}", ex.Message));
            }
        }
        private void SATWebBrowser_DocumentCompleted2(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            try
            {
                // Page loads without a document are ignored and leave the step unchanged.
                if (SatBrowserHide.Document == null) { return; }

                // Landing on an authentication page during any step other than Logout means the
                // session was lost. The throw sends control to the catch, which marks the search
                // failed.
                if (SatBrowserHide.Url.ToString().Contains("https://cfdiau.sat.gob.mx/nidp/lofc.jsp") || SatBrowserHide.Url.ToString().Contains("https://cfdiau.sat.gob.mx/nidp/wsfed/ep?id=SATUPCFDiCon"))
                {
                    if (CLS_SATProcess.CurrentStep != CLS_SATProcess.SATStep.Logout)
                    {
                        throw new Exception("La sesión con el SAT expiró, el SAT no respondió.");
                    }
                }

                switch (CLS_SATProcess.CurrentStep)
                {
                    case CLS_SATProcess.SATStep.GoToSelectCFDIType:
                        // CurrentLink, not the loaded URL, is checked. With types still pending
                        // the next query page is opened; otherwise the session is closed.
                        if (CLS_SATProcess.CurrentLink == "https://portalcfdi.facturaelectronica.sat.gob.mx/" && CLS_SATProcess.CanFindCFDIType())
                        {
                            this.SearchCFDI();
                        }
                        else
                        {
                            this.CloseSessionSAT();
                        }
                        break;
                    // Only one branch can match, since CurrentCFDIType holds a single value; when
                    // neither matches, the load changes nothing.
                    case CLS_SATProcess.SATStep.IntoSelectCFDIType:
                        if (CLS_SATProcess.CurrentLink == "https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx/" && CLS_SATProcess.CurrentCFDIType == CLS_SATProcess.CFDIType.Invoice)
                        {
                            this.GetInvoices();
                        }
                        if (CLS_SATProcess.CurrentLink == "https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx/" && CLS_SATProcess.CurrentCFDIType == CLS_SATProcess.CFDIType.Received)
                        {
                            this.GetReceived();
                        }
                        break;
                    case CLS_SATProcess.SATStep.Logout:
                        if (CLS_SATProcess.CurrentLink == "https://cfdiau.sat.gob.mx/nidp/lofc.jsp")
                        {
                            CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.SearchFinished;
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                // Any exception in the dispatch, including the session-expiry throw, ends the
                // search as failed, with its message kept in Comments.
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.SearchFailed;
                CLS_SATProcess.CurrentSettings.Comments = ex.Message;
            }
            finally
            {
                // Runs after every page load. Once the step is finished or failed, the handler is
                // detached so that later loads do nothing, then the deferred SaveAnalysis is
                // started.
                if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFinished)
                {
                    CLS_SATProcess.CurrentSettings.Comments = string.Empty;
                    if (this.IsCancelledByUser) { CLS_SATProcess.CurrentSettings.Comments = "Proceso detenido por el usuario"; }

                    SatBrowserHide.DocumentCompleted -= new WebBrowserDocumentCompletedEventHandler(SATWebBrowser_DocumentCompleted2);
                    this.ExecuteImport();
                }
                if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFailed)
                {
                    // The message box blocks until dismissed; the timer is started only
                    // afterwards, so whatever was found is still saved.
                    MessageBox.Show(string.Format("Error durante la búsqueda, el proceso se detendrá después de descargar e importar los encontrados.{1}Error: {0}", CLS_SATProcess.CurrentSettings.Comments, "\n"), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);

                    SatBrowserHide.DocumentCompleted -= new WebBrowserDocumentCompletedEventHandler(SATWebBrowser_DocumentCompleted2);
                    this.ExecuteImport();
                }
            }

        }
        #endregion
    }
}
