/*
 * Searches the SAT portal through a hidden WebBrowser for the metadata of issued and/or received
 * CFDI in a date range. It then compares that metadata with the payment records in the database
 * and opens the download form for the UUIDs still missing. All progress lives in static members of
 * CLS_SATProcess, mainly CurrentStep, CurrentLink, CurrentCFDIType and CurrentSettings. The Load
 * handler validates the configuration and logs in, and the Start button fills the settings and
 * loads the portal root page. Each DocumentCompleted event then moves the search forward according
 * to CurrentStep. When the step reaches SearchFinished or SearchFailed, a 5-second timer runs
 * BuscarUUIDRestante once.
 */
using AuditaNET.Classes;
using AuditaNET.Controls;
using AuditaNET.Forms.SATProcess;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;

namespace AuditaNET.Forms.SATWSProcess
{
    public partial class xANC560110 : eBookGeneralRibbonForm
    {
        #region Atributos y Propiedades
        /// <summary>
        /// Read only when the search ends, to replace the run comment with the user-stop message.
        /// </summary>
        private bool IsCancelledByUser;
        /// <summary>
        /// Created in the Load handler, never added to the form, and used for every portal
        /// navigation. Its DocumentCompleted handler drives the whole search, and it is disposed
        /// when the form closes.
        /// </summary>
        public WebBrowser SatBrowserHide;
        /// <summary>
        /// Within this class it is only passed through to NextRankInvoice and NextRankReceived.
        /// </summary>
        public ctrlProgress SATProgress;
        /// <summary>
        /// When true, Load logs in through xANC100013 with retries, copies CurrentSettings into the
        /// controls and starts the search by itself. When false, it shows xANC490010 and waits for
        /// the user.
        /// </summary>
        public bool IsAuto { get; set; }
        #endregion

        #region Constructor
        public xANC560110()
        {
            InitializeComponent();
            // Load assigns the same caption again, so it is set even if Name changes after
            // construction.
            FormNameBarStaticItem.Caption = Name;
        }
        #endregion

        #region Métodos y funciones

