/*
 * Menu-action handlers of the partial CLS_MenuOptions class: they open forms, run stored reports
 * and subsets, switch the active project, and prepare settings for SAT download, retry and
 * cancellation runs. Several SAT handlers read a positional string parameter list, reject lists
 * that are too short, and write the parsed values into the static CLS_SATProcess.CurrentSettings
 * before passing the form to performForm. That static object is shared between calls and is not
 * reset here, so a handler that skips the presets leaves whatever an earlier call stored. The
 * import summary path checks the general configuration first. When the summary is disabled, it
 * clears the session's result tables unless a retry is pending. The permission-gated handlers read
 * a CLS_PERMISOS object by index and show a message instead of the report or subset when the flag
 * is false.
 */
using System;
using System.Data;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Collections;
using System.Web;
using System.ServiceModel;

using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Columns;

using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.MINETRA.WinForms.eBOOK;
using LORVAVEX.MINETRA.WinForms.Common;


using LORVAVEX.MINETRA.WinForms.eBook.Forms;

using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;

using LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using Guardata_Entities = LORVAVEX.MINETRA.Satelites.Facturak.Entity;
using Guardata_BusinessLayer = LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using Guardata_DataLayer = LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using AuditaNET_Core= LORVAVEX.MINETRA.Satelites.AuditaNET.Core;
using AuditaNET_Entities = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using AuditaNET_BusinessLayer= LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using AuditaNET_DataLayer = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.WinForms;
using gMaestraInfo = LORVAVEX.MINETRA.Satelites.AuditaNET;
using AuditaNET.Forms.Paper;
using AuditaNET.Forms.SATProcess;
using Estuder_BusinessLayer = LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using CrystalDecisions.Windows.Forms;

using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.Controls;

using AuditaNET.Forms;
using Microsoft.Win32;
using System.Net.Sockets;


using System.Diagnostics.Eventing.Reader;
using LORVAVEX.EVRERA.Classes;
using System.Linq;


namespace AuditaNET.Classes
{
    public partial class CLS_MenuOptions : BaseMenuOptions
    {

        #region metodos

