/*
 * Finds vouchers listed in a downloaded metadata package that are missing from the local
 * gMaestraSAT table, then hands their UUIDs to the download-by-UUID form xANC590010. The start
 * click either reuses a cached zip for the same RFC, dates and E/R flag, or runs the web-service
 * sequence: send request, poll verification, download the first package and rename it.
 * SaveAnalysis then extracts the zip, loads every text file into TablaTemporal, and splits the
 * missing UUIDs into issued and received lists. With IsAuto set, Load copies the public properties
 * into the editors and clicks start itself. The start handler always closes the form when it
 * finishes.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using AuditaNET.Classes;
using AuditaNET.Controls;
using AuditaNET.Forms.SATProcess;
using AuditaNET.Properties;
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Navigation;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraSplashScreen;
using Ionic.Zip;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;

namespace AuditaNET.Forms.SATWSProcess
{
    public partial class xANC630010 : eBookGeneralRibbonForm
    {
        public ctrlProgress SATProgress;
        /// <summary>
        /// Created on first use by MessageToSplash and set back to null by CloseSplash, so the wait
        /// form can be shown and closed several times during one run.
        /// </summary>
        SplashScreenManager splash;
        /// <summary>
        /// Rows accumulate across every FileToTable call and are never cleared, so the comparison
        /// sees the rows of all text files loaded by this form instance.
        /// </summary>
        DataTable TablaTemporal = new DataTable();

        public xANC630010()
        {
            InitializeComponent();
            FormNameBarStaticItem.Caption = Name;
        }

        /// <summary>
        /// When true, Load copies InitialDate, FinalDate, SaveInvoice and SaveReceived into the
        /// editors and starts the process, and LoginCleanTables runs its login loop. Without IsAuto
        /// these values are ignored.
        /// </summary>
        public bool IsAuto { get; set; }
        public DateTime InitialDate { get; set; }
        public DateTime FinalDate{ get; set; }
        public bool SaveInvoice{ get; set; }
        public bool SaveReceived{ get; set; }
        /// <summary>
        /// Gates most message boxes. The missing web-service permission message in Load is shown
        /// regardless of this flag.
        /// </summary>
        public bool showMesssages { get; set; }
        
        /// <summary>
        /// Builds 13 columns: "No" is a running counter, and the other 12 receive the 12
        /// '~'-separated fields of each text line, in order.
        /// </summary>
        void CargarEstructuraTabla()
        {
            TablaTemporal.Columns.Add("No", typeof(Int32));
            TablaTemporal.Columns.Add("UUID");
            TablaTemporal.Columns.Add("RFCEmisor");
            TablaTemporal.Columns.Add("NombreEmisor");
            TablaTemporal.Columns.Add("RfcReceptor");
            TablaTemporal.Columns.Add("NombreReceptor");
            TablaTemporal.Columns.Add("RfcPac");
            TablaTemporal.Columns.Add("FechaEmision", typeof(DateTime));
            TablaTemporal.Columns.Add("FechaCertificacionSat");
            TablaTemporal.Columns.Add("Monto");
            TablaTemporal.Columns.Add("EfectoComprobante");
            TablaTemporal.Columns.Add("Estatus");
            TablaTemporal.Columns.Add("FechaCancelacion");
        }
        
        /// <summary>
        /// Appends the records of one '~'-separated text file to TablaTemporal and returns that
        /// same shared table. Any error is rethrown with a "TextToRow:" prefix, so the original
        /// exception type is lost.
        /// </summary>
        DataTable FileToTable(string path)
        {
            try
            {
                if (TablaTemporal.Columns.Count < 1)
                { CargarEstructuraTabla(); }
                // When the file uses CRLF line ends, bare line feeds are removed and the file is
                // rewritten in place. A record that holds a stray line feed inside a field is
                // therefore rejoined into one line before it is split.
                string contenido = File.ReadAllText(path);
                if (contenido.Contains("\r\n"))
                    File.WriteAllText(path, Regex.Replace(contenido, @"(?<!\r)\n", ""));
                using (StreamReader readerArchivo = new StreamReader(path))
                {
                DataRow row;
                string linea = string.Empty;
                string[] registro;
                int total = 1;
                // Skips the first line, which is taken to be a header.
                readerArchivo.ReadLine();

                while ((linea = readerArchivo.ReadLine()) != null)
                {
                    // A line whose split does not give exactly 12 fields is dropped without any
                    // error. For example, a line with 11 '~' characters gives 12 fields and is
                    // kept, while a line with 10 gives 11 and is skipped.
                    registro = linea.Split('~');
                    if (registro.Length == 12)
                    {
                        row = TablaTemporal.NewRow();
                        // The counter restarts at 1 for each file, so "No" values repeat when more
                        // than one text file is loaded.
                        row[0] = total++;
                        // Field i goes to column i+1. A field that is empty or only whitespace is
                        // not assigned, so that column stays DBNull.
                        if (registro[0] != null && !string.IsNullOrEmpty(registro[0].ToString().Trim()))
                        { row[1] = registro[0].ToString(); }
                        if (registro[1] != null && !string.IsNullOrEmpty(registro[1].ToString().Trim()))
                        { row[2] = registro[1].ToString(); }
                        if (registro[2] != null && !string.IsNullOrEmpty(registro[2].ToString().Trim()))
                        { row[3] = registro[2].ToString(); }
                        if (registro[3] != null && !string.IsNullOrEmpty(registro[3].ToString().Trim()))
                        { row[4] = registro[3].ToString(); }
                        if (registro[4] != null && !string.IsNullOrEmpty(registro[4].ToString().Trim()))
                        { row[5] = registro[4].ToString(); }
                        if (registro[5] != null && !string.IsNullOrEmpty(registro[5].ToString().Trim()))
                        { row[6] = registro[5].ToString(); }
                        if (registro[6] != null && !string.IsNullOrEmpty(registro[6].ToString().Trim()))
                        { row[7] = registro[6].ToString(); }
                        if (registro[7] != null && !string.IsNullOrEmpty(registro[7].ToString().Trim()))
                        { row[8] = Convert.ToDateTime(registro[7].ToString()); }
                        if (registro[8] != null && !string.IsNullOrEmpty(registro[8].ToString().Trim()))
                        { row[9] = registro[8].ToString(); }
                        if (registro[9] != null && !string.IsNullOrEmpty(registro[9].ToString().Trim()))
                        { row[10] = registro[9].ToString(); }
                        if (registro[10] != null && !string.IsNullOrEmpty(registro[10].ToString().Trim()))
                        { row[11] = registro[10].ToString(); }
                        if (registro[11] != null && !string.IsNullOrEmpty(registro[11].ToString().Trim()))
                        { row[12] = registro[11].ToString(); }
                        TablaTemporal.Rows.Add(row);
                        
                    }
                }
                return TablaTemporal;
                }
            }
            catch (Exception ex) { throw new Exception(string.Format(@"TextToRow: {0}", ex.Message)); }
        }

        /// <summary>
        /// Runs the comparison phase. It extracts the zip, loads its text files, queries the stored
        /// UUIDs for the chosen dates, left-joins the two, and opens xANC590010 with whatever is
        /// missing. It always closes this form at the end. When nothing is missing it closes
        /// without opening the download form.
        /// </summary>
        public void SaveAnalysis(string pathZip, string filename)
        {
            try
            {
                IncrementProgressGeneral(3, "Finalizado.", 3);
                MessageToSplash("Comparando...", "");

                // The zip's folder is found by removing the file name from the full path. This
                // also removes any other occurrence of that name in the path.
                var dirPath = pathZip.Replace(filename, "");
                Directory.CreateDirectory(dirPath);
                // Old text files are deleted first so that only the text files from this package
                // are read below.
                string[] filetxt = Directory.GetFiles(dirPath, "*.txt");
                DataTable dtAuxiliar;

                foreach (var item in filetxt)
                { File.Delete(item); }

                using (ZipFile zf = ZipFile.Read(pathZip))
                {
                    zf.ExtractAll(dirPath, ExtractExistingFileAction.OverwriteSilently);
                    zf.Dispose();
                }

                // Every extracted text file is appended to TablaTemporal, and the return value is
                // not needed because the table is shared.
                filetxt = Directory.GetFiles(dirPath, "*.txt");
                foreach (var item in filetxt)
                { FileToTable(item); }

                // Both bounds are truncated to midnight and BETWEEN includes both ends. Only rows
                // with NUM_DOC above zero are counted as stored.
                string sql = @"SELECT UPPER(UUIDSAT) as UUIDSAT FROM gMaestraSAT WHERE NUM_DOC>0 and FechaFacturacionSAT BETWEEN dateadd(dd, datediff(dd, 0, '{0}'), 0) and dateadd(dd, datediff(dd, 0, '{1}'), 0)";
                string InitialDateString = InitialDateEdit.DateTime.ToString("yyyy-MM-dd");
                // The final date is moved one day ahead so the whole final day is covered. For 1
                // to 5 March, the query runs from 1 March 00:00 to 6 March 00:00 inclusive.
                string FinalDateString = FinalDateEdit.DateTime.AddDays(1).ToString("yyyy-MM-dd");
                dtAuxiliar = SqlHelper.ExecuteDatatable(string.Format(sql, InitialDateString, FinalDateString), CONFIG.SystemConnectionString);
                // This is a left join of file rows to stored UUIDs. A file row with no match gets
                // UUID2 = "" and is kept as missing. The SQL upper-cases UUIDSAT and the join
                // compares strings exactly, so a file UUID matches only when it is also upper
                // case.
                var listFaltantes = TablaTemporal.AsEnumerable().GroupJoin(dtAuxiliar.AsEnumerable(), m => m.Field<string>("UUID"), b => b.Field<string>("UUIDSAT"), (m, temp) => new {m, temp})
                    .SelectMany(a => a.temp.DefaultIfEmpty(), (a, leftJoin) => new { UUID = a.m.Field<string>("UUID"), RFCReceptor = a.m.Field<string>("RFCReceptor"), RFCEmisor = a.m.Field<string>("RFCEmisor"), UUID2 = leftJoin == null ? "" : leftJoin.Field<string>("UUIDSAT") }).ToList().Where(x => x.UUID2 == "").ToList();

                MessageToSplash("Lanzando descarga...", "");

                var UUIDEmitidos = string.Empty;
                var UUIDRecibidos = string.Empty;
                // The missing count is shown only when at least one voucher is missing. Otherwise
                // the label keeps its previous text.
                if (listFaltantes != null && listFaltantes.Count > 0)
                {
                    FaltanteslabelControl.Text = string.Format("Comprobantes Faltantes: {0}", listFaltantes.Count);

                    CLS_CompaniaBAL clsCompaniaBAL = new CLS_CompaniaBAL();
                    var rfc = clsCompaniaBAL.GetCompaniaInfo().Rfc;
                    foreach (var UUID in listFaltantes)
                    {
                        // A missing voucher whose issuer RFC, once trimmed, equals the company RFC
                        // counts as issued, and every other voucher counts as received. For
                        // missing A (issued by the company), B and C, the lists become "A" and
                        // "B,C".
                        if (UUID.RFCEmisor.Trim().Equals(rfc))
                        {
                            if(string.IsNullOrEmpty(UUIDEmitidos))
                                UUIDEmitidos = UUID.UUID;
                            else
                                UUIDEmitidos += string.Format(",{0}",UUID.UUID);
                        }
                        else
                        {
                            if(string.IsNullOrEmpty(UUIDRecibidos))
                                UUIDRecibidos = UUID.UUID;
                            else
                                UUIDRecibidos += string.Format(",{0}", UUID.UUID);
                        }
                    }
                    
                    // The login and clearing of shared CLS_SATProcess state happen before the wait
                    // form closes. CurrentSettings is reset before xANC590010 is created and shown
                    // modally with the two comma-joined lists.
                    LoginCleanTables();
                    CloseSplash();
                    xANC590010 frm = new xANC590010();
                    CLS_SATProcess.CurrentSettings = new CLS_SATProcess_Info();
                    frm.IsAuto = true;
                    frm.UUIDEmitidos = UUIDEmitidos;
                    frm.UUIDRecibidos = UUIDRecibidos;
                    frm.ShowDialog();
                }

                // These lines run whether or not anything was missing.
                startbarButtonItem.Enabled = true;
                CloseSplash();
                Close();
            }
            catch (Exception ex) { throw new Exception(string.Format(@"SaveAnalysis: {0}", ex.Message)); }
        }

        #region WS

        /// <summary>
        /// Sends the metadata download request. The request info is updated through the ref
        /// parameter, and the caller then checks its CodEstatus. A non-empty message returned by
        /// the service call is treated as failure and rethrown with this method's prefix.
        /// </summary>
        private void ExecEnviarSolicitud(ref CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {
                IncrementProgressGeneral(0,"Enviando Solicitud", 3);
                MessageToSplash("Enviando Solicitud..", "");
                // The request type is fixed to Metadata, so the package holds text listings rather
                // than XML vouchers.
                var msg = CLS_SATWSProcess.SendRequestWSSAT(ref SATWSSolicitudInfo, Requester.TipoDescargaMasivaTerceros.Metadata);
                if (!string.IsNullOrEmpty(msg))
                {
                    throw new Exception(msg);
                }
            }
            catch (Exception ex) { throw new Exception(string.Format(@"ExecEnviarSolicitud: {0}", ex.Message)); }
        }

        /// <summary>
        /// Downloads only the first package listed by the verification, renames it and passes it to
        /// SaveAnalysis. With no verification or no packages, it shows a notice only when
        /// showMesssages is set and otherwise does nothing.
        /// </summary>
        private void ExecDescargarSolicitud(ref CLS_SolicitudInfo SATWSSolicitudInfo,CLS_VerificacionInfo iVerificacion)
        {
            try
            {
                IncrementProgressGeneral(2, "Descargando...", 3);
                MessageToSplash("Descargando..", "");
                // This is the same folder that startbarButtonItem_ItemClick searches for cached
                // zips, so a downloaded package can be reused by a later run with the same
                // parameters.
                var iFolderPath = string.Format(@"{0}\Importacion xml\DescargasZip\Metadatos", Environment.CurrentDirectory);
                if (iVerificacion != null && iVerificacion.Paquetes.Count > 0)
                {
                    var msg = string.Empty;
                    // A non-empty message from the download aborts the run even when package info
                    // was returned.
                    var DescargaInfo = CLS_SATWSProcess.DownloadFromSWSATOneByOne(ref SATWSSolicitudInfo, iFolderPath, ref msg, iVerificacion.Paquetes[0]);
                    if (!string.IsNullOrEmpty(msg))
                    { throw new Exception(msg); }

                    if (DescargaInfo != null)
                    {
                        renameZip(ref DescargaInfo, SATWSSolicitudInfo);
                        SaveAnalysis(DescargaInfo.RutaZip, DescargaInfo.NombreZip);
                    }
                }
                else if (showMesssages)
                { MessageBox.Show("Se esperaba la informacion de los paquetes a descargar", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information); }
            }
            catch (Exception ex) { throw new Exception(string.Format(@"ExecDescargarSolicitud: {0}", ex.Message)); }
        }

        /// <summary>
        /// Polls the verification until the request status becomes Terminada, up to 10 calls. It
        /// returns the last result, which can still be null or unfinished, so the caller must check
        /// EstatusAuditaNET.
        /// </summary>
        private CLS_VerificacionInfo ExecVerificarSolicitud(ref CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {
                IncrementProgressGeneral(1, "Verificando Solicitud", 3);
                CLS_VerificacionInfo iVerificacion = null;
                var reintento = 0;
                // Each unfinished attempt is followed by a 60-second sleep on the UI thread,
                // including after the tenth. In the worst case the form is blocked for about 10
                // minutes.
                do
                {
                    MessageToSplash("Verificando..", "");
                    iVerificacion = CLS_SATWSProcess.VerifyRequestWSSAT(ref SATWSSolicitudInfo);
                    reintento++;
                    if (iVerificacion == null || SATWSSolicitudInfo.EstatusAuditaNET != SolicitudSAT.Status.Terminada)
                    {
                        MessageToSplash("Verificando Solicitud", string.Format("Reintento [{0}], espere un minuto.", reintento));
                        System.Threading.Thread.Sleep(60*1000);
                    }

                } while (reintento < 10 && (iVerificacion == null  || (iVerificacion != null &&
                                                                      SATWSSolicitudInfo.EstatusAuditaNET !=
                                                                      SolicitudSAT.Status
                                                                          .Terminada)));

                return iVerificacion;
            }
            catch (Exception ex)
            {
                // The wait form is closed here because the exception leaves the normal flow that
                // would close it.
                CloseSplash();
                throw new Exception(string.Format(@"ExecVerificarSolicitud: {0}", ex.Message));
            }
        }

        #endregion

        /// <summary>
        /// In auto mode, it shows the login form until one attempt succeeds, for at most three
        /// attempts. It then empties every shared CLS_SATProcess collection that is not null and
        /// marks the search as finished. Any exception, including the login failure, is replaced by
        /// one generic message.
        /// </summary>
        private void LoginCleanTables()
        {
            try
            {
                if (IsAuto)
                {
                    int attemptLogin = 0;
                    bool isReady = true;

                    // A login counts as successful only with no error message, a browser present,
                    // the expected portal address loaded, and the search panel element present in
                    // its document.
                    while (isReady)
                    {
                        attemptLogin = attemptLogin + 1;
                        bool isLogged = true;
                        var frmLogin = new xANC100013();
                        frmLogin.Size = new System.Drawing.Size(5,5);
                        frmLogin.AttemptLogin = attemptLogin;
                        frmLogin.ShowDialog();

                        if (!string.IsNullOrEmpty(frmLogin.ErrorMessage))
                        {
                            isLogged = false;
                        }
                        else if (frmLogin.WebBrowserSAT == null)
                        {
                            isLogged = false;
                        }
                        else if (frmLogin.WebBrowserSAT != null)
                        {
                            if (frmLogin.WebBrowserSAT.Url.ToString() != "https://portalcfdi.facturaelectronica.sat.gob.mx/")
                            {
                                isLogged = false;
                            }
                            else if (frmLogin.WebBrowserSAT != null && frmLogin.WebBrowserSAT.Document != null && frmLogin.WebBrowserSAT.Document.GetElementById("ctl00_MainContent_UpnlBusqueda") == null)
                            {
                                isLogged = false;
                            }
                        }

                        frmLogin.Dispose();

                        // The third failed attempt throws, and a success on any attempt ends the
                        // loop.
                        if (!isLogged && attemptLogin == 3)
                        {
                            throw new Exception("No se pudo iniciar sesión en SAT");
                        }
                        if (isLogged)
                        {
                            isReady = false;
                        }
                    }
                }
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
                // These flags are reset after the collections so that the shared state reads as a
                // finished search with no metadata mode.
                CLS_SATProcess.IsMetadata = false;
                CLS_SATProcess.CurrentStep = CLS_SATProcess.SATStep.SearchFinished;
            }
            catch (Exception)
            {
                throw new Exception("No se pudo iniciar sesion en el SAT");
            }
        }
        #region MessageToSplash
        /// <summary>
        /// Creates the wait-form manager on first use and shows the form if it is hidden, so
        /// callers can update the text without checking state first.
        /// </summary>
        void MessageToSplash(string _caption,string _description)
        {
            if (splash == null) { splash = new SplashScreenManager(this, typeof(WaitForm1), false, false); }
            if (!splash.IsSplashFormVisible) { splash.ShowWaitForm(); }
            splash.SetWaitFormCaption(_caption);
            splash.SetWaitFormDescription(_description);
        }

        /// <summary>
        /// Disposes the manager and clears the field, so a later MessageToSplash call creates a
        /// new one.
        /// </summary>
        void CloseSplash()
        {
            if (splash != null)
            {
                if (splash.IsSplashFormVisible) { splash.CloseWaitForm(); }
                splash.Dispose();
                splash = null;
            }
        }
        #endregion

        /// <summary>
        /// Sets the bar to i out of total. For steps 0, 1, 2 and 3 of 3 it shows 0, 33.3, 66.7 and
        /// 100 percent.
        /// </summary>
        void IncrementProgressGeneral(int i,string msj,int total)
        {
            BusqProgressBarControl.EditValue = ((i / (double)total) * 100);
            BusquedaLabelControl.Text = string.Format(@"Progreso de Busqueda: {0}", msj);
            // The whole process runs on the UI thread, so pending messages are pumped here to let
            // the bar and label repaint.
            Application.DoEvents();
        }

        /// <summary>
        /// Renames the downloaded zip to the cache name, updating both the path and the name in the
        /// ref parameter so SaveAnalysis receives the new values.
        /// </summary>
        private void renameZip(ref CLS_DescargaInfo DescargaInfo, CLS_SolicitudInfo SolicitudInfo)
        {
            try
            {
                if (DescargaInfo != null && !string.IsNullOrEmpty(DescargaInfo.RutaZip) && !string.IsNullOrEmpty(DescargaInfo.NombreZip))
                {
                    // The name format and the "E"/"R" flag must stay identical to the one built in
                    // startbarButtonItem_ItemClick, or cached packages will never be found. For
                    // company RFC X, 1 to 5 March 2024 and issued invoices the name is X_010324_050324_E.zip.
                    string newFileName = string.Format("{0}_{1}_{2}_{3}.zip", SolicitudInfo.RFCSolicitante, SolicitudInfo.FechaInicial.ToString("ddMMyy"), SolicitudInfo.FechaFinal.ToString("ddMMyy"), (InvoicesCheckEdit.Checked) ? "E" : "R");

                    // The old path is kept before RutaZip is rewritten because File.Move needs
                    // both paths.
                    string oldPath = DescargaInfo.RutaZip;
                    DescargaInfo.RutaZip = DescargaInfo.RutaZip.Replace(DescargaInfo.NombreZip, newFileName);
                    DescargaInfo.NombreZip = newFileName;
                    // File.Move throws if a file with the new name already exists, and the error
                    // is rethrown with a "renameZip:" prefix.
                    File.Move(oldPath, DescargaInfo.RutaZip);
                }
            }
            catch (Exception ex) { throw new Exception(string.Format(@"renameZip: {0}", ex.Message)); }
        }

        /// <summary>
        /// Validates the company data, the web-service permission and the general configuration,
        /// closing the form on the first failure. It then fills the defaults and, in auto mode,
        /// starts the process. Any exception closes the form silently.
        /// </summary>
        private void xANC630010_Load(object sender, EventArgs e)
        {
            try
            {
                FormNameBarStaticItem.Caption = Name;
                CLS_CompaniaBAL clsCompaniaBAL = new CLS_CompaniaBAL();
                
                CLS_CompaniaInfo iCompaniaInfo = clsCompaniaBAL.GetCompaniaInfo();

                if (iCompaniaInfo == null)
                {
                    if (showMesssages)
                    { MessageBox.Show("Falta configurar datos de la Empresa", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information); }
                    Close();
                    return;
                }
                if (!CLS_RequestService.CanUseAnalysisByWS(iCompaniaInfo.Rfc))
                {
                    MessageBox.Show("No tiene acceso a las opciones de análisis de metadatos por WS\nContacte con soporte técnico.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    Close();
                    return;
                }

                CLS_GeneralConfig_BAL iGeneralConfig_BAL = new CLS_GeneralConfig_BAL();

                if (iGeneralConfig_BAL.GetGeneralConfigInfo() == null)
                {
                    if (showMesssages)
                    { MessageBox.Show("Falta guardar la configuración general", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information); }
                    Close();
                    return;
                }


                // The label's designer text holds {0} and {1}, which are filled here with the RFC
                // and the business name. This works only once, because the placeholders are gone
                // after the first call.
                CompanyLabelControl.Text = string.Format(CompanyLabelControl.Text, iCompaniaInfo.Rfc, iCompaniaInfo.RazonSocial);
                InitialDateEdit.EditValue = DateTime.Today;
                FinalDateEdit.EditValue = DateTime.Today;
                // This static setting turns off cross-thread control checks for the whole process,
                // not only for this form.
                Control.CheckForIllegalCrossThreadCalls = false;
                if (IsAuto)
                {
                    InvoicesCheckEdit.Checked = SaveInvoice;
                    ReceivedCheckEdit.Checked = SaveReceived;
                    InitialDateEdit.DateTime = InitialDate;
                    FinalDateEdit.DateTime = FinalDate;
                    // PerformClick runs the entire process synchronously inside Load. Its finally
                    // block closes the form before Load returns.
                    startbarButtonItem.PerformClick();
                }
            }
            catch (Exception)
            {
                Close();
            }
        }

        /// <summary>
        /// Runs one search: it reuses a cached package or requests, verifies and downloads a new
        /// one, then analyses it. Errors are shown only when showMesssages is set, and the finally
        /// block always closes the form.
        /// </summary>
        private void startbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // The button is disabled while the run is in progress.
                startbarButtonItem.Enabled = false;

                CLS_CompaniaBAL clsCompaniaBAL = new CLS_CompaniaBAL();
                CLS_CompaniaInfo iCompaniaInfo = clsCompaniaBAL.GetCompaniaInfo();
                string iMetadataFile = string.Format(@"{0}{1}", Environment.CurrentDirectory, @"\Importacion xml\DescargasZip\Metadatos\");
                string fileFiltro1 = @"{0}_{1}_{2}_{3}.zip";
                string rfc = iCompaniaInfo.Rfc;
                // Only the Emitidos check box sets the flag, so when both boxes are checked the
                // name ends in "E".
                string filename = string.Format(fileFiltro1, rfc, InitialDateEdit.DateTime.ToString("ddMMyy"), FinalDateEdit.DateTime.ToString("ddMMyy"), (InvoicesCheckEdit.Checked) ? "E" : "R");

                Directory.CreateDirectory(iMetadataFile);
                // A package already downloaded for the same RFC, start date, final date and E/R
                // flag is reused and the web service is skipped.
                string[] pathZIP = Directory.GetFiles(iMetadataFile, filename, SearchOption.AllDirectories);
                if (pathZIP != null && pathZIP.Length > 0)
                {
                    SaveAnalysis(pathZIP[0], filename);
                    return;
                }

                // FechaFinal becomes the last second of the final day. A final date of 5 March
                // gives 5 March 23:59:59. Each RFC filter is set only when its box is checked, so
                // both or neither can be set.
                CLS_SolicitudInfo iSolicitudInfo = new CLS_SolicitudInfo
                {
                    FechaSolicitud = DateTime.Now,
                    FechaInicial = InitialDateEdit.DateTime,
                    FechaFinal = FinalDateEdit.DateTime.AddDays(1).AddSeconds(-1),
                    RFCSolicitante = iCompaniaInfo.Rfc,
                    RFCEmisor = (InvoicesCheckEdit.Checked) ? iCompaniaInfo.Rfc : "",
                    RFCReceptor = (ReceivedCheckEdit.Checked) ? iCompaniaInfo.Rfc : "",
                };
                ExecEnviarSolicitud(ref iSolicitudInfo);
                // Any status code other than "5000" aborts the run before verification starts.
                if (iSolicitudInfo.CodEstatus != "5000")
                {
                    throw new Exception("Solicitud no aceptada.");
                }
                CLS_VerificacionInfo iVerificacion = ExecVerificarSolicitud(ref iSolicitudInfo);
                // The status is read from the request info updated by ExecVerificarSolicitud, not
                // from the returned verification object.
                if (iSolicitudInfo.EstatusAuditaNET == SolicitudSAT.Status.Terminada )
                {
                    ExecDescargarSolicitud(ref iSolicitudInfo, iVerificacion);
                }
                else
                {
                    throw new Exception("Se termino el proceso de validacion sin un estatus valido para la descarga");    
                }
                
                return;
            }
            catch (Exception ex)
            {
                if (showMesssages)
                {
                    MessageBox.Show(string.Format(@"startbarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);    
                }
            }
            finally { Close(); }

        }
    }
}