        #region Métodos de Secuencia de búsqueda y avisos
        /// <summary>
        /// Runs on the issued-invoice query page. If SelectByDate returns a non-empty string,
        /// nothing more happens on this page load. Otherwise the invoice ranges are set up (unless
        /// ExpiredNumClickSearch is set) and NextRankInvoice runs. When the flag is still clear
        /// afterwards, Invoice is marked finished and the browser returns to the portal root with
        /// step GoToSelectCFDIType, so the next page load picks the next type. When the flag is
        /// set, step and link stay as they are, so a later completion on this page re-enters here
        /// without resetting the ranges.
        /// </summary>
        private void GetInvoices()
        {
            // The bare rethrow sends any error to the catch in SATWebBrowser_DocumentCompleted2,
            // which marks the search as SearchFailed.
            try
            {
                CLS_SATProcess.CurrentCFDIType = CLS_SATProcess.CFDIType.Invoice;
                CLS_SATProcess _instance = new CLS_SATProcess();
                if (string.IsNullOrEmpty(CLS_SATProcess.SelectByDate(SatBrowserHide)) == false)
                    return;
                if (!CLS_SATProcess.ExpiredNumClickSearch)
                    CLS_SATProcess.SetInitialsRanksInvoice(CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate,
                        CLS_SATProcess.CFDIType.Invoice);
                _instance.NextRankInvoice(SatBrowserHide, SATProgress);
                if (!CLS_SATProcess.ExpiredNumClickSearch)
                {
                    CLS_SATProcess.SetCFDITypeAsFinished(CLS_SATProcess.CFDIType.Invoice);
                    CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.GoToSelectCFDIType;
                    string link = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
                    CLS_SATProcess.CurrentLink = link;
                    SatBrowserHide.Navigate(link);
                }
            }
            catch { throw; }
        }
        /// <summary>
        /// Mirror of GetInvoices for received CFDI, using ExpiredNumClickSearchReceived,
        /// SetInitialsRanksReceived and NextRankReceived. On success it also returns to the portal
        /// root with step GoToSelectCFDIType.
        /// </summary>
        private void GetReceived()
        {
            try
            {
                CLS_SATProcess.CurrentCFDIType = CLS_SATProcess.CFDIType.Received;
                CLS_SATProcess _instance = new CLS_SATProcess();
                if (string.IsNullOrEmpty(CLS_SATProcess.SelectByDate(SatBrowserHide)) == false)
                    return;
                if (!CLS_SATProcess.ExpiredNumClickSearchReceived)
                    CLS_SATProcess.SetInitialsRanksReceived(CLS_SATProcess.CurrentSettings.InitialDate, CLS_SATProcess.CurrentSettings.FinalDate,
                        CLS_SATProcess.CFDIType.Received);
                _instance.NextRankReceived(SatBrowserHide, SATProgress);
                if (!CLS_SATProcess.ExpiredNumClickSearchReceived)
                {
                    CLS_SATProcess.SetCFDITypeAsFinished(CLS_SATProcess.CFDIType.Received);
                    CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.GoToSelectCFDIType;
                    string link = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
                    CLS_SATProcess.CurrentLink = link;
                    SatBrowserHide.Navigate(link);
                }
            }
            catch { throw; }
        }
        /// <summary>
        /// Asks CLS_SATProcess for the next pending type and points CurrentLink at the matching
        /// query page (issuer page for Invoice, receiver page for Received). It sets step
        /// IntoSelectCFDIType before navigating, so the completion of that page is sent to
        /// GetInvoices or GetReceived.
        /// </summary>
        private void SearchCFDI()
        {
            try
            {
                CLS_SATProcess.CurrentCFDIType = CLS_SATProcess.GetNextType();
                if (CLS_SATProcess.CurrentCFDIType == CLS_SATProcess.CFDIType.Invoice)
                    CLS_SATProcess.CurrentLink = "https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx/";
                if (CLS_SATProcess.CurrentCFDIType == CLS_SATProcess.CFDIType.Received)
                    CLS_SATProcess.CurrentLink = "https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx/";
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.IntoSelectCFDIType;
                SatBrowserHide.Navigate(CLS_SATProcess.CurrentLink);
            }
            catch { throw; }
        }
        /// <summary>
        /// The 5-second interval is set in InitializeComponent, so the comparison starts about five
        /// seconds after the search stops.
        /// </summary>
        private void ExecuteComprobacion()
        {
            ResultTimer.Enabled = true;
            ResultTimer.Start();
        }
        /// <summary>
        /// Finds the CFDI seen on the portal that are not yet settled in the database. The query
        /// selects payment-type, non-cancelled rows from gMaestraSAT for the chosen origins and
        /// date range that have no row in either book header table. A LINQ left join keeps only the
        /// metadata rows whose UUID is absent from that result. The missing UUIDs are split by
        /// issuer and handed to xANC590010, and the form then closes in every case.
        /// </summary>
        public void BuscarUUIDRestante()
        {
            try
            {
                // This call strips columns from the shared CLS_SATProcess.dtMetadata in place, so
                // dt is that same table.
                DataTable dt = CargarTablaMetadatos();

                CLS_MAESTRA BBook = new CLS_MAESTRA() { ConnectionString = CONFIG.SystemConnectionString };
                CLS_ComplementosPagosBAL BAL = new CLS_ComplementosPagosSATBAL();
                string tableName = BBook.GetHeaderTableName(BAL.BookName2);
                string tableName2 = BBook.GetHeaderTableName(BAL.BookName3);
                string In = string.Empty;
                // Builds the IN list for OrigenSAT: "'Clientes'", "'Proveedores'" or
                // "'Clientes','Proveedores'" when both boxes are checked.
                if (InvoicesCheckEdit.Checked)
                    In += "'Clientes'";
                if (ReceivedCheckEdit.Checked)
                    In += string.IsNullOrWhiteSpace(In) ? "'Proveedores'" : ",'Proveedores'";
                // Both bounds are truncated to midnight and BETWEEN is inclusive. With Initial and
                // Final on the same day D, the range runs from D 00:00 through D+1 00:00.
                string query = "select UPPER(UUIDSAT) as UUIDSAT from gMaestraSAT gm " +
                                "left outer join {0} pago on pago.OperacionIdSAT = gm.NUM_DOC " +
                                "left outer join {1} doc on doc.OperacionIdSAT = pago.NUM_DOC " +
                                "where gm.OrigenSAT in({4}) and gm.TipoComprobanteSAT = 'pago' " +
                                "and gm.CanceladoSAT = 0 and pago.NUM_DOC is null and doc.NUM_DOC is null " +
                                "and FechaFacturacionSAT BETWEEN dateadd(dd, datediff(dd, 0, '{2}'), 0) and dateadd(dd, datediff(dd, 0, '{3}'), 0)";

                // Placeholders {0} and {1} are the two header table names, {2} and {3} the dates
                // as yyyy-MM-dd, and {4} the IN list built above.
                DataTable responseBD = SqlHelper.ExecuteDatatable(string.Format(query, tableName, tableName2, InitialDateEdit.DateTime.ToString("yyyy-MM-dd"), FinalDateEdit.DateTime.AddDays(1).ToString("yyyy-MM-dd"), In), CONFIG.SystemConnectionString);

                // GroupJoin plus DefaultIfEmpty is a left join. Rows with no match get UUID2 = ""
                // and are the only ones kept. The match is exact string equality, so a metadata
                // UUID matches only if it equals the upper-cased UUIDSAT.
                var UUIDs = dt.AsEnumerable()
                                            .GroupJoin(responseBD.AsEnumerable(), m => m.Field<string>("UUID"), b => b.Field<string>("UUIDSAT"),
                                                    (m, temp) => new { m, temp })
                                            .SelectMany(a => a.temp.DefaultIfEmpty(), (a, leftJoin) => new
                                            {
                                                UUID = a.m.Field<string>("UUID"),
                                                RFCReceptor = a.m.Field<string>("RFCReceptor"),
                                                RFCEmisor = a.m.Field<string>("RFCEmisor"),
                                                UUID2 = leftJoin == null ? "" : leftJoin.Field<string>("UUIDSAT")
                                            }).ToList().Where(x => x.UUID2 == "").ToList();
                string temporalUUID = string.Empty;
                string temporalUUIDREC = string.Empty;
                // When nothing is missing, the temp tables are not cleared and no download form
                // opens; only the button is re-enabled and the form closed.
                if (UUIDs != null && UUIDs.Count > 0)
                {
                    FaltanteslabelControl.Text = $"Comprobantes Faltantes: {UUIDs.Count}";
                    string RFCEmpresa = CLS_SATProcess.CompanyInfo.Rfc;
                    foreach (var item in UUIDs)
                    {
                        // Rows issued by the company's own RFC (after trimming) go to the issued
                        // list, and all others to the received list. For example, A and B issued
                        // by the company and C by a supplier give "A,B" and "C".
                        if (item.RFCEmisor.Trim().Equals(RFCEmpresa))
                        {
                            if (string.IsNullOrEmpty(temporalUUID))
                                temporalUUID = item.UUID;
                            else
                                temporalUUID += $",{item.UUID}";
                        }
                        else
                        {
                            if (string.IsNullOrEmpty(temporalUUIDREC))
                                temporalUUIDREC = item.UUID;
                            else
                                temporalUUIDREC += $",{item.UUID}";
                        }
                    }
                    // Clearing sets CurrentStep to SearchFinished. That state lets the Close below
                    // pass the FormClosing guard and leaves the shared static state empty for the
                    // download form.
                    cleanTempTables();
                    using (var downloadForm = new Forms.SATProcess.xANC590010()
                    {
                        IsAuto = true,
                        UUIDEmitidos = temporalUUID,
                        UUIDRecibidos = temporalUUIDREC
                    })
                        downloadForm.ShowDialog();
                }
                startbarButtonItem.Enabled = true;
                Close();
            }
            catch (Exception ex) { throw new Exception($"BuscarUUIDRestante: {ex.Message}"); }
        }
        /// <summary>
        /// Empties each shared CLS_SATProcess collection that exists and turns metadata mode off.
        /// Any exception is swallowed, so a failure part-way leaves the later collections untouched
        /// and the step unchanged.
        /// </summary>
        private void cleanTempTables()
        {
            try
            {
                if (CLS_SATProcess.CFDITypeSelected != null)
                    CLS_SATProcess.CFDITypeSelected.Clear();

                if (CLS_SATProcess.AllRanks != null)
                    CLS_SATProcess.AllRanks.Clear();

                if (CLS_SATProcess.MonthsOfReceived != null)
                    CLS_SATProcess.MonthsOfReceived.Clear();

                if (CLS_SATProcess.SATProcessCFDI != null)
                    CLS_SATProcess.SATProcessCFDI.Clear();

                if (CLS_SATProcess.SATProcessCANC != null)
                    CLS_SATProcess.SATProcessCANC.Clear();

                if (CLS_SATProcess.AllComplements != null)
                    CLS_SATProcess.AllComplements.Clear();

                if (CLS_SATProcess.RFCs != null)
                    CLS_SATProcess.RFCs.Clear();

                if (CLS_SATProcess.CANCEnProceso != null)
                    CLS_SATProcess.CANCEnProceso.Clear();

                CLS_SATProcess.IsMetadata = false;
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.SearchFinished;
            }
            catch (Exception) { }
        }
        /// <summary>
        /// Drops seven columns from the shared metadata table itself rather than from a copy.
        /// DataColumnCollection.Remove throws when a column is absent, so a second call on the same
        /// table fails and is rethrown with the method name prefixed.
        /// </summary>
        private DataTable CargarTablaMetadatos()
        {
            try
            {
                DataTable dtTemporal = CLS_SATProcess.dtMetadata;
                dtTemporal.Columns.Remove("RazonSocialEmisor");
                dtTemporal.Columns.Remove("RazonSocialReceptor");
                dtTemporal.Columns.Remove("FechaCertificacion");
                dtTemporal.Columns.Remove("TipoComprobante");
                dtTemporal.Columns.Remove("Total");
                dtTemporal.Columns.Remove("Vigente");
                dtTemporal.Columns.Remove("FechaCancelacion");
                return dtTemporal;
            }
            catch (Exception ex) { throw new Exception($"CargarTablaMetadatos: {ex.Message}"); }
        }
        #endregion