        /// <summary>
        /// Runs the project picker with the deserialized project list. Work continues only when the
        /// dialog returns OK with a selection and VerifyConnectionToProjectDatabases succeeds. A
        /// failed verification ends silently with no message. Any exception from the steps below is
        /// shown with the method name as a prefix.
        /// </summary>
        private void ExecuteProjectSwitchForm()
        {
            xESP110011 frm = new xESP110011();
            LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project project = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
            LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy licenseService = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy();
            LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo reference = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();

            try
            {
                frm.Projects = project.DeserializeProjects();
                if (frm.ShowDialog() == DialogResult.OK && frm.SelectedProject != null)
                {
                    // The connection-strings object is fetched before verification but is used
                    // only inside the verified branch.
                    CLS_Config99 configTemp = project.GetConnectionStringsObject(frm.SelectedProject);
                    if (project.VerifyConnectionToProjectDatabases(frm.SelectedProject))
                    {
                        string sqlConn = configTemp.EstuderConnectionString;
                        Estuder_BusinessLayer.CLS_ProductInfo configTemp2 = new Estuder_BusinessLayer.CLS_ProductInfo() { ConnectionString = sqlConn };
                        // Product info is loaded over the Estuder connection string of the
                        // selected project before the configuration is reloaded.
                        configTemp2.GetEntityObject();

                        int organizationId = frm.SelectedProject.Id;
                        // LoadXMLSchema, Save and Read run in this order before the CONN_STRING_*
                        // properties are copied. The copies therefore take the connection-string
                        // values the object holds after Read.
                        configTemp.LoadXMLSchema();
                        configTemp.Save();
                        configTemp.Read();

                        configTemp.CONN_STRING_BOOK = configTemp.SystemConnectionString;
                        configTemp.CONN_STRING_PASS = configTemp.PassConnectionString;
                        configTemp.CONN_STRING_SIST = configTemp.EstuderConnectionString;
                        var selectedProject = frm.SelectedProject;

                        MessageBox.Show("Proyecto seleccionado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        // The license request runs after the success message. If it throws, the
                        // outer catch still shows the error, after the user has already seen the
                        // confirmation.
                        licenseService.GetLicense(LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseSerial);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("ExecuteProjectSwitchForm:{0}", ex.Message), "", MessageBoxButtons.OK);
            }
        }

        #region SAT

        /// <summary>
        /// mes defaults to 0 when only the year is given. The splash manager is tied to ParentForm
        /// with the WaitForm1 type. It is handed to the business object through LoadingSplash
        /// before ValidarXMLSAT runs, so it is already in place during validation.
        /// </summary>
        public void PerformSATProcessValidarSAT(int anio, int mes=0) 
        {
            CLS_SATProcess_BAL satProcessValidarSAT = new CLS_SATProcess_BAL();
            DevExpress.XtraSplashScreen.SplashScreenManager spm_LoadingSplash = new DevExpress.XtraSplashScreen.SplashScreenManager(this.ParentForm, typeof(LORVAVEX.MINETRA.WinForms.WaitForm1), false, false);

            satProcessValidarSAT.LoadingSplash = spm_LoadingSplash;
            satProcessValidarSAT.ValidarXMLSAT(anio,mes);
        }
        #endregion

        #region Papeleta


        public void PerformPlantillasPaper()
        {
            xANP100019 frm = new xANP100019();
            frm.ShowDialog();
        }

        /// <summary>
        /// Looks up a stored report by its name and runs it against the global system connection
        /// string. A missing report, either null or with Id &lt;= 0, returns without any message.
        /// Exceptions from the lookup or from the run are shown in a message box.
        /// </summary>
        public void PerformUpdatePaymentId() //"AuditaNet_ActualizarIdPago"
        {
            try
            {
                CLS_ReportBAL reports = new CLS_ReportBAL();
                CLS_ReportInfo reportInfo = reports.GetReport("AuditaNet_ActualizarIdPago");
                if (reportInfo == null)
                {
                    return;
                }
                if (reportInfo.Id <= 0)
                {
                    return;
                }

                string connStr = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                CLS_Report oCtr = new CLS_Report()
                {
                    connectionString = connStr
                };
                // The report runs by Id with a null parameter argument and 0 as the third
                // argument.
                oCtr.PerformReport(reportInfo.Id, null, 0);
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("PerformUpdatePaymentId:{0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        public void PerformReporteResultados()
        {
            xANR130010 frm = new xANR130010();
            frm.ShowDialog();
        }
        #endregion

        /// <summary>
        /// When the summary is disabled, no form is built and the session tables go through
        /// ResumenDescargaDisposeTables. When it is enabled, the form always loads the session
        /// results. The form is displayed only when IsAutoImport is 0. Any other value loads the
        /// results and disposes the form at the end of the using block without showing it.
        /// </summary>
        public void PerformShowImportResults(int SessionId, int IsAutoImport)
        {
            //validar si esta configurado para mostrar el resumen
            if (!AllowShowReport())
            {
                ResumenDescargaDisposeTables(SessionId);
                return;
            }

            using (xANR120011 frm = new xANR120011())
            {
                frm.Text = "RESUMEN DE LA DESCARGA";
                frm.ShowImportedResults(SessionId);

                //Mostrar el resumen solo cuando se ejecuta desde el boton y no desde la opción del menu. (Menu tiene SessionId=-1)
                if (IsAutoImport == 0)
                {
                    frm.ShowDialog();
                }
            }
        }

        //Validar si esta configurado para mostrar el resumen
        private bool AllowShowReport()
        {
            // Returns VisualizarResumen from the general configuration. A null configuration or
            // any exception yields false, which sends PerformShowImportResults down the
            // table-disposal path.
            try
            {
                var BAL_GeneralConfig = new CLS_GeneralConfig_BAL();
                var ResumenInfo = BAL_GeneralConfig.GetGeneralConfigInfo();
                return ResumenInfo != null ? ResumenInfo.VisualizarResumen : false;
            }
            catch
            {
                return false;
            }
        }

        //Eliminar tablas en el caso de que no se este visualizando el resumen.
        private void ResumenDescargaDisposeTables(int SessionId)
        {
            // Decides from the first result row of the session whether a retry is still pending.
            // Every exception is swallowed, including one from DisposeTables, so the caller cannot
            // tell whether the tables were removed.
            try
            {
                AuditaNET_DataLayer.CLS_RegistroComprobantesDescargados_DAL rcd = new AuditaNET_DataLayer.CLS_RegistroComprobantesDescargados_DAL();
                DataTable results = rcd.GetReportResults(SessionId);
                bool underRetry = false;

                // A null table or one with no rows leaves underRetry false, so the tables are
                // disposed.
                if (results != null && results.Rows.Count > 0)
                {
                    try
                    {
                        // The retry columns are read only when the first row's Comments is not
                        // empty. An empty Comments value skips them and leads straight to
                        // disposal.
                        if (!string.IsNullOrEmpty(results.Rows[0]["Comments"].ToString()))
                        {
                            // Equals(true) matches only a boxed bool true. A DBNull or an integer
                            // value in these columns counts as not set.
                            int SaveInvoice = results.Rows[0]["SaveInvoice"].Equals(true) ? 1 : 0;
                            bool SaveReceived = (results.Rows[0]["SaveReceived"].Equals(true) ? 1 : 0) != 0;
                            // Convert.ToInt32 throws on DBNull. The inner empty catch then leaves
                            // underRetry false, because it is assigned only after all four reads,
                            // and the tables are disposed. Example: SaveInvoice true and
                            // RetryImport 1 sets underRetry and keeps the tables. SaveInvoice
                            // true, RetryImport 0 and SaveReceived false disposes them.
                            int RetryImport = Convert.ToInt32(results.Rows[0]["RetryImport"]);
                            int RetryImportReceived = Convert.ToInt32(results.Rows[0]["RetryImportReceived"]);

                            // This is the same rule that PerformRetryImport uses to allow a retry.
                            // A table kept here can still be retried from that handler.
                            if (SaveInvoice != 0 && RetryImport > 0)
                            {
                                underRetry = true;
                            }
                            if (SaveReceived && RetryImportReceived > 0)
                            {
                                underRetry = true;
                            }
                        }
                    }
                    catch { }
                }

                //solo eliminar si no esta en proceso de reintento
                if (!underRetry) new AuditaNET_DataLayer.CLS_RegistroComprobantesDescargados_DAL().DisposeTables(SessionId);
            }
            catch { }
        }

        /// <summary>
        /// The statistics string is passed unchanged to ShowResults. The dialog is always shown
        /// here, unlike the conditional display in PerformShowImportResults.
        /// </summary>
        public void PerformShowCancelledResults(string Stadistics)
        {
            //Mostrar el resumen de cancelación de la bitacora de cancelación desde la opción de busqueda y descarga
            using (xANR120011 frm = new xANR120011())
            {
                frm.Text = "RESUMEN DE LA DESCARGA";
                frm.ShowResults(Stadistics);
                frm.ShowDialog();
            }
        }

        /// <summary>
        /// Loads the summary for a book folio instead of a session and always shows it modally.
        /// </summary>
        public void PerformShowImportResultsFromBook(int folio)
        {
            using (xANR120011 frm = new xANR120011())
            {
                frm.Text = "RESUMEN DE LA DESCARGA";
                frm.ShowImportedResultsFromBook(folio);
                frm.ShowDialog();
            }
        }

        /// <summary>
        /// Gets or creates the default subset. Its process list is filled only when Processes is
        /// null, so an already loaded list is reused. The subset is then run by Id with an empty
        /// Hashtable and true.
        /// </summary>
        private void PerformBitacoraDescargas()
        {
            //Mostrar la bitácora del resumen de descargas generado en base al subconjunto interno.
            CLS_SubsetInfo subsetInfo = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_ResultSATProcess_BAL().GetOrCreateDefaultSubset();
            CLS_SubSet subsetBAL = new CLS_SubSet();
            if (subsetInfo.Processes == null)
                subsetInfo.Processes = subsetBAL.GetSubsetProcessList(subsetInfo.Id);
            new CLS_Subset().PerformSubSet(subsetInfo.Id, new Hashtable(), true);
        }

        #region papel

        /// <summary>
        /// Opens the paper mail-tray form modally, with no parameters.
        /// </summary>
        public void PerformBandejaCorreosPaper()
        {
            xANP100022 frm = new xANP100022();
            frm.ShowDialog();

        }
        #endregion

        /// <summary>
        /// Expects up to nine positional items: 0 start date, 1 end date, 2 save-invoice flag, 3
        /// save-received flag, 4 overwrite flag, 5 days back, 6 keep-files count, 7 complement
        /// text, 8 single-day flag. The form is always passed to performForm at the end. The only
        /// exception is the too-short list, which returns early.
        /// </summary>
        public void PerformSATProcess(List<string> m_ParameterList)
        {
            xANC210015 frm = new xANC210015();

            // A null or empty list skips all presets. CurrentSettings and IsAutoImport keep their
            // previous values and frm.IsAuto is not set.
            if (m_ParameterList != null && m_ParameterList.Count > 0)
            {
                // A list of one to five items is rejected with a message, and no form is opened.
                if (m_ParameterList.Count < 6)
                {
                    MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    return;
                }

                CLS_SATProcess.CurrentSettings = new CLS_SATProcess_Info();
                // Convert.ToDateTime parses with the current culture. A malformed date throws, and
                // nothing in this method catches it.
                CLS_SATProcess.CurrentSettings.InitialDate = Convert.ToDateTime(m_ParameterList[0]);
                CLS_SATProcess.CurrentSettings.FinalDate = Convert.ToDateTime(m_ParameterList[1]);
                // Each flag is true only for the exact string "1". Values such as "true" or " 1"
                // become false.
                CLS_SATProcess.CurrentSettings.SaveInvoice = (m_ParameterList[2] == "1" ? 1 : 0) != 0;
                CLS_SATProcess.CurrentSettings.SaveReceived = (m_ParameterList[3] == "1" ? 1 : 0) != 0;
                CLS_SATProcess.CurrentSettings.Overwrite = (m_ParameterList[4] == "1" ? 1 : 0) != 0;
                // A positive days-back value replaces both dates. Example: index 5 = 7 gives
                // FinalDate yesterday and InitialDate today minus 7, a seven-day window ending
                // yesterday. A value of 0 or below keeps the explicit dates. A non-numeric value
                // throws.
                if (Convert.ToInt32(m_ParameterList[5]) > 0)
                {
                    CLS_SATProcess.CurrentSettings.FinalDate = DateTime.Today.AddDays(-1);
                    CLS_SATProcess.CurrentSettings.InitialDate = DateTime.Today.AddDays(Convert.ToInt32(m_ParameterList[5]) * -1);
                }

                //automatizar las consultas

                frm.IsAuto = true;
                // The static import flag is set together with the form's IsAuto. It stays true
                // after this call because nothing here clears it.
                CLS_SATProcess.IsAutoImport = true;

                // Items 6 to 8 are applied only when present, so a list of exactly six items is
                // accepted.
                if (m_ParameterList.Count >= 7)
                {
                    // KeepFiles is true for any integer above 0. A non-numeric value throws.
                    CLS_SATProcess.CurrentSettings.KeepFiles = Convert.ToInt32(m_ParameterList[6]) > 0;
                }

                if (m_ParameterList.Count >= 8)
                {
                    CLS_SATProcess.CurrentSettings.Complement = m_ParameterList[7].ToString();
                }

                // This check runs after the days-back override. With index 5 = 7 and index 8 =
                // "1", both dates become today minus 7.
                if (m_ParameterList.Count >= 9)
                {
                    if (m_ParameterList[8] == "1")
                    {
                        CLS_SATProcess.CurrentSettings.FinalDate = CLS_SATProcess.CurrentSettings.InitialDate;
                    }
                }
            }

            performForm(frm);
        }

        /// <summary>
        /// The parameter list is not read. The form is opened without touching CurrentSettings.
        /// </summary>
        public void PerformSATProcessWithRFC(List<string> m_ParameterList)
        {
            xANC210016 frm = new xANC210016();
            performForm(frm);
        }

        /// <summary>
        /// Reintentar proceso, en el clasificador agregar 21-Reintentar proceso burocrático, 22-Reintentar proceso plataforma
        /// </summary>
        /// <param name="m_ParameterList"></param>
        public void PerformRetryImport(List<string> m_ParameterList)
        {
           
            // The first item is the id of a stored result. That result's SessionId is the key used
            // to load the process settings. A null or empty list only shows the missing-parameters
            // message.
            if (m_ParameterList != null && m_ParameterList.Count > 0)
            {
                CLS_ResultSATProcess_BAL rSatProcessBAL = new CLS_ResultSATProcess_BAL();
                var result = rSatProcessBAL.GetEntityObject(Convert.ToInt32(m_ParameterList[0]));
                CLS_SATProcess_Info data = CLS_SATProcess_DAL.GetEntiyObject(result.SessionId);

                // A session whose settings no longer exist is reported and not retried.
                if (data == null)
                {
                    MessageBox.Show("El proceso seleccionado ya no se encuentra disponible, no se puede reintentar el proceso.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    return;
                }

                bool proceed = false;
                // A retry is allowed when either side is being saved and has a retry code above 0.
                // Example: SaveInvoice false, SaveReceived true and RetryImportReceived 2
                // proceeds.
                if (data.SaveInvoice && data.RetryImport > 0)
                {
                    proceed = true;
                }
                if (data.SaveReceived && data.RetryImportReceived > 0)
                {
                    proceed = true;
                }

                if (!proceed)
                {
                    MessageBox.Show("No se puede reintentar el proceso.\nCondiciones: La búsqueda y descarga deben haber concluido correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    return;
                }

                //llenar lo que se necesita.
                CLS_SATProcess.CurrentSettings = data;

                //reintentar proceso
                if(data.RetryImport == 1 || data.RetryImportReceived ==1) //reintentar proceso burocrático
                {
                    // Code 1 on either side retries through xANC210015 with RetryProcess set.
                    // Execution then falls through to the code-2 check. A session with RetryImport
                    // 1 and RetryImportReceived 2 therefore opens this form first and then
                    // xANC210016. A code other than 1 or 2 passes the proceed check but opens no
                    // form.
                    xANC210015 frm = new xANC210015();
                    frm.RetryProcess = true;
                    performForm(frm);
                }

                if (data.RetryImport == 2 || data.RetryImportReceived == 2)//reintentar proceso plataforma
                {
                    xANC210016 frm = new xANC210016();
                    frm.RetryProcess = true;
                    performForm(frm);
                    return;
                }
            }
            else
            {
                MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        /// <summary>
        /// Consulta y Registro de comprobantes cancelados por el SAT
        /// </summary>
        /// <param name="m_ParameterList"></param>
        /// <param name="TestMode">En modo prueba se le dice que cree una nueva sesión para cada descarga</param>
        public void PerformSATProcessCancelled(List<string> m_ParameterList, bool TestMode, bool SearchInconsistent)
        {

            // The data-layer object is declared here and created only after the form returns.
            AuditaNET_Core.DataLayer.CLS_gComprobanteSAT_DAL dal;

            #region Consultar y Registrar comprobantes cancelados

            // TestMode and SearchInconsistent are copied to the form before any parsing. They
            // apply whether or not a parameter list is given.
            xANC240010 frm = new xANC240010();
            frm.TestMode = TestMode;
            frm.SearchCancelledInProcess = SearchInconsistent;

            if (m_ParameterList != null && m_ParameterList.Count > 0)
            {
                // This handler needs five items: 0 start date, 1 end date, 2 and 3 save flags, 4
                // months back.
                if (m_ParameterList.Count < 5)
                {
                    MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    return;
                }

                CLS_SATProcess.CurrentSettings = new CLS_SATProcess_Info();
                CLS_SATProcess.CurrentSettings.InitialDate = Convert.ToDateTime(m_ParameterList[0]);
                CLS_SATProcess.CurrentSettings.FinalDate = Convert.ToDateTime(m_ParameterList[1]);
                CLS_SATProcess.CurrentSettings.SaveInvoice = (m_ParameterList[2] == "1" ? 1 : 0) != 0;
                CLS_SATProcess.CurrentSettings.SaveReceived = (m_ParameterList[3] == "1" ? 1 : 0) != 0;
                // The threshold is > -1, so 0 also replaces the dates. With 0 the window runs from
                // the first day of yesterday's month to yesterday. Example: index 4 = 3 and
                // yesterday in June gives InitialDate the first of March. A value of -1 or lower
                // keeps the explicit dates.
                if (Convert.ToInt32(m_ParameterList[4]) > -1)
                {
                    CLS_SATProcess.CurrentSettings.FinalDate = DateTime.Today.AddDays(-1);

                    #region Calcular rango

                    // Only the year and month of yesterday are kept, with the day forced to 1,
                    // before months are subtracted.
                    DateTime finalDate = new DateTime(CLS_SATProcess.CurrentSettings.FinalDate.Year, CLS_SATProcess.CurrentSettings.FinalDate.Month, 1);
                    CLS_SATProcess.CurrentSettings.InitialDate = finalDate.AddMonths(Convert.ToInt32(m_ParameterList[4]) * -1);
                    #endregion
                }
                frm.IsAuto = true;
            }

            //automatizar las consultas
            performForm(frm);

            #endregion

            string Sesion = string.Empty;
            try
            {
                // After performForm returns, a log entry is inserted through insertaBitacora
                // whether or not parameters were given. Any failure is swallowed without a
                // message.
                dal = new AuditaNET_Core.DataLayer.CLS_gComprobanteSAT_DAL();

                if (m_ParameterList != null && m_ParameterList.Count > 0)
                {
                    dal.insertaBitacora();
                }
                else
                {
                    dal.insertaBitacora();
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Consulta y Registro de comprobantes cancelados por el SAT
        /// </summary>
        /// <param name="m_ParameterList"></param>
        public void PerformSATProcessCancelledByDownload(List<string> m_ParameterList)
        {
            #region Consultar y Registrar comprobantes cancelados -> Aplica al seleccionar el registro de comprobantes cancelados de la busqueda y descarga
            // Six items are required here. Index 5 carries the request id, and the dates use a
            // fixed text format.
            xANC240010 frm = new xANC240010();

            if (m_ParameterList != null && m_ParameterList.Count > 0)
            {
                if (m_ParameterList.Count < 6)
                {
                    MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    return;
                }

                CLS_SATProcess.CurrentSettings = new CLS_SATProcess_Info();
                // ParseExact with "dd-MM-yyyy" and the invariant culture accepts only two-digit
                // day, two-digit month and four-digit year joined by dashes. Any other form throws
                // FormatException, which is not caught here.
                CLS_SATProcess.CurrentSettings.InitialDate = DateTime.ParseExact(m_ParameterList[0], "dd-MM-yyyy", System.Globalization.CultureInfo.InvariantCulture);
                CLS_SATProcess.CurrentSettings.FinalDate = DateTime.ParseExact(m_ParameterList[1], "dd-MM-yyyy", System.Globalization.CultureInfo.InvariantCulture);
                CLS_SATProcess.CurrentSettings.SaveInvoice = (m_ParameterList[2] == "1" ? 1 : 0) != 0;
                CLS_SATProcess.CurrentSettings.SaveReceived = (m_ParameterList[3] == "1" ? 1 : 0) != 0;
                // The same months-back rule as in PerformSATProcessCancelled applies. Any index 4
                // value of 0 or more replaces the parsed dates.
                if (Convert.ToInt32(m_ParameterList[4]) > -1)
                {
                    CLS_SATProcess.CurrentSettings.FinalDate = DateTime.Today.AddDays(-1);

                    #region Calcular rango
                    DateTime finalDate = new DateTime(CLS_SATProcess.CurrentSettings.FinalDate.Year, CLS_SATProcess.CurrentSettings.FinalDate.Month, 1);
                    CLS_SATProcess.CurrentSettings.InitialDate = finalDate.AddMonths(Convert.ToInt32(m_ParameterList[4]) * -1);
                    #endregion
                }

                //automatizar las consultas
                frm.IsAuto = true;
                // Automatic mode turns off the form's result display. The request id from index 5
                // is parsed with int.Parse, which throws on non-numeric text.
                frm.showResult = false;
                frm.SolicitudId = int.Parse(m_ParameterList[5]);

            }

            performForm(frm);

            #endregion
        }

        #region Paper
        /// <summary>
        /// Opens the paper log form modally, with no parameters.
        /// </summary>
        public void PerformBitacoraPaper()
        {
            xANP100024 frm = new xANP100024();
            frm.ShowDialog();

        }
        #endregion

        /// <summary>
        /// Index 0 selects the satellite: "1" is AuditaNET and "0" is Guardata. Any other value
        /// leaves the form's default CurrentSatellite, and the form still opens. A null or empty
        /// list only shows a message.
        /// </summary>
        private void performComprobantesImportadosConPagos(List<string> m_ParameterList)
        {
            if (m_ParameterList != null && m_ParameterList.Count > 0)
            {
                xANC250010 frm = new xANC250010();
                if (m_ParameterList[0].ToString() == "1")
                {
                    frm.CurrentSatellite = xANC250010.SatelliteType.AuditaNET;
                }

                if (m_ParameterList[0].ToString() == "0")
                {
                    frm.CurrentSatellite = xANC250010.SatelliteType.Guardata;
                }

                performForm(frm);
            }
            else
            {
                MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        #region Ajustes_ZENSANIA

        public void PerformEliminarRegSAP()
        {
            xANP100026 frm = new xANP100026();
            frm.ShowDialog();
        }

        #endregion

        /// <summary>
        /// Same selection rule on index 0 as the payments variant, using xANC260011. Here only a
        /// null list is turned away with a message.
        /// </summary>
        private void performComprobantesImportadosConEstatus(List<string> m_ParameterList)
        {
            if (m_ParameterList != null)
            {
                xANC260011 frm = new xANC260011();
                if (m_ParameterList[0].ToString() == "1")
                {
                    frm.CurrentSatellite = xANC260011.SatelliteType.AuditaNET;
                }

                if (m_ParameterList[0].ToString() == "0")
                {
                    frm.CurrentSatellite = xANC260011.SatelliteType.Guardata;
                }

                performForm(frm);
            }
            else
            {
                MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        /// <summary>
        /// Same index-0 selection rule, applied to xANC260012.
        /// </summary>
        private void performComprobantesImportadosConEstatusZENSANIA(List<string> m_ParameterList)
        {
            if (m_ParameterList != null)
            {
                xANC260012 frm = new xANC260012();
                if (m_ParameterList[0].ToString() == "1")
                {
                    frm.CurrentSatellite = xANC260012.SatelliteType.AuditaNET;
                }

                if (m_ParameterList[0].ToString() == "0")
                {
                    frm.CurrentSatellite = xANC260012.SatelliteType.Guardata;
                }

                performForm(frm);
            }
            else
            {
                MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        /// <summary>
        /// Same index-0 selection rule for xANC280010. A null list does nothing and shows no
        /// message.
        /// </summary>
        private void performComprobantesCancelados(List<string> m_ParameterList)
        {
            if (m_ParameterList != null)
            {
                xANC280010 frm = new xANC280010();
                if (m_ParameterList[0].ToString() == "1")
                {
                    frm.CurrentSatellite = xANC280010.SatelliteType.AuditaNET;
                }

                if (m_ParameterList[0].ToString() == "0")
                {
                    frm.CurrentSatellite = xANC280010.SatelliteType.Guardata;
                }

                performForm(frm);
            }
        }

        //RECIBOS DE NOMINA

        private void performReporteRecibosDuplicados()
        {
            // Requires the flag at index 2 of the user's AuditaNet permissions before the
            // duplicate-receipts report runs by name. Null permissions end the method with no
            // message.
            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL pBal = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL();
            CLS_PERMISOS permisos = pBal.GetUserPermissionsOverAuditaNet();
            if (permisos != null)
            {
                if (permisos[2])
                {
                    performReport("AuditaNET_RecibosDuplicados");
                }
                else
                {
                    MessageBox.Show("No tiene los permisos para visualizar los recibos de nómina.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        private void performReporteNomiExcel()
        {
            // Uses the same index-2 permission check as the duplicate-receipts report, then runs
            // the NomiExcel report by name.
            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL pBal = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL();
            CLS_PERMISOS permisos = pBal.GetUserPermissionsOverAuditaNet();
            if (permisos != null)
            {
                if (permisos[2])
                {
                    performReport("AuditaNET_NomiExcel");
                }
                else
                {
                    MessageBox.Show("No tiene los permisos para visualizar los recibos de nómina.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        private void performPagosProveedoresSubset()
        {

            // Requires the flag at index 1. It gets or creates the generic payments subset for 1
            // and "Proveedores", then runs it through PerformSubSet. Null permissions end
            // silently.
            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL pBal = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL();
            CLS_PERMISOS permisos = pBal.GetUserPermissionsOverAuditaNet();
            if (permisos != null)
            {
                if (permisos[1])
                {
                    CLS_SubsetInfo subsetInfo = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos.CLS_RecepcionPagosBAL().GetOrCreateSubsetGenericPagosProveedoresClientes(1, "Proveedores");
                    CLS_SubSet subsetBAL = new CLS_SubSet();
                    if (subsetInfo.Processes != null)
                        subsetInfo.Processes = subsetBAL.GetSubsetProcessList(subsetInfo.Id);
                    new CLS_Subset().PerformSubSet(subsetInfo.Id, new Hashtable(), true);
                }
                else
                {
                    MessageBox.Show("No posee permisos para Proveedores", "Sub-conjunto", MessageBoxButtons.OK);
                }
            }
        }

        private void performPagosClientesSubset()
        {
            // Requires the flag at index 0. It builds the "Clientes" subset the same way, but
            // passes the subset info straight to the xEBC560013 form shown modally instead of
            // calling PerformSubSet.
            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL pBal = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL();
            CLS_PERMISOS permisos = pBal.GetUserPermissionsOverAuditaNet();
            if (permisos != null)
            {
                if (permisos[0])
                {
                    CLS_SubsetInfo subsetInfo = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos.CLS_RecepcionPagosBAL().GetOrCreateSubsetGenericPagosProveedoresClientes(1, "Clientes");
                    CLS_SubSet subsetBAL = new CLS_SubSet();
                    if (subsetInfo.Processes != null)
                        subsetInfo.Processes = subsetBAL.GetSubsetProcessList(subsetInfo.Id);
                    LORVAVEX.MINETRA.WinForms.eBOOK.Forms.xEBC560013 frm = new LORVAVEX.MINETRA.WinForms.eBOOK.Forms.xEBC560013(subsetInfo);
                    frm.ShowDialog();
                }
                else
                {
                    MessageBox.Show("No posee permisos para Clientes", "Sub-conjunto", MessageBoxButtons.OK);
                }
            }
            
        }

        private void PerformViewXMLByUuid(string Uuid)
        {
            // A comma in the text means more than one UUID was selected, and only one is
            // displayed. The record is looked up by UUID on the system connection string. Its XML
            // text is then loaded separately by uuid. A missing record or a blank XML shows a
            // message and returns inside the using block, so the viewer is disposed without being
            // shown.
            AuditaNET_BusinessLayer.CLS_gMaestraSAT_BAL _bal = new AuditaNET_BusinessLayer.CLS_gMaestraSAT_BAL();

            if (!Uuid.Contains(","))
            {
                using (xANV100010 frm1 = new xANV100010())
                {
                    Guardata_Entities.CLS_gMaestraInfo gMaestraInfo = new Guardata_Entities.CLS_gMaestraInfo();
                    gMaestraInfo = _bal.GetEntityObjectByUUID(Uuid, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString);

                    if (gMaestraInfo == null)
                    {
                        MessageBox.Show("XML no encontrado. Favor de intentar la descarga de comprobantes", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        return;
                    }

                    gMaestraInfo.XML = _bal.GetGenericXML(gMaestraInfo.uuid);

                    // The second test treats whitespace-only XML as empty, because the trimmed
                    // text is compared with the empty string.
                    if (string.IsNullOrEmpty(gMaestraInfo.XML) || string.Compare(gMaestraInfo.XML.Trim(), string.Empty, true) == 0)
                    {
                        MessageBox.Show("El registro seleccionado no contiene el XML. Algunas ocasiones el SAT no regresa el XML, verifique el UUID seleccionado en el portal de contribuyente del SAT.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        return;
                    }
                    frm1.gMaestraInfo = gMaestraInfo;
                    frm1.ShowDialog();
                }
            }
            else
            {
                MessageBox.Show("Solo debe seleccionar un xml para poder visualizarlo.", "PerformViewXMLByUuid", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        /// <summary>
        /// Same viewer flow as PerformViewXMLByUuid, but the record is found by a numeric id.
        /// Convert.ToInt32 throws on non-numeric text, and nothing here catches it.
        /// </summary>
        private void PerformVerXMLPago(string ID)
        {
            AuditaNET_BusinessLayer.CLS_gMaestraSAT_BAL _bal
              = new AuditaNET_BusinessLayer.CLS_gMaestraSAT_BAL();

            if (!ID.Contains(","))
            {
                using (xANV100010 frm1 = new xANV100010())
                {
                    Guardata_Entities.CLS_gMaestraInfo gMaestraInfo = new Guardata_Entities.CLS_gMaestraInfo();
                    // The freshly created info object is replaced by the lookup result. A null
                    // result is the not-found case checked next.
                    gMaestraInfo = _bal.GetEntityObjects(Convert.ToInt32(ID));
                    if (gMaestraInfo == null)
                    {
                        MessageBox.Show("XML no encontrado. Favor de intentar la descarga de comprobantes", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        return;
                    }
                    gMaestraInfo.XML = _bal.GetGenericXML(gMaestraInfo.uuid);

                    if (string.IsNullOrEmpty(gMaestraInfo.XML) || string.Compare(gMaestraInfo.XML.Trim(), string.Empty, true) == 0)
                    {
                        MessageBox.Show("El registro seleccionado no contiene el XML. Algunas ocasiones el SAT no regresa el XML, verifique el UUID seleccionado en el portal de contribuyente del SAT.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        return;
                    }
                    frm1.gMaestraInfo = gMaestraInfo;
                    frm1.ShowDialog();
                }
            }
            else
            {
                MessageBox.Show("Solo debe seleccionar un xml para poder visualizarlo.", "VerXML", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }
        #endregion
    }
}