        #endregion

        #region Eventos

        #region Eventos de Controles
        private void ResultTimer_Tick(object sender, EventArgs e)
        {
            // Stopping first makes the tick fire only once, even though BuscarUUIDRestante shows a
            // modal dialog.
            ResultTimer.Stop();
            BuscarUUIDRestante();
        }

        #endregion

        #region Eventos del formulario
        private void xANC400010_Load(object sender, EventArgs e)
        {
            try
            {
                FormNameBarStaticItem.Caption = Name;
                // Setting Quiet first lets the Close calls below pass FormClosing, whatever step a
                // previous run left in the static state.
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.Quiet;

                CLS_CompaniaBAL CompanyBAL = new CLS_CompaniaBAL();
                CLS_SATProcess.CompanyInfo = CompanyBAL.GetCompaniaInfo();
                bool isValid = true;
                // Missing company data closes the form before any login is tried.
                if (CLS_SATProcess.CompanyInfo == null)
                    isValid = false;
                if (isValid == false)
                {
                    MessageBox.Show("Falta configurar datos de la Empresa", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    Close();
                    return;
                }
                CLS_GeneralConfig_BAL GeneralConfigBAL = new CLS_GeneralConfig_BAL();
                CLS_SATProcess.GeneralConfig = GeneralConfigBAL.GetGeneralConfigInfo();
                isValid = true;
                // The configuration is rejected when it is null, its Id is zero or negative, or
                // the SAT password is empty.
                if (CLS_SATProcess.GeneralConfig == null)
                    isValid = false;
                else if (CLS_SATProcess.GeneralConfig.Id <= 0)
                    isValid = false;
                else if (string.IsNullOrEmpty(CLS_SATProcess.GeneralConfig.ContrasenaSAT))
                    isValid = false;
                if (isValid == false)
                {
                    MessageBox.Show("Falta guardar la configuración general", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    Close();
                    return;
                }

                // Fills the {0} and {1} placeholders of the designer text with the RFC and company
                // name.
                CompanyLabelControl.Text = string.Format(CompanyLabelControl.Text, CLS_SATProcess.CompanyInfo.Rfc, CLS_SATProcess.CompanyInfo.RazonSocial);

                //Valores iniciales
                DaysSpinEdit.Value = CLS_SATProcess.GeneralConfig.IntervalDays;
                // These values come from the stored general configuration, and the Start button
                // writes the edited values back into it.
                TryMounthCheckEdit.Checked = CLS_SATProcess.GeneralConfig.TryMonth;
                PartDayInComboBoxEdit.Text = CLS_SATProcess.GeneralConfig.PartDay1.ToString();
                PartDayReComboBoxEdit.Text = CLS_SATProcess.GeneralConfig.PartDay2.ToString();
                InitialDateEdit.EditValue = DateTime.Today;
                FinalDateEdit.EditValue = DateTime.Today;

                // Automatic login tries up to three times. An attempt fails if the dialog reports
                // an error, returns no browser, ends on a URL other than the portal root, or loads
                // a document without the search panel element. The third failure throws, and the
                // outer catch then closes the form.
                if (IsAuto)
                {
                    var attempts = 0;
                    bool error = true;
                    while (error)
                    {
                        error = false;
                        attempts++;

                        xANC100013 form = new xANC100013();
                        // The login dialog is shrunk to 5×5 pixels and is given the attempt number
                        // before it is shown.
                        form.Size = new System.Drawing.Size(5, 5);
                        form.AttemptLogin = attempts;
                        form.ShowDialog();
                        if (!string.IsNullOrEmpty(form.ErrorMessage))
                        {
                            error = true;
                        }
                        else if (form.WebBrowserSAT == null)
                        {
                            error = true;
                        }
                        else if (form.WebBrowserSAT != null)
                        {
                            if (form.WebBrowserSAT.Url.ToString() != "https://portalcfdi.facturaelectronica.sat.gob.mx/")
                            {
                                error = true;
                            }
                            else if (form.WebBrowserSAT != null && form.WebBrowserSAT.Document != null && form.WebBrowserSAT.Document.GetElementById("ctl00_MainContent_UpnlBusqueda") == null)
                            {
                                error = true;
                            }
                        }

                        if (error && attempts == 3)
                        {
                            throw new Exception("No se pudo iniciar sesión en SAT");
                        }
                    }
                }
                else
                {
                    // Manual path: the login dialog leaves its browser in the static
                    // xANC490010.WebSAT, and a null value closes this form.
                    xANC490010 Form = new xANC490010();
                    Form.ShowDialog();
                    if (xANC490010.WebSAT == null)
                        this.Close();
                }
                //Creacion del webBrowser.
                CheckForIllegalCrossThreadCalls = false;
                this.SatBrowserHide = new WebBrowser();
                // The local copy is captured by the FormClosed lambda, so the browser created here
                // is the one disposed.
                WebBrowser createdBrowser = this.SatBrowserHide;
                this.FormClosed += (s, a) => createdBrowser.Dispose();
                this.SatBrowserHide.ScriptErrorsSuppressed = true;
                this.SatBrowserHide.DocumentCompleted += SATWebBrowser_DocumentCompleted2;

                // The caller must have filled CurrentSettings beforehand. PerformClick then
                // rebuilds CurrentSettings from these controls. Because the click adds one day
                // minus one second, a FinalDate of D 00:00 becomes D 23:59:59.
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
            { this.Close(); }
        }
        /// <summary>
        /// Closing is allowed only in the Quiet, SearchFinished, SearchFailed and OnlyRefresh
        /// steps. In any other step the close is cancelled with a message, so the form cannot be
        /// closed while the search is running.
        /// </summary>
        private void xANC400010_FormClosing(object sender, FormClosingEventArgs e)
        {
            bool ClosePermitido = false;
            if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.Quiet ||
                CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFinished ||
                CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFailed ||
                CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.OnlyRefresh
                )
                ClosePermitido = true;
            if (!ClosePermitido)
            {
                MessageBox.Show("No puede detener el proceso en este momento. [En ejecución]", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                e.Cancel = true;
            }
        }
        #endregion

        #region Eventos del control de progreso.
        /// <summary>
        /// Fired by the progress bar created at Start. It takes the type name from the third
        /// '|'-separated field of its Tag and recounts the metadata rows. Any failure, including a
        /// Tag with fewer fields, is swallowed and the labels keep their old text.
        /// </summary>
        private void ProgressMetadata_EditValueChanged(object sender, EventArgs e)
        {
            string[] Tags;
            try
            {
                Tags = CLS_SATProcess.ProgressMetadata.Tag.ToString().Split('|');
                BusquedaLabelControl.Text = string.Format("Progreso de Búsqueda de {0} ({1} a {2})", Tags[2].ToString(), CLS_SATProcess.CurrentInitialDate.ToString("dd-MM-yyyy H:mm:ss"), CLS_SATProcess.CurrentFinalDate.ToString("dd-MM-yyyy H:mm:ss"));
                if (CLS_SATProcess.dtMetadata.Rows != null)
                {
                    //filtrando por RFC
                    string filtro = string.Format("{0}='{1}'", "RFCEmisor", CLS_SATProcess.CompanyInfo.Rfc);
                    // Received means the company is the receiver and not also the issuer, so a
                    // self-issued CFDI counts only as issued. Total counts every row, so it can
                    // exceed the sum of the two.
                    string filtroReceived = string.Format("{0}='{1}' AND {2}<>'{3}' ", "RFCReceptor", CLS_SATProcess.CompanyInfo.Rfc, "RFCEmisor", CLS_SATProcess.CompanyInfo.Rfc);

                    InvoicesLabelControl.Text = string.Format("Emitidos: {0}", CLS_SATProcess.dtMetadata.Select(filtro).Length);
                    ReceivedLabelControl.Text = string.Format("Recibidos: {0}", CLS_SATProcess.dtMetadata.Select(filtroReceived).Length);//Return the Array Rows.
                    TotalLabelControl.Text = string.Format("Total: {0}", CLS_SATProcess.dtMetadata.Rows.Count);
                }
            }
            catch
            {
            }
        }
        #endregion

        #region Eventos de Botones
        /// <summary>
        /// Copies the controls into a new CurrentSettings and into GeneralConfig, validates,
        /// prepares the shared tables and the progress bar, then loads the portal root with step
        /// GoToSelectCFDIType. The page load events continue from there.
        /// </summary>
        private void startbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                FaltanteslabelControl.Text = "Comprobantes Faltantes: ";

                CLS_SATProcess.CurrentSettings = new CLS_SATProcess_Info();
                CLS_SATProcess.CurrentSettings.SaveInvoice = this.InvoicesCheckEdit.Checked;
                CLS_SATProcess.CurrentSettings.SaveReceived = this.ReceivedCheckEdit.Checked;
                CLS_SATProcess.CurrentSettings.InitialDate = this.InitialDateEdit.DateTime;
                // Extends the final date to the last second of that day, so D becomes D 23:59:59.
                CLS_SATProcess.CurrentSettings.FinalDate = this.FinalDateEdit.DateTime.AddDays(1).AddSeconds(-1);
                CLS_SATProcess.CurrentSettings.StartOn = DateTime.Now;
                CLS_SATProcess.CurrentSettings.EndOn = DateTime.Now;
                CLS_SATProcess.CurrentSettings.Complement = string.Empty;
                CLS_SATProcess.CurrentSettings.ProcessUser = gUsuario.Iniciales;

                // These writes and the settings above happen before the checks below, so a
                // rejected click still replaces CurrentSettings and changes GeneralConfig.
                CLS_SATProcess.GeneralConfig.IntervalDays = (int)DaysSpinEdit.Value;
                CLS_SATProcess.GeneralConfig.TryMonth = TryMounthCheckEdit.Checked;
                CLS_SATProcess.GeneralConfig.PartDay1 = Convert.ToInt32(PartDayInComboBoxEdit.Text);
                CLS_SATProcess.GeneralConfig.PartDay2 = Convert.ToInt32(PartDayReComboBoxEdit.Text);

                // Sets the retry count to 4 for both issued and received imports.
                CLS_SATProcess.CurrentSettings.RetryImport = 4;
                CLS_SATProcess.CurrentSettings.RetryImportReceived = 4;

                if (InvoicesCheckEdit.Checked == false && ReceivedCheckEdit.Checked == false)
                {
                    MessageBox.Show("Seleccione el tipo de comprobante", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                // Compares the edit values, which carry no extra day, so equal dates are accepted.
                if (InitialDateEdit.DateTime > FinalDateEdit.DateTime)
                {
                    MessageBox.Show("La fecha inicial no puede ser mayor a la fecha final", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }

                CLS_SATProcess.VerifySATProcessCFDIColumns();
                CLS_SATProcess.VerifySATProcessCANCColumns();
                CLS_SATProcess.VerifyMetadataColumns();
                CLS_SATProcess.Times500Invoices = "";
                CLS_SATProcess.Times500Received = "";

                //Ya está listo para empezar.
                //Actualizaciones a controles...
                CLS_SATProcess.IsMetadata = true;
                // Disabling the button and parameters prevents a second run starting while this
                // one uses the shared static state.
                startbarButtonItem.Enabled = false;
                ParamsNavigationPane.Enabled = false;

                if (InvoicesCheckEdit.Checked == true)
                {
                    CLS_SATProcess.AddCFDIType(CLS_SATProcess.CFDIType.Invoice);
                }
                if (ReceivedCheckEdit.Checked == true)
                {
                    CLS_SATProcess.AddCFDIType(CLS_SATProcess.CFDIType.Received);
                }

                double nTotal;
                // Total work is the range in seconds times the number of selected types. One day
                // with both types gives 86399 × 2 = 172798.
                nTotal = (CLS_SATProcess.CurrentSettings.FinalDate - CLS_SATProcess.CurrentSettings.InitialDate).TotalSeconds * CLS_SATProcess.CFDITypeSelected.Rows.Count;

                CLS_SATProcess.ProgressMetadata = new ProgressBarControl();
                CLS_SATProcess.ProgressMetadata.Size = new System.Drawing.Size(BusqProgressBarControl.Size.Width, BusqProgressBarControl.Size.Height);
                CLS_SATProcess.ProgressMetadata.Location = new System.Drawing.Point(BusqProgressBarControl.Location.X, BusqProgressBarControl.Location.Y);
                CLS_SATProcess.ProgressMetadata.Properties.ShowTitle = true;
                // The Tag is written as "total|current", for example "172798|0".
                CLS_SATProcess.ProgressMetadata.Tag = string.Format("{0}|{1}", nTotal, 0); //Enviando Tag => Total|CurrentValue
                CLS_SATProcess.ProgressMetadata.EditValueChanged += ProgressMetadata_EditValueChanged;
                // A new progress bar is placed over the designer bar at the same size and
                // position, and the designer bar is hidden.
                ProgresoGroupControl.Controls.Add(CLS_SATProcess.ProgressMetadata);
                BusqProgressBarControl.Visible = false;
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.GoToSelectCFDIType;
                string link = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
                CLS_SATProcess.CurrentLink = link;
                SatBrowserHide.Navigate(link);
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("startbarButtonItem_ItemClick: {0}", ex.Message));
            }
        }
        #endregion

        #region Eventos de WebBrowser
        /// <summary>
        /// Moves the search forward each time the hidden browser finishes loading. At the portal
        /// root it either starts the next type or ends with SearchFinished. On a query page it runs
        /// the matching Get method. The finally block runs on every path, including the early
        /// return.
        /// </summary>
        private void SATWebBrowser_DocumentCompleted2(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            try
            {
                if (SatBrowserHide.Document == null)
                    return;
                // Reaching either SAT login address means the session ended, and the resulting
                // exception marks the search as SearchFailed.
                if (SatBrowserHide.Url.ToString().Contains("https://cfdiau.sat.gob.mx/nidp/lofc.jsp") || SatBrowserHide.Url.ToString().Contains("https://cfdiau.sat.gob.mx/nidp/wsfed/ep?id=SATUPCFDiCon"))
                {
                    throw new Exception("La sesión con el SAT expiró, el SAT no respondió.");
                }
                switch (CLS_SATProcess.CurrentStep)
                {
                    case CLS_SATProcess.SATStep.GoToSelectCFDIType:
                        // CanFindCFDIType returning false at the root means no type is left, so
                        // the search is finished.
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
                        // Both the link and the type must match, so a stray page load does not
                        // start the wrong search.
                        if ((CLS_SATProcess.CurrentLink == "https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx/") && (CLS_SATProcess.CurrentCFDIType == CLS_SATProcess.CFDIType.Invoice))
                            GetInvoices();
                        if ((CLS_SATProcess.CurrentLink == "https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx/") && (CLS_SATProcess.CurrentCFDIType == CLS_SATProcess.CFDIType.Received))
                            GetReceived();
                        break;
                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                // The error text is kept in CurrentSettings.Comments and shown by the finally
                // block.
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.SearchFailed;
                CLS_SATProcess.CurrentSettings.Comments = ex.Message;

            }
            finally
            {
                if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFinished)
                {
                    CLS_SATProcess.CurrentSettings.Comments = string.Empty;
                    if (IsCancelledByUser) CLS_SATProcess.CurrentSettings.Comments = "Proceso detenido por el usuario";
                    // Unhooking before the timer starts keeps later page loads from re-entering
                    // the search.
                    SatBrowserHide.DocumentCompleted -= SATWebBrowser_DocumentCompleted2;
                    ExecuteComprobacion();
                }
                if (CLS_SATProcess.CurrentStep == CLS_SATProcess.SATStep.SearchFailed)
                {
                    // Even after a failure the timer still runs the comparison over the metadata
                    // gathered so far. The message puts the error after a line break.
                    MessageBox.Show(string.Format("Error durante la búsqueda, el proceso se detendrá después de descargar e importar los encontrados.{1}Error: {0}", CLS_SATProcess.CurrentSettings.Comments, '\n'), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    SatBrowserHide.DocumentCompleted -= SATWebBrowser_DocumentCompleted2;
                    ExecuteComprobacion();
                }
            }
        }

        #endregion

        #endregion
    }
}
