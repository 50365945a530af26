/*
 * Drives a form that sends bulk-download requests to the SAT web service for a date range, one
 * request per selected kind (Metadata, then CFDI). On load it reads the company and general
 * configuration and fills the grid of open requests. When IsAuto is set, it also fills the fields
 * from ParameterList and clicks Enviar by itself. The Enviar handler validates the form and the
 * analysed-day records, then skips any request already known locally or on the central server. It
 * sends new requests and stores accepted ones both locally and centrally. The bEnableEvents
 * reentrancy flag and the ExecMonitor counter tie these steps together within one click, and at
 * the end the handler may start the monitor process.
 */
using AuditaNET.Classes;
using DevExpress.XtraEditors;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.MonitorSAT;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.Classes;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml.Linq;

namespace AuditaNET.Forms.SATWSProcess
{
    /// <summary>
    /// Inherits the ribbon base form; RibbonControl, ClientPanel, FormNameBarStaticItem and the
    /// bEnableEvents flag used below come from that base, since this class declares none of them.
    /// </summary>
    public class xANC340011 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Used once in Load to read the company record, whose RFC becomes the requester and fills
        /// the issuer or receiver field.
        /// </summary>
        private CLS_CompaniaBAL CompanyBAL = new CLS_CompaniaBAL();

        /// <summary>
        /// Positional arguments read only by the Load handler in automatic mode. [0] and [1] are
        /// the dates, [2] is "0" for issued or "1" for received, [3] is the overwrite flag and [4]
        /// is the keep-XML flag. [5] is the number of days back from today, ignored unless above 0,
        /// and [6] picks the final day. Malformed entries make Convert throw, and the form then
        /// shows the error and closes.
        /// </summary>
        public List<string> ParameterList { get; set; }
        /// <summary>
        /// When true, Load submits by itself, interactive prompts and the result box are skipped,
        /// the monitor is launched and the form closes at the end of the submit handler.
        /// </summary>
        public bool IsAuto { get; set; }
        public bool dontOpenMonitor { get; set; }
        /// <summary>
        /// Set in Load; a null record aborts loading, so validation, IsRankValid and the radio
        /// handler read its Rfc directly.
        /// </summary>
        private CLS_CompaniaInfo CompanyInfo;
        /// <summary>
        /// Set in Load; a null record or one with Id 0 or below aborts loading. Supplies the
        /// default checkbox states, the ForceAnalysis switch read by IsRankValid and the monitor
        /// mode read by LaunchVerifyForm.
        /// </summary>
        private CLS_GeneralConfig_Info GeneralConfigInfo;
        /// <summary>
        /// Splash del sistema.
        /// </summary>
        private SplashScreenManager splash = null;
        /// <summary>
        /// Número de solicitudes procesadas que quedan en espera para lanzar el monitor.
        /// </summary>
        private int ExecMonitor = 0;


        /// <summary>
        /// Only builds the controls; company and configuration are read in the Load handler, so
        /// IsAuto and ParameterList must be set before the form is shown.
        /// </summary>
        public xANC340011()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Metodo que sirve para cargar los datos de una solicitud al grid.
        /// </summary>
        private void LoadData()
        {
            CLS_Solicitud_BAL SolicitudBAL = new CLS_Solicitud_BAL();
            // Only requests still Aceptada or in Recuperacion are listed, so a request put into
            // recovery by the submit handler appears here once the grid reloads.
            int[] EstatusIds = new int[2] {
                (int)SolicitudSAT.Status.Aceptada,
                (int)SolicitudSAT.Status.Recuperacion,
            };
            var L = SolicitudBAL.GetEntityObjectByEstatus(EstatusIds);
            // Rebinding happens after every submission from the submit handler's finally block and
            // on the Actualizar button.
            SolicitudGridControl.DataSource = L;
            SolicitudGridControl.RefreshDataSource();
        }

        /// <summary>
        /// Verifica que un formulario sea valido antes de hacer un envió al servidor SAT
        /// </summary>
        /// <returns>Valido|Invalido</returns>
        private bool IsFormValid()
        {
            // Each failing check overwrites Message, so when several fail only the last one's text
            // is shown. For example, with both RFCs empty the ownership check fires first, the
            // empty-RFC check replaces its text, and a missing voucher type replaces both.
            var Message = string.Empty;

            // Convert.ToString of a null EditValue gives an empty string, so an untouched date
            // editor counts as missing.
            if (string.IsNullOrEmpty(Convert.ToString(InicialDateEdit.EditValue)))
                Message = "Falta capturar la fecha inicial";

            if (string.IsNullOrEmpty(Convert.ToString(FinalDateEdit.EditValue)))
                Message = "Falta capturar la fecha final";

            // An equal start and end day passes; the submit handler later widens the end to cover
            // the whole day.
            if (DateTime.Compare(InicialDateEdit.DateTime, FinalDateEdit.DateTime) > 0)
                Message = "La fecha inicial debe ser menor a la final";

            // The company must be issuer or receiver; TypeRadioGroup_SelectedIndexChanged normally
            // puts its RFC into one of the two fields.
            if (EmisorTextEdit.Text != CompanyInfo.Rfc && ReceptorTextEdit.Text != CompanyInfo.Rfc)
                Message = "Al menos un RFC especificado debe corresponder a la empresa";

            if (string.IsNullOrEmpty(EmisorTextEdit.Text) && string.IsNullOrEmpty(ReceptorTextEdit.Text))
                Message = "Falta capturar el RFC de Emisor o RFC Receptor (al menos debe especificar uno)";
            if (TypeRadioGroup.SelectedIndex == -1)
                Message = "Seleccione el tipo de comprobante";

            // At least one request kind is required; both checkboxes start checked in the
            // designer.
            if (!MetadatacheckEdit.Checked && !CFDIcheckEdit.Checked)
                Message = "Seleccione el tipo de Solicitud";


            if (!string.IsNullOrEmpty(Message))
                MessageBox.Show(Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);

            // True only when no check set a message; for false the message box has already been
            // shown.
            return string.IsNullOrEmpty(Message);
        }

        /// <summary>
        /// Verifica que el rango analizado por el monitor sea valido.
        /// </summary>
        /// <returns>Valido | Invalido</returns>
        private bool IsRankValid()
        {
            // When the general configuration does not enforce analysis, the range is accepted
            // without consulting the daily records.
            if (!GeneralConfigInfo.ForceAnalysis)
                return true;

            CLS_SatCfdiDiario_BAL bal = new CLS_SatCfdiDiario_BAL();
            // L_days yields one entry per day of the range, and L_inSystem the stored per-day
            // analysis records for the same range.
            var L_days = CLS_SatCfdiDiario_BAL.GetDaysFromRank(InicialDateEdit.DateTime, FinalDateEdit.DateTime);
            var L_inSystem = bal.GetEntityObjectByRank(InicialDateEdit.DateTime, FinalDateEdit.DateTime);
            var Message = string.Empty;
            var Message2 = string.Empty;
            var SumCant = 0;
            // Chooses the record kind to compare: issued (TipoComprobante 0) when the company is
            // the issuer, received (1) otherwise.
            var IsInvoice = CompanyInfo.Rfc == EmisorTextEdit.Text;
            foreach (var iDay in L_days)
            {
                // Days match on their yyyy-MM-dd text, so the time part of either date does not
                // matter.
                var obj = L_inSystem.Find(x => Convert.ToInt32(x.TipoComprobante) == (IsInvoice ? 0 : 1) && ((x.Fecha).ToString("yyyy-MM-dd") == (iDay.Fecha).ToString("yyyy-MM-dd")));

                if (obj != null)
                {
                    // Counts of analysed days are summed to estimate how many vouchers the request
                    // would return.
                    SumCant += obj.Cantidad;
                    // Days flagged MasQuinientos are gathered for a warning, since their count
                    // cannot be taken as exact.
                    if (obj.MasQuinientos)
                    {
                        Message2 += string.IsNullOrEmpty(Message2) ? iDay.Fecha.ToString("yyyy-MM-dd") : string.Format(",{0}", iDay.Fecha.ToString("yyyy-MM-dd"));
                    }
                }
                else
                {
                    // Days with no analysis record build a comma-separated list, first day without
                    // a leading comma, each later day prefixed by one.
                    Message += string.IsNullOrEmpty(Message) ? iDay.Fecha.ToString("yyyy-MM-dd") : string.Format(",{0}", iDay.Fecha.ToString("yyyy-MM-dd"));
                }
            }

            // Any unanalysed day blocks the request at once, before the inexact-day warning or the
            // total limit are looked at.
            if (!string.IsNullOrEmpty(Message))
            {
                MessageBox.Show("No puede continuar.\nLos siguientes días no han sido analizados previamente: \n" + Message + "\nSe requiere ejecutar el proceso de análisis.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return false;
            }

            if (!string.IsNullOrEmpty(Message2))
            {
                // Any answer other than Yes cancels the request.
                if (MessageBox.Show(string.Format("ADVERTENCIA.{1}Fechas encontradas con más de 500 en un segundo: {0} {1}No se pudo determinar con exactidud de la cantidad de comprobantes. {1}¿Realmente desea continuar?", Message2, Environment.NewLine), "Advertencia", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) != DialogResult.Yes)
                {
                    return false;
                }
            }


            // Hard cap on the estimated total: days counted 150000, 40000 and 20000 sum to 210000
            // and block the request, while exactly 200000 still passes.
            if (SumCant > 200000)
            {
                Message = "No puede continuar.\nNo se puede realizar esta solicitud con este rango, porque regresará más de 200,000 comprobantes. \nIntente buscar por rangos menores.";
                MessageBox.Show(Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

            // Message can only be non-empty here because of the cap, since the missing-day case
            // has already returned.
            return string.IsNullOrEmpty(Message);
        }

        /// <summary>
        /// Desmarca los componentes del formulario.
        /// </summary>
        private void ClearControls()
        {
            // Resets only the dates, RFC fields and voucher type; the import, file and
            // request-kind checkboxes keep their values for the next request.
            InicialDateEdit.DateTime = DateTime.Today;
            FinalDateEdit.DateTime = DateTime.Today;
            EmisorTextEdit.Text = string.Empty;
            ReceptorTextEdit.Text = string.Empty;
            // Index -1 matches neither branch of TypeRadioGroup_SelectedIndexChanged, so the RFC
            // fields stay empty.
            TypeRadioGroup.SelectedIndex = -1;
        }

        /// <summary>
        /// Este metodo lanza el proceso del Monitor SAT si el usuario tiene el permiso
        /// </summary>
        private void LaunchVerifyForm()
        {
            // Default code for the monitor; it switches to the other code when the monitor
            // configuration file lists the current project.
            var Efirma = "ANFB";
            if (System.IO.File.Exists(Properties.Resources.MonitorConfigFileName))
            {
                var MonitorInfo = MonitorSAT.LoadFromFile(Properties.Resources.MonitorConfigFileName);
                // int.Parse throws when the configured project code is not numeric, and the
                // exception leaves this method.
                if (MonitorInfo.Proyectos.Exists(x => x.IdProyecto == int.Parse(CONFIG.ProjectCode)))
                    Efirma = "ANFC";
            }

            // The monitor starts only in automatic monitor mode and only when a permission set is
            // returned with entry 6 enabled; in every other case nothing happens.
            if (GeneralConfigInfo.MonitorAutomatico == CLS_GeneralConfig_Info.TipoMonitor.Automatico)
            {
                CLS_PERMISOS pemisos = new CLS_PermissionBAL().GetUserPermissionsOverAuditaNet();
                if (pemisos != null)
                {
                    if (pemisos[6])
                    {
                        // The executable in the startup folder is started and not awaited, so this
                        // form goes on reloading or closing while it runs.
                        var proc = new Process();
                        proc.StartInfo.FileName = Path.Combine(System.Windows.Forms.Application.StartupPath, "AuditaNET.exe");
                        // Arguments are login, password, the chosen code and two literal 1 values;
                        // the three text values pass through QuoteArgument so spaces and quotes
                        // survive command-line splitting.
                        var _args = String.Format("{0} {1} {2} {3} {4}", QuoteArgument(Convert.ToString(gUsuario.Login)), QuoteArgument(Convert.ToString(gUsuario.Password)), QuoteArgument(Efirma), 1, 1);
                        proc.StartInfo.Arguments = _args;
                        proc.StartInfo.UseShellExecute = false;
                        // The child gets the current directory, which may differ from the startup
                        // folder used to locate the executable.
                        proc.StartInfo.WorkingDirectory = Environment.CurrentDirectory;
                        proc.Start();
                    }
                }
            }
        }

        /// <summary>
        /// Encierra un argumento entre comillas para la línea de comandos de un proceso.
        /// </summary>
        private static string QuoteArgument(string value)
        {
            // A null or empty value becomes an explicit pair of quotes so the argument still takes
            // its position.
            if (string.IsNullOrEmpty(value))
                return "\"\"";

            var sb = new StringBuilder("\"");
            // Backslashes are only counted here and written once the next character shows whether
            // they precede a quote.
            int backslashes = 0;
            foreach (char c in value)
            {
                if (c == '\\')
                {
                    backslashes++;
                    continue;
                }
                // Before a quote the pending backslashes are doubled and one more escapes the
                // quote, so x\"y becomes "x\\\"y"; before any other character they are written
                // unchanged.
                if (c == '"')
                    sb.Append('\\', backslashes * 2 + 1);
                else
                    sb.Append('\\', backslashes);
                sb.Append(c);
                backslashes = 0;
            }
            // Trailing backslashes are doubled so they do not escape the closing quote: C:\dir\
            // becomes "C:\dir\\".
            sb.Append('\\', backslashes * 2);
            sb.Append('"');
            return sb.ToString();
        }

        /// <summary>
        /// Envía el mensaje tanto en el título y descripción del Splash.
        /// </summary>
        /// <param name="_caption">Parámetro que indica el título del Splash.</param>
        /// <param name="_description">Parámetro que indica la descripción del Splash.</param>
        private void MessageToSplash(string _caption, string _description)
        {
            // The manager is created lazily and reused until CloseSplash disposes it, so the first
            // message after a close builds a new one.
            if (splash == null)
                splash = new SplashScreenManager(this, typeof(WaitForm1), false, false);

            // Showing is skipped when the wait form is already up, so repeated calls from the
            // submit handler only change the texts.
            if (!splash.IsSplashFormVisible)
                splash.ShowWaitForm();

            splash.SetWaitFormCaption(_caption);
            splash.SetWaitFormDescription(_description);
        }
        /// <summary>
        /// Cierra el splash
        /// </summary>
        private void CloseSplash()
        {
            // Does nothing once the field is null, so the submit handler can call it several
            // times, including from its finally block.
            if (splash != null)
            {
                if (splash.IsSplashFormVisible)
                    splash.CloseWaitForm();

                // Disposing and clearing the field makes the next MessageToSplash start from a new
                // instance.
                splash.Dispose();
                splash = null;
            }
        }

        /// <summary>
        /// Este método verifica si existe la solicitud en la bd del servidor y, de existir, obtiene su estatus y su IdSolicitud.
        /// Esto para evitar que se soliciten los mismos datos repetitivamente
        /// </summary>
        /// <param name="SATWSSolicitudInfo">Objeto con los datos de solicitud</param>
        /// <returns>Verdadero o falso en base a la consulta de solicitudes previas en el servidor</returns>
        private bool ExistRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo, ref int Id, ref string Estatus, ref string IdSolicitudSAT)
        {
            try
            {
                // Identifies the request by both range ends, the three RFCs and the request kind;
                // dates are sent as 24-hour text with the hour unpadded.
                System.Collections.Generic.Dictionary<string, string> L_Parameters = new System.Collections.Generic.Dictionary<string, string>();
                L_Parameters.Add("InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd H:mm:ss"));
                L_Parameters.Add("FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd H:mm:ss"));
                L_Parameters.Add("RFCRequest", SATWSSolicitudInfo.RFCSolicitante);
                L_Parameters.Add("RFCSender", SATWSSolicitudInfo.RFCEmisor);
                L_Parameters.Add("RFCReceiver", SATWSSolicitudInfo.RFCReceptor);
                L_Parameters.Add("RequestType", SATWSSolicitudInfo.TipoSolicitud);

                CLS_RequestService reqSvc = new CLS_RequestService();
                // Wraps the parameters into a "Solicitud" XML call for the central server and
                // reads the answer by element path.
                XDocument L_Document = reqSvc.CreateXML_Call("Solicitud", L_Parameters);
                XDocument L_Response = reqSvc.GetRequestSAT(L_Document);

                string Exist = reqSvc.GetValueAttrib(L_Response, new string[] { "Response", "Answer", "Result", "Value" });
                string Message = reqSvc.GetValueAttrib(L_Response, new string[] { "Response", "Answer", "Result", "Message" });
                string Comment = reqSvc.GetValueAttrib(L_Response, new string[] { "Response", "Answer", "Result", "Comments" });

                // A non-empty Comments value is treated as a server error and reaches the submit
                // handler as an exception, which shows it.
                if (!string.IsNullOrEmpty(Comment))
                    throw new Exception(Comment);

                // Value carries the central id of a matching request, and above 0 means a
                // duplicate. Convert.ToInt32 turns a null into 0 and throws on non-numeric text.
                if (Convert.ToInt32(Exist) > 0)
                {
                    // The ref outputs are written only on a match; otherwise the caller's values
                    // stay as passed.
                    Id = Convert.ToInt32(Exist);
                    Estatus = reqSvc.GetValueAttrib(L_Response, new string[] { "Response", "Entities", "Entity", "StatusSAT" });
                    IdSolicitudSAT = reqSvc.GetValueAttrib(L_Response, new string[] { "Response", "Entities", "Entity", "IdRequestSAT" });
                    return true;
                }
                return false;

            }
            catch (Exception ex)
            {
                // Every exception is rethrown, so this method either answers or fails the whole
                // submission.
                throw ex;
            }
        }

        /// <summary>
        /// Este método permite guardar una solicitud aceptada en la bd central.
        /// </summary>
        /// <param name="SATWSSolicitudInfo">Objeto con los datos de solicitud</param>
        /// <returns>El id de la solicitud en BD Central.</returns>
        private int SaveRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {
                // Same identity fields as the lookup, plus the SAT request id, a fixed "Aceptada"
                // status and Id "0" for a new central record.
                System.Collections.Generic.Dictionary<string, string> L_Parameters = new System.Collections.Generic.Dictionary<string, string>();
                L_Parameters.Add("InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd H:mm:ss"));
                L_Parameters.Add("FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd H:mm:ss"));
                L_Parameters.Add("RFCRequest", SATWSSolicitudInfo.RFCSolicitante);
                L_Parameters.Add("RFCSender", SATWSSolicitudInfo.RFCEmisor);
                L_Parameters.Add("RFCReceiver", SATWSSolicitudInfo.RFCReceptor);
                L_Parameters.Add("RequestType", SATWSSolicitudInfo.TipoSolicitud);
                L_Parameters.Add("IdRequestSAT", SATWSSolicitudInfo.IdSolicitud);
                L_Parameters.Add("StatusSAT", "Aceptada");
                L_Parameters.Add("Id", "0");

                CLS_RequestService reqSvc = new CLS_RequestService();
                XDocument L_Document = reqSvc.CreateXML_Call("Solicitud", L_Parameters);
                // Uses the save call instead of the lookup call; the answer has the same Value,
                // Message and Comments layout.
                XDocument L_Response = reqSvc.SaveRequestSAT(L_Document);

                string Exist = reqSvc.GetValueAttrib(L_Response, new string[] { "Response", "Answer", "Result", "Value" });
                string Message = reqSvc.GetValueAttrib(L_Response, new string[] { "Response", "Answer", "Result", "Message" });
                string Comment = reqSvc.GetValueAttrib(L_Response, new string[] { "Response", "Answer", "Result", "Comments" });

                if (!string.IsNullOrEmpty(Comment))
                    throw new Exception(Comment);

                // Value is the central id of the stored request.
                return Convert.ToInt32(Exist);


            }
            catch (Exception)
            {
                // Any failure, including a Comments error or a non-numeric Value, becomes -1. The
                // caller treats 0 or below as not saved and only logs it, leaving the local record
                // in place.
                return -1;
            }
        }


        private void xANC340011_Load(object sender, EventArgs e)
        {
            try
            {
                FormNameBarStaticItem.Caption = this.Name;
                this.Cursor = Cursors.WaitCursor;

                // Both dates default to today.
                InicialDateEdit.DateTime = DateTime.Today;
                FinalDateEdit.DateTime = DateTime.Today;

                // Company data is required; without it the exception below reaches the catch,
                // which shows the message and closes the form.
                CompanyInfo = CompanyBAL.GetCompaniaInfo();


                if (CompanyInfo == null)
                    throw new Exception("Falta configurar los datos de la empresa");

                SolicitanteLabelControl.Text = string.Format("{0} - {1}", CompanyInfo.Rfc, CompanyInfo.RazonSocial);

                // The grid is filled before the configuration check, so it loads even when the
                // form then closes for missing configuration.
                LoadData();
                CLS_GeneralConfig_BAL BAL = new CLS_GeneralConfig_BAL();
                GeneralConfigInfo = BAL.GetGeneralConfigInfo();

                var IsOk = true;

                // A missing configuration and a record with Id 0 or below are both treated as not
                // saved.
                if (GeneralConfigInfo == null)
                    IsOk = false;
                else if (GeneralConfigInfo.Id <= 0)
                    IsOk = false;
                if (!IsOk)
                    throw new Exception("Falta guardar la configuración general");

                // The checkboxes start from the stored configuration and may be changed per
                // request.
                ClientescheckEdit.Checked = GeneralConfigInfo.AutoImmportClient;
                ProovedorescheckEdit.Checked = GeneralConfigInfo.AutoImmportSupplier;
                TrabajadorescheckEdit.Checked = GeneralConfigInfo.AutoImmportTrabajador;
                ProductoscheckEdit.Checked = GeneralConfigInfo.AutoImmportProduct;
                ProvProdcheckEdit.Checked = GeneralConfigInfo.AutoImportSupplierProduct;
                TrabProcheckEdit.Checked = GeneralConfigInfo.AutoImportTrabajadorProduct;
                VisualizarcheckEdit.Checked = GeneralConfigInfo.VisualizarInmediatamente;


                // ParameterList drives the fields and the form submits itself; the submit handler
                // then closes it.
                if (IsAuto)
                {
                    InicialDateEdit.DateTime = Convert.ToDateTime(ParameterList[0]);
                    FinalDateEdit.DateTime = Convert.ToDateTime(ParameterList[1]);

                    // Setting the index also runs TypeRadioGroup_SelectedIndexChanged, which
                    // writes the same RFC and clears the other field. A value other than "0" or
                    // "1" leaves the type unset, and IsFormValid then rejects the request.
                    if (ParameterList[2] == "0")
                    {
                        EmisorTextEdit.Text = CompanyInfo.Rfc;
                        TypeRadioGroup.SelectedIndex = 0;
                    }
                    else if (ParameterList[2] == "1")
                    {
                        ReceptorTextEdit.Text = CompanyInfo.Rfc;
                        TypeRadioGroup.SelectedIndex = 1;
                    }

                    SobrescribirCompcheckEdit.Checked = ParameterList[3] == "1" ? true : false;
                    MantenerXMLcheckEdit.Checked = ParameterList[4] == "1" ? true : false;

                    // A positive day count overrides [0]. With [5] = "3" and [6] = "0" the range
                    // runs from three days ago through yesterday, while [6] = "1" asks only for
                    // the day three days ago. Any other [6] keeps the final date from [1].
                    if (Convert.ToInt32(ParameterList[5]) > 0)
                    {
                        InicialDateEdit.DateTime = DateTime.Today.AddDays(Convert.ToInt32(ParameterList[5]) * -1);

                        if (ParameterList[6] == "1")
                            FinalDateEdit.DateTime = InicialDateEdit.DateTime;
                        else if (ParameterList[6] == "0")
                            FinalDateEdit.DateTime = DateTime.Today.AddDays(-1);
                    }
                    // Both request kinds are forced on in automatic mode.
                    CFDIcheckEdit.Checked = true;
                    MetadatacheckEdit.Checked = true;
                    // Raises the submit handler from within Load.
                    SubmitBarButtonItem.PerformClick();
                }

            }
            catch (Exception ex)
            {
                // Any load failure, including bad ParameterList entries, is shown and the form
                // closes.
                MessageBox.Show("xANC340011_Load: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                this.Close();
            }
            finally
            {
                this.Cursor = Cursors.Default;
            }
        }

        private void SubmitBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // Each duplicate notice, status line and failure note below is written to the
                // user's activity log through this object.
                CLS_Bitacora bitBAL = new CLS_Bitacora();
                string m_Mensaje = string.Empty;
                this.Cursor = Cursors.WaitCursor;
                // The splash appears before validation; when validation fails, the finally block
                // closes it again.
                MessageToSplash("Enviando solicitud", string.Empty);

                // bEnableEvents blocks reentry while a submission runs and is restored in finally.
                // Validation short-circuits, so IsRankValid runs only for a valid form.
                if (bEnableEvents && IsFormValid() && IsRankValid())
                {
                    bEnableEvents = false;
                    MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                    #region Solicitud Metadata
                    // Metadata is processed first; a return inside this section also skips the
                    // CFDI request, though the finally block still runs.
                    if (MetadatacheckEdit.Checked)
                    {
                        var solicitudBAL = new CLS_Solicitud_BAL();
                        // FechaFinal is moved to the last second of the chosen day: midnight plus
                        // one day minus one second gives 23:59:59, so the whole final day is
                        // requested.
                        var solicitudInfo = new CLS_SolicitudInfo
                        {
                            FechaSolicitud = DateTime.Now,
                            FechaInicial = InicialDateEdit.DateTime,
                            FechaFinal = FinalDateEdit.DateTime.AddDays(1).AddSeconds(-1),
                            RFCSolicitante = CompanyInfo.Rfc,
                            RFCEmisor = EmisorTextEdit.Text,
                            RFCReceptor = ReceptorTextEdit.Text,
                            TipoSolicitud = "Metadata",
                            EstatusAuditaNET = SolicitudSAT.Status.Nueva,

                            ImportClients = ClientescheckEdit.Checked,
                            ImportEmployes = TrabajadorescheckEdit.Checked,
                            ImportProducts = ProductoscheckEdit.Checked,
                            ImportSuppliers = ProovedorescheckEdit.Checked,
                            ImportEmployesProduct = TrabProcheckEdit.Checked,
                            ImportSuplierProduct = ProvProdcheckEdit.Checked,

                            Overwrite = SobrescribirCompcheckEdit.Checked,
                            KeepFiles = MantenerXMLcheckEdit.Checked,
                            VerReporte = VisualizarcheckEdit.Checked,
                        };

                        // Looks for daily records in this range and voucher type that earlier
                        // requests already cover.
                        var isOnDb = new CLS_SatCfdiDiario_BAL().GetEntityObjectByRankStatus(solicitudInfo.FechaInicial, solicitudInfo.FechaFinal, TypeRadioGroup.SelectedIndex);

                        // Only interactive runs ask. Yes opens the viewer modally, then IsAuto is
                        // set, so nothing is sent and the finally block launches the monitor and
                        // closes this form.
                        if (!IsAuto && isOnDb.Count > 0)
                        {
                            CloseSplash();
                            if (MessageBox.Show("Algunas fechas se encuentran inmersas en solicitudes previas. ¿Desea visualizarlo?\n\nPulse Si para mostrarlas\nPulse No para omitir el mensaje y continuar con el envio de la solicitud", "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                            {
                                xANC440010 F = new xANC440010();
                                F.SolicitudInfo = solicitudInfo;
                                F.Tipo = TypeRadioGroup.SelectedIndex;
                                if (F.Tipo == 0)
                                    F.Text += " [Emitidos]";
                                else
                                    F.Text += " [Recibidos]";
                                F.ShowDialog();
                                IsAuto = true;
                                return;
                            }
                        }
                        MessageToSplash("Enviando solicitud", "Verificando su existencia");

                        // These are filled from the local database, or from the central server
                        // when the local one has no match.
                        int ID = 0;
                        string Estatus = string.Empty;
                        string IdSolicitud = string.Empty;

                        // Definimos si al menos una de las query ya se hizo
                        Boolean SolicitudMetadataOk = true;
                        //Verificamos en su base de datos
                        ID = solicitudBAL.SolicitudExist(solicitudInfo);

                        // A 0 from SolicitudExist means no local match, and only then is the
                        // central server asked. A local match supplies its SAT id and its status
                        // mapped to the server's status text.
                        if (ID == 0)
                        {
                            //Verificamos en su base de datos central
                            SolicitudMetadataOk = !ExistRequestOnServer(solicitudInfo, ref ID, ref Estatus, ref IdSolicitud);
                        }
                        else
                        {
                            SolicitudMetadataOk = false;
                            var solicitudDbLocal = solicitudBAL.GetEntityObject(ID);
                            IdSolicitud = solicitudDbLocal.IdSolicitud;
                            Estatus = CLS_Solicitud_BAL.GetEstatusEquivalent(solicitudDbLocal.EstatusAuditaNET);
                        }

                        // False marks a duplicate. It is logged, and in interactive runs shown
                        // when the status is Aceptada, empty, Descargada or Importada; other
                        // statuses end without a message.
                        if (!SolicitudMetadataOk)
                        {
                            string Mensaje = string.Format("Ya se ha solicitado previamente esta descarga [ IdSolicitud = {0} ], no se pueden enviar nuevamente los mismos parámetros. {1}", IdSolicitud, Environment.NewLine);
                            bitBAL.PushBitacora(gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Error, Mensaje);
                            if (Estatus == "Aceptada" || Estatus == "")
                            {
                                if (!IsAuto)
                                {
                                    MessageBox.Show(Mensaje, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                                }
                            }
                            else
                            {
                                if (!IsAuto
                                    && (Estatus == "Descargada"
                                    || Estatus == "Importada")
                                    )
                                    MessageBox.Show(Mensaje, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                            return;
                        }

                        MessageToSplash("Enviando solicitud", "Esperando respuesta del SAT");
                        // SendRequestWSSAT fills IdSolicitud, CodEstatus and Mensaje on the
                        // object; a non-empty return string is an error and goes to the catch
                        // block.
                        string m_Result = CLS_SATWSProcess.SendRequestWSSAT(ref solicitudInfo, Requester.TipoDescargaMasivaTerceros.Metadata);
                        if (!string.IsNullOrEmpty(m_Result))
                        {
                            throw new Exception(m_Result);
                        }

                        // This summary is shown at the end, with the CFDI summary appended when
                        // both kinds are sent.
                        string m_Result2 = string.Empty;
                        m_Result2 += string.Format("IdSolicitud: {0} {1}", solicitudInfo.IdSolicitud, Environment.NewLine);
                        m_Result2 += string.Format("CodEstatus: {0} {1}", solicitudInfo.CodEstatus, Environment.NewLine);
                        m_Result2 += string.Format("Mensaje: {0} {1}", solicitudInfo.Mensaje, Environment.NewLine);
                        m_Result2 += string.Format("Tipo de Solicitud: {0} {1}", solicitudInfo.TipoSolicitud, Environment.NewLine);
                        m_Result2 += string.Format(" {0}", Environment.NewLine);


                        // Only status code 5000 counts as accepted; any other code is logged and
                        // the request is not stored.
                        if (solicitudInfo.CodEstatus == "5000")
                        {
                            solicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.Aceptada;

                            MessageToSplash("Enviando solicitud", "Guardando solicitud localmente");
                            // The local save comes first, and its id is kept on the object before
                            // the central save.
                            solicitudInfo.Id = solicitudBAL.Save(solicitudInfo);

                            bitBAL.PushBitacora(gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Error, string.Format("La solicitud {0} de Tipo {1} tiene el Estatus {2}", solicitudInfo.IdSolicitud, solicitudInfo.TipoSolicitud, solicitudInfo.EstatusAuditaNET));

                            // Updates the daily records of the range from this accepted request.
                            new CLS_SatCfdiDiario_BAL().ActualizarPorSolicitud(solicitudInfo);

                            MessageToSplash("Enviando solicitud", "Guardando solicitud centralizadamente");
                            // Guardamos la solicitud en la base de datos central
                            var SavedOnCentralDb = SaveRequestOnServer(solicitudInfo);
                            // A central save failure does not stop the flow; it only adds a note
                            // to the summary and the log.
                            if (SavedOnCentralDb <= 0)
                            {
                                m_Result2 += string.Format("La información de la solicitud no se pudo guardar en el Servidor. Contacte soporte técnico para más información.{0}", Environment.NewLine);
                                bitBAL.PushBitacora(gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Error, m_Result2);
                            }
                        }
                        else
                        {
                            m_Result2 += string.Format("Al no ser una solicitud aceptada, no se guardará el registro, ni continuará el proceso. Contacte soporte técnico para más información.{0}", Environment.NewLine);
                            bitBAL.PushBitacora(gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Error, m_Result2);
                        }

                        CloseSplash();


                        m_Mensaje = m_Result2;
                        // Counted even when the SAT rejected the request, so the summary box and
                        // the monitor launch still happen.
                        ExecMonitor++;
                    }
                    #endregion


                    #region Solicitud CFDI
                    // The Metadata section closed the splash at its end, so this reopens it before
                    // the CFDI request.
                    MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                    if (CFDIcheckEdit.Checked)
                    {
                        var solicitudBAL = new CLS_Solicitud_BAL();
                        // Built like the Metadata request except for TipoSolicitud "CFDI", with
                        // the same end-of-day rule for FechaFinal.
                        var solicitudInfo = new CLS_SolicitudInfo
                        {
                            FechaSolicitud = DateTime.Now,
                            FechaInicial = InicialDateEdit.DateTime,
                            FechaFinal = FinalDateEdit.DateTime.AddDays(1).AddSeconds(-1),
                            RFCSolicitante = CompanyInfo.Rfc,
                            RFCEmisor = EmisorTextEdit.Text,
                            RFCReceptor = ReceptorTextEdit.Text,
                            TipoSolicitud = "CFDI",
                            EstatusAuditaNET = SolicitudSAT.Status.Nueva,

                            ImportClients = ClientescheckEdit.Checked,
                            ImportEmployes = TrabajadorescheckEdit.Checked,
                            ImportProducts = ProductoscheckEdit.Checked,
                            ImportSuppliers = ProovedorescheckEdit.Checked,
                            ImportEmployesProduct = TrabProcheckEdit.Checked,
                            ImportSuplierProduct = ProvProdcheckEdit.Checked,

                            Overwrite = SobrescribirCompcheckEdit.Checked,
                            KeepFiles = MantenerXMLcheckEdit.Checked,
                            VerReporte = VisualizarcheckEdit.Checked,
                        };

                        var isOnDb = new CLS_SatCfdiDiario_BAL().GetEntityObjectByRankStatus(solicitudInfo.FechaInicial, solicitudInfo.FechaFinal, TypeRadioGroup.SelectedIndex);

                        // Asked only when the Metadata request did not reach the SAT in this
                        // click, so the user is not asked twice. Unlike the Metadata branch, Yes
                        // leaves IsAuto unchanged, so the form stays open and no monitor is
                        // launched.
                        if (!IsAuto && isOnDb.Count > 0 && ExecMonitor == 0)
                        {
                            CloseSplash();
                            if (MessageBox.Show("Algunas fechas se encuentran inmersas en solicitudes previas. ¿Desea visualizarlo?\n\nPulse Si para mostrarlas\nPulse No para omitir el mensaje y continuar con el envio de la solicitud", "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                            {
                                xANC440010 F = new xANC440010();
                                F.SolicitudInfo = solicitudInfo;
                                F.Tipo = TypeRadioGroup.SelectedIndex;
                                if (F.Tipo == 0)
                                    F.Text += " [Emitidos]";
                                else
                                    F.Text += " [Recibidos]";
                                F.ShowDialog();
                                return;
                            }
                        }
                        MessageToSplash("Enviando solicitud", "Verificando su existencia");

                        int ID = 0;
                        string Estatus = string.Empty;
                        string IdSolicitud = string.Empty;

                        // Definimos si al menos una de las query ya se hizo
                        Boolean SolicitudMetadataOk = true;
                        //Verificamos en su base de datos
                        ID = solicitudBAL.SolicitudExist(solicitudInfo);

                        // Same two-stage duplicate lookup as for Metadata: local first, then the
                        // central server only when there is no local match.
                        if (ID == 0)
                        {
                            //Verificamos en su base de datos central
                            SolicitudMetadataOk = !ExistRequestOnServer(solicitudInfo, ref ID, ref Estatus, ref IdSolicitud);
                        }
                        else
                        {
                            SolicitudMetadataOk = false;
                            var solicitudDbLocal = solicitudBAL.GetEntityObject(ID);
                            IdSolicitud = solicitudDbLocal.IdSolicitud;
                            Estatus = CLS_Solicitud_BAL.GetEstatusEquivalent(solicitudDbLocal.EstatusAuditaNET);
                        }

                        if (!SolicitudMetadataOk)
                        {
                            string Mensaje = string.Format("Ya se ha solicitado previamente esta descarga [IdSolicitud = {0}], no se pueden enviar nuevamente los mismos parámetros. {1}", IdSolicitud, Environment.NewLine);
                            bitBAL.PushBitacora(gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Error, Mensaje);
                            // CFDI duplicates are also written to the SAT activity log with the
                            // request kind.
                            CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", "Prueba", "", 0, Mensaje, solicitudInfo.TipoSolicitud.ToString(), "");
                            if (Estatus == "Aceptada" || Estatus == "")
                            {
                                if (!IsAuto)
                                {
                                    MessageBox.Show(Mensaje, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                                }
                            }
                            else
                            {
                                // For a request already downloaded or imported, interactive users
                                // may put it into recovery mode instead of sending it again.
                                if (!IsAuto
                                    && (Estatus == "Descargada"
                                    || Estatus == "Importada")
                                    )
                                {
                                    Mensaje += "Sin embargo tiene la posibilidad de recuperar sus comprobantes entre sus respaldos (1. Directorio en disco, 2. Respaldo de Zip en BD Local, 3. Respaldo de Zip en BD Central). \n";
                                    Mensaje += "¿Desea intentar recuperar la información de sus comprobantes en este momento? \n";
                                    Mensaje += "Presione Si, para tener esta solicitud en modo de recuperación, y verlo disponible en las descargas. \n";
                                    Mensaje += "Presione No, para continuar sin acciones. ";
                                    if (MessageBox.Show(Mensaje, "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                                    {
                                        // The recovery record reuses the earlier SAT request id
                                        // and is saved with status Recuperacion, which LoadData
                                        // lists, so it appears after the finally block reloads the
                                        // grid.
                                        solicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.Recuperacion;
                                        solicitudInfo.IdSolicitud = IdSolicitud;
                                        solicitudInfo.Id = solicitudBAL.Save(solicitudInfo);
                                        new CLS_SatCfdiDiario_BAL().ActualizarPorSolicitud(solicitudInfo);
                                        MessageBox.Show("Solicitud en modo de recuperación, puede ejecutarlo desde la ventana de descarags.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                                    }
                                }
                            }
                            return;
                        }


                        MessageToSplash("Enviando solicitud", "Esperando respuesta del SAT");
                        // Error handling and the acceptance code 5000 are the same as for the
                        // Metadata request.
                        string m_Result = CLS_SATWSProcess.SendRequestWSSAT(ref solicitudInfo, Requester.TipoDescargaMasivaTerceros.CFDI);
                        if (!string.IsNullOrEmpty(m_Result))
                        {
                            throw new Exception(m_Result);
                        }

                        string m_Result2 = string.Empty;
                        m_Result2 += string.Format("IdSolicitud: {0} {1}", solicitudInfo.IdSolicitud, Environment.NewLine);
                        m_Result2 += string.Format("CodEstatus: {0} {1}", solicitudInfo.CodEstatus, Environment.NewLine);
                        m_Result2 += string.Format("Mensaje: {0} {1}", solicitudInfo.Mensaje, Environment.NewLine);
                        m_Result2 += string.Format("Tipo de Solicitud: {0} {1}", solicitudInfo.TipoSolicitud, Environment.NewLine);

                        if (solicitudInfo.CodEstatus == "5000")
                        {
                            solicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.Aceptada;
                            MessageToSplash("Enviando solicitud", "Guardando solicitud localmente");
                            solicitudInfo.Id = solicitudBAL.Save(solicitudInfo);


                            bitBAL.PushBitacora(gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Error, string.Format("La solicitud {0} de Tipo {1} tiene el Estatus {2}", solicitudInfo.IdSolicitud, solicitudInfo.TipoSolicitud, solicitudInfo.EstatusAuditaNET));

                            new CLS_SatCfdiDiario_BAL().ActualizarPorSolicitud(solicitudInfo);

                            MessageToSplash("Enviando solicitud", "Guardando solicitud centralizadamente");
                            // Guardamos la solicitud en la base de datos central
                            var SavedOnCentralDb = SaveRequestOnServer(solicitudInfo);
                            if (SavedOnCentralDb <= 0)
                            {
                                m_Result2 += string.Format("La información de la solicitud no se pudo guardar en el Servidor. Contacte soporte técnico para más información.{0}", Environment.NewLine);
                                bitBAL.PushBitacora(gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Error, m_Result2);
                            }
                        }
                        else
                        {
                            m_Result2 += string.Format("Al no ser una solicitud aceptada, no se guardará el registro, ni continuará el proceso. Contacte soporte técnico para más información.{0}", Environment.NewLine);
                            bitBAL.PushBitacora(gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Error, m_Result2);
                        }

                        // Appended to any Metadata summary so one message box reports both
                        // requests.
                        m_Mensaje += m_Result2;
                        ExecMonitor++;
                        CloseSplash();
                        bEnableEvents = false;
                    }
                    #endregion

                    // The combined summary appears only in interactive runs and only when at least
                    // one request reached the SAT.
                    if (!IsAuto && ExecMonitor != 0)
                    {
                        MessageBox.Show(m_Mensaje, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors from validation, lookups or the SAT call end here, and the finally block
                // still runs.
                CloseSplash();
                MessageBox.Show("SubmitBarButtonItem_ItemClick: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                // The monitor is launched when a request reached the SAT, and in automatic mode
                // even when the run failed or found a duplicate.
                if (ExecMonitor != 0 || IsAuto)
                {
                    LaunchVerifyForm();
                }
                // Resetting the counter and fields and reloading the grid prepare the form for the
                // next submission.
                ExecMonitor = 0;
                ClearControls();
                LoadData();
                this.Cursor = Cursors.Default;
                bEnableEvents = true;
                CloseSplash();

                // Automatic runs close the form after their single submission.
                if (IsAuto)
                    this.Close();
            }
        }

        private void ActualizarbarButtonItem1_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // Only reloads the grid; no request state changes.
                LoadData();
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("ActualizarbarButtonItem1_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        private void TypeRadioGroup_SelectedIndexChanged(object sender, EventArgs e)
        {
            var RGroup = sender as RadioGroup;

            // Index 0 (Emitidos) makes the company the issuer and 1 (Recibidos) the receiver,
            // clearing the other RFC; any other index leaves both fields alone. The RFC editors
            // are read-only and hidden, so in interactive use this handler is what sets them.
            if (RGroup.SelectedIndex == 0)
            {
                EmisorTextEdit.Text = CompanyInfo.Rfc;
                ReceptorTextEdit.Text = string.Empty;
            }
            else if (RGroup.SelectedIndex == 1)
            {
                EmisorTextEdit.Text = string.Empty;
                ReceptorTextEdit.Text = CompanyInfo.Rfc;
            }
        }

        private void ConsultadasEbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // Opens only while bEnableEvents is set and clears it while the modal dialog is
                // open; the finally block sets it back.
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    xANC440010 F = new xANC440010();
                    // Tipo 0 with the [Emitidos] suffix; the Recibidos button uses Tipo 1.
                    F.Tipo = 0;
                    F.Text += " [Emitidos]";
                    F.ShowDialog();
                    F.Dispose();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("ConsultadasbarButtonItem_ItemClick: {0}", ex.Message));
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }

        private void CantidadesbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    // Opens xANC420010 modally from the Analizadas menu item and disposes it once
                    // closed.
                    xANC420010 F = new xANC420010();
                    F.ShowDialog();
                    F.Dispose();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("CantidadesbarButtonItem_ItemClick: {0}", ex.Message));
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }

        private void ConsultadasRbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    xANC440010 F = new xANC440010();
                    // Same as the Emitidos button but with Tipo 1 and the [Recibidos] suffix.
                    F.Tipo = 1;
                    F.Text += " [Recibidos]";
                    F.ShowDialog();
                    F.Dispose();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("ConsultadasRbarButtonItem_ItemClick: {0}", ex.Message));
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }

        #region Diseñador

        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Disposes the designer components before the base form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the layout and wires the handlers. The ribbon holds Enviar, Actualizar and the
        /// Fechas submenu (Analizadas, Consultadas Emitidos and Recibidos). TypeRadioGroup offers
        /// Emitidos as 0 and Recibidos as 1, and both request-kind checkboxes start checked. The
        /// RFC editors are read-only with their layout items hidden. Visible grid columns bind to
        /// FechaSolicitud, TipoSolicitud, IdSolicitud, FechaInicial, FechaFinal, RFCEmisor,
        /// RFCReceptor and DescEstatusAuditaNET.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC340011));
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
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem8 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip5 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem9 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem5 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem4 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem10 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip6 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem11 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem6 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem5 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem12 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.XtraGrid.GridLevelNode gridLevelNode1 = new DevExpress.XtraGrid.GridLevelNode();
            DevExpress.Utils.SuperToolTip superToolTip7 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem13 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem7 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem6 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem14 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip8 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem15 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem8 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem7 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem16 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip9 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem17 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem9 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem8 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem18 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip10 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem19 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem10 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem9 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem20 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip11 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem21 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem11 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem10 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem22 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip12 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem23 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem12 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem11 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem24 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip13 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem25 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem13 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem12 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem26 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip14 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem27 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem14 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem13 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem28 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip15 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem29 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem15 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem14 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem30 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip16 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem31 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem16 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem15 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem32 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip17 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem33 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem17 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem16 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem34 = new DevExpress.Utils.ToolTipTitleItem();
            OptionsRibbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            GeneralRibbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            SubmitBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            ActualizarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            CantidadesbarSubItem = new DevExpress.XtraBars.BarSubItem();
            barButtonItem2 = new DevExpress.XtraBars.BarButtonItem();
            ConsultadasEbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            ConsultadasRbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            MetadatacheckEdit = new DevExpress.XtraEditors.CheckEdit();
            CFDIcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            SolicitarTipolabelControl = new DevExpress.XtraEditors.LabelControl();
            TypeRadioGroup = new DevExpress.XtraEditors.RadioGroup();
            VisualizarcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            ProovedorescheckEdit = new DevExpress.XtraEditors.CheckEdit();
            SolicitudGridControl = new DevExpress.XtraGrid.GridControl();
            SolicitudGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            FechaGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            IdSolicitudGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            FechaInicialGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            FechaFinalGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            RFCEmisorGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            RFCReceptorGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            EstatusGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            DescEstatusGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            TipoDeSolicitud = new DevExpress.XtraGrid.Columns.GridColumn();
            ReceptorTextEdit = new DevExpress.XtraEditors.TextEdit();
            EmisorTextEdit = new DevExpress.XtraEditors.TextEdit();
            FinalDateEdit = new DevExpress.XtraEditors.DateEdit();
            InicialDateEdit = new DevExpress.XtraEditors.DateEdit();
            SolicitanteLabelControl = new DevExpress.XtraEditors.LabelControl();
            ClientescheckEdit = new DevExpress.XtraEditors.CheckEdit();
            ProductoscheckEdit = new DevExpress.XtraEditors.CheckEdit();
            TrabajadorescheckEdit = new DevExpress.XtraEditors.CheckEdit();
            ProvProdcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            TrabProcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            SobrescribirCompcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            MantenerXMLcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            emptySpaceItem1 = new DevExpress.XtraLayout.EmptySpaceItem();
            layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            layoutControlItem6 = new DevExpress.XtraLayout.LayoutControlItem();
            emptySpaceItem2 = new DevExpress.XtraLayout.EmptySpaceItem();
            layoutControlGroup2 = new DevExpress.XtraLayout.LayoutControlGroup();
            layoutControlItem7 = new DevExpress.XtraLayout.LayoutControlItem();
            simpleSeparator1 = new DevExpress.XtraLayout.SimpleSeparator();
            layoutControlItem13 = new DevExpress.XtraLayout.LayoutControlItem();
            simpleLabelItem1 = new DevExpress.XtraLayout.SimpleLabelItem();
            layoutControlItem8 = new DevExpress.XtraLayout.LayoutControlItem();
            layoutControlItem9 = new DevExpress.XtraLayout.LayoutControlItem();
            layoutControlItem10 = new DevExpress.XtraLayout.LayoutControlItem();
            layoutControlItem11 = new DevExpress.XtraLayout.LayoutControlItem();
            layoutControlItem12 = new DevExpress.XtraLayout.LayoutControlItem();
            simpleLabelItem2 = new DevExpress.XtraLayout.SimpleLabelItem();
            layoutControlItem14 = new DevExpress.XtraLayout.LayoutControlItem();
            layoutControlItem15 = new DevExpress.XtraLayout.LayoutControlItem();
            layoutControlItem5 = new DevExpress.XtraLayout.LayoutControlItem();
            layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            layoutControlItem17 = new DevExpress.XtraLayout.LayoutControlItem();
            layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            layoutControlItem18 = new DevExpress.XtraLayout.LayoutControlItem();
            layoutControlItem19 = new DevExpress.XtraLayout.LayoutControlItem();
            layoutControlItem20 = new DevExpress.XtraLayout.LayoutControlItem();
            checkButton1 = new DevExpress.XtraEditors.CheckButton();
            layoutControlItem16 = new DevExpress.XtraLayout.LayoutControlItem();
            gridColumn1 = new DevExpress.XtraGrid.Columns.GridColumn();
            ((System.ComponentModel.ISupportInitialize)(RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(ClientPanel)).BeginInit();
            ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControl1)).BeginInit();
            layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(MetadatacheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(CFDIcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(TypeRadioGroup.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(VisualizarcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(ProovedorescheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(SolicitudGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(SolicitudGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(ReceptorTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(EmisorTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(FinalDateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(FinalDateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(InicialDateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(InicialDateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(ClientescheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(ProductoscheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(TrabajadorescheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(ProvProdcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(TrabProcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(SobrescribirCompcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(MantenerXMLcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(emptySpaceItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(emptySpaceItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlGroup2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem7)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(simpleSeparator1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem13)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(simpleLabelItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem8)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem9)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem10)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem11)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem12)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(simpleLabelItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem14)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem15)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem17)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem18)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem19)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem20)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem16)).BeginInit();
            SuspendLayout();
            // 
            // RibbonControl
            // 
            RibbonControl.ExpandCollapseItem.Id = 0;
            RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            SubmitBarButtonItem,
            ActualizarbarButtonItem,
            CantidadesbarSubItem,
            ConsultadasEbarButtonItem,
            barButtonItem2,
            ConsultadasRbarButtonItem});
            RibbonControl.MaxItemId = 15;
            RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            OptionsRibbonPage});
            RibbonControl.Size = new System.Drawing.Size(790, 130);
            RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            ClientPanel.Controls.Add(layoutControl1);
            ClientPanel.Location = new System.Drawing.Point(0, 130);
            ClientPanel.Size = new System.Drawing.Size(790, 438);
            // 
            // GeneralSmallImageCollection
            // 
            GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
            GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
            // 
            // OptionsRibbonPage
            // 
            OptionsRibbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            GeneralRibbonPageGroup});
            OptionsRibbonPage.Name = "OptionsRibbonPage";
            OptionsRibbonPage.Text = "Opciones";
            // 
            // GeneralRibbonPageGroup
            // 
            GeneralRibbonPageGroup.ItemLinks.Add(SubmitBarButtonItem);
            GeneralRibbonPageGroup.ItemLinks.Add(ActualizarbarButtonItem);
            GeneralRibbonPageGroup.ItemLinks.Add(CantidadesbarSubItem);
            GeneralRibbonPageGroup.Name = "GeneralRibbonPageGroup";
            GeneralRibbonPageGroup.Text = "General";
            // 
            // SubmitBarButtonItem
            // 
            SubmitBarButtonItem.Caption = "Enviar";
            SubmitBarButtonItem.Id = 9;
            SubmitBarButtonItem.ImageOptions.LargeImage = Properties.Resources.if_application_get_35652;
            SubmitBarButtonItem.Name = "SubmitBarButtonItem";
            SubmitBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            toolTipTitleItem1.Text = "Enviar";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Inicia el proceso, en base a los atributos definidos en los campos inferiores.";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "RalleNia";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipSeparatorItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            SubmitBarButtonItem.SuperTip = superToolTip1;
            SubmitBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(SubmitBarButtonItem_ItemClick);
            // 
            // ActualizarbarButtonItem
            // 
            ActualizarbarButtonItem.Caption = "Actualizar";
            ActualizarbarButtonItem.Id = 10;
            ActualizarbarButtonItem.ImageOptions.LargeImage = Properties.Resources.update;
            ActualizarbarButtonItem.Name = "ActualizarbarButtonItem";
            toolTipTitleItem3.Text = "Actualizar";
            toolTipItem2.LeftIndent = 6;
            toolTipItem2.Text = "Recarga la tabla inferior así como los valores para ver el estado actual de las solicitudes.";
            toolTipTitleItem4.LeftIndent = 6;
            toolTipTitleItem4.Text = "RalleNia";
            superToolTip2.Items.Add(toolTipTitleItem3);
            superToolTip2.Items.Add(toolTipItem2);
            superToolTip2.Items.Add(toolTipSeparatorItem2);
            superToolTip2.Items.Add(toolTipTitleItem4);
            ActualizarbarButtonItem.SuperTip = superToolTip2;
            ActualizarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(ActualizarbarButtonItem1_ItemClick);
            // 
            // CantidadesbarSubItem
            // 
            CantidadesbarSubItem.Caption = "Fechas";
            CantidadesbarSubItem.Id = 11;
            CantidadesbarSubItem.ImageOptions.LargeImage = Properties.Resources.Tablita;
            CantidadesbarSubItem.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(barButtonItem2),
            new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, ConsultadasEbarButtonItem, DevExpress.XtraBars.BarItemPaintStyle.Standard),
            new DevExpress.XtraBars.LinkPersistInfo(ConsultadasRbarButtonItem)});
            CantidadesbarSubItem.Name = "CantidadesbarSubItem";
            toolTipTitleItem5.Text = "Fechas";
            toolTipItem3.LeftIndent = 6;
            toolTipItem3.Text = "Herramientas que ayudan a decir el rango de fechas a consultar.";
            toolTipTitleItem6.LeftIndent = 6;
            toolTipTitleItem6.Text = "RalleNia";
            superToolTip3.Items.Add(toolTipTitleItem5);
            superToolTip3.Items.Add(toolTipItem3);
            superToolTip3.Items.Add(toolTipSeparatorItem3);
            superToolTip3.Items.Add(toolTipTitleItem6);
            CantidadesbarSubItem.SuperTip = superToolTip3;
            // 
            // barButtonItem2
            // 
            barButtonItem2.Caption = "Analizadas";
            barButtonItem2.Id = 13;
            barButtonItem2.Name = "barButtonItem2";
            barButtonItem2.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(CantidadesbarButtonItem_ItemClick);
            // 
            // ConsultadasEbarButtonItem
            // 
            ConsultadasEbarButtonItem.Caption = "Consultadas [Emitidos]";
            ConsultadasEbarButtonItem.Id = 12;
            ConsultadasEbarButtonItem.Name = "ConsultadasEbarButtonItem";
            ConsultadasEbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(ConsultadasEbarButtonItem_ItemClick);
            // 
            // ConsultadasRbarButtonItem
            // 
            ConsultadasRbarButtonItem.Caption = "Consultadas [Recibidos]";
            ConsultadasRbarButtonItem.Id = 14;
            ConsultadasRbarButtonItem.Name = "ConsultadasRbarButtonItem";
            ConsultadasRbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(ConsultadasRbarButtonItem_ItemClick);
            // 
            // layoutControl1
            // 
            layoutControl1.Controls.Add(MetadatacheckEdit);
            layoutControl1.Controls.Add(CFDIcheckEdit);
            layoutControl1.Controls.Add(SolicitarTipolabelControl);
            layoutControl1.Controls.Add(TypeRadioGroup);
            layoutControl1.Controls.Add(VisualizarcheckEdit);
            layoutControl1.Controls.Add(ProovedorescheckEdit);
            layoutControl1.Controls.Add(SolicitudGridControl);
            layoutControl1.Controls.Add(ReceptorTextEdit);
            layoutControl1.Controls.Add(EmisorTextEdit);
            layoutControl1.Controls.Add(FinalDateEdit);
            layoutControl1.Controls.Add(InicialDateEdit);
            layoutControl1.Controls.Add(SolicitanteLabelControl);
            layoutControl1.Controls.Add(ClientescheckEdit);
            layoutControl1.Controls.Add(ProductoscheckEdit);
            layoutControl1.Controls.Add(TrabajadorescheckEdit);
            layoutControl1.Controls.Add(ProvProdcheckEdit);
            layoutControl1.Controls.Add(TrabProcheckEdit);
            layoutControl1.Controls.Add(SobrescribirCompcheckEdit);
            layoutControl1.Controls.Add(MantenerXMLcheckEdit);
            layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            layoutControl1.Location = new System.Drawing.Point(0, 0);
            layoutControl1.Name = "layoutControl1";
            layoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(574, 162, 650, 400);
            layoutControl1.OptionsFocus.EnableAutoTabOrder = false;
            layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            layoutControl1.Root = layoutControlGroup1;
            layoutControl1.Size = new System.Drawing.Size(790, 438);
            layoutControl1.TabIndex = 0;
            layoutControl1.Text = "layoutControl1";
            // 
            // MetadatacheckEdit
            // 
            MetadatacheckEdit.EditValue = true;
            MetadatacheckEdit.Location = new System.Drawing.Point(592, 74);
            MetadatacheckEdit.MenuManager = RibbonControl;
            MetadatacheckEdit.Name = "MetadatacheckEdit";
            MetadatacheckEdit.Properties.Caption = "Metadatos";
            MetadatacheckEdit.Size = new System.Drawing.Size(186, 19);
            MetadatacheckEdit.StyleController = layoutControl1;
            MetadatacheckEdit.TabIndex = 17;
            // 
            // CFDIcheckEdit
            // 
            CFDIcheckEdit.EditValue = true;
            CFDIcheckEdit.Location = new System.Drawing.Point(486, 74);
            CFDIcheckEdit.MenuManager = RibbonControl;
            CFDIcheckEdit.Name = "CFDIcheckEdit";
            CFDIcheckEdit.Properties.Caption = "CFDI";
            CFDIcheckEdit.Size = new System.Drawing.Size(102, 19);
            CFDIcheckEdit.StyleController = layoutControl1;
            CFDIcheckEdit.TabIndex = 16;
            // 
            // SolicitarTipolabelControl
            // 
            SolicitarTipolabelControl.LineLocation = (DevExpress.XtraEditors.LineLocation)2;
            SolicitarTipolabelControl.LineVisible = true;
            SolicitarTipolabelControl.Location = new System.Drawing.Point(371, 74);
            SolicitarTipolabelControl.Margin = new System.Windows.Forms.Padding(8, 15, 8, 8);
            SolicitarTipolabelControl.Name = "SolicitarTipolabelControl";
            SolicitarTipolabelControl.Size = new System.Drawing.Size(111, 13);
            SolicitarTipolabelControl.StyleController = layoutControl1;
            SolicitarTipolabelControl.TabIndex = 15;
            SolicitarTipolabelControl.Text = "Tipo de Solicitud :         ";
            // 
            // TypeRadioGroup
            // 
            TypeRadioGroup.Location = new System.Drawing.Point(123, 74);
            TypeRadioGroup.MenuManager = RibbonControl;
            TypeRadioGroup.Name = "TypeRadioGroup";
            TypeRadioGroup.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(0, "Emitidos", true, 0),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(1, "Recibidos", true, 1)});
            TypeRadioGroup.Size = new System.Drawing.Size(244, 25);
            TypeRadioGroup.StyleController = layoutControl1;
            toolTipTitleItem7.Text = "Tipo de Comprobante";
            toolTipItem4.LeftIndent = 6;
            toolTipItem4.Text = "Seleccione el tipo de comprobante para enviar la solicitud.";
            toolTipTitleItem8.LeftIndent = 6;
            toolTipTitleItem8.Text = "RalleNia";
            superToolTip4.Items.Add(toolTipTitleItem7);
            superToolTip4.Items.Add(toolTipItem4);
            superToolTip4.Items.Add(toolTipTitleItem8);
            TypeRadioGroup.SuperTip = superToolTip4;
            TypeRadioGroup.TabIndex = 2;
            TypeRadioGroup.SelectedIndexChanged += new System.EventHandler(TypeRadioGroup_SelectedIndexChanged);
            // 
            // VisualizarcheckEdit
            // 
            VisualizarcheckEdit.Location = new System.Drawing.Point(521, 216);
            VisualizarcheckEdit.MenuManager = RibbonControl;
            VisualizarcheckEdit.Name = "VisualizarcheckEdit";
            VisualizarcheckEdit.Properties.Caption = "Ver Reporte";
            VisualizarcheckEdit.Size = new System.Drawing.Size(245, 19);
            VisualizarcheckEdit.StyleController = layoutControl1;
            toolTipTitleItem9.Text = "Ver Reporte";
            toolTipItem5.LeftIndent = 6;
            toolTipItem5.Text = "Al estar marcada esta casilla se visualizarán los comprobantes apenas termine de descargarse.\r\nNota: Tome en cuenta el número de comprobantes de la solicitud ya que se abrirán todos ellos.";
            toolTipTitleItem10.LeftIndent = 6;
            toolTipTitleItem10.Text = "RalleNia";
            superToolTip5.Items.Add(toolTipTitleItem9);
            superToolTip5.Items.Add(toolTipItem5);
            superToolTip5.Items.Add(toolTipSeparatorItem4);
            superToolTip5.Items.Add(toolTipTitleItem10);
            VisualizarcheckEdit.SuperTip = superToolTip5;
            VisualizarcheckEdit.TabIndex = 13;
            // 
            // ProovedorescheckEdit
            // 
            ProovedorescheckEdit.Location = new System.Drawing.Point(148, 174);
            ProovedorescheckEdit.MenuManager = RibbonControl;
            ProovedorescheckEdit.Name = "ProovedorescheckEdit";
            ProovedorescheckEdit.Properties.Caption = "Proveedores";
            ProovedorescheckEdit.Size = new System.Drawing.Size(120, 19);
            ProovedorescheckEdit.StyleController = layoutControl1;
            toolTipTitleItem11.Text = "Proveedores";
            toolTipItem6.LeftIndent = 6;
            toolTipItem6.Text = "Atributo que al estar marcado da de alta automáticamente a los proveedores que no existieran en la BD.";
            toolTipTitleItem12.LeftIndent = 6;
            toolTipTitleItem12.Text = "RalleNia";
            superToolTip6.Items.Add(toolTipTitleItem11);
            superToolTip6.Items.Add(toolTipItem6);
            superToolTip6.Items.Add(toolTipSeparatorItem5);
            superToolTip6.Items.Add(toolTipTitleItem12);
            ProovedorescheckEdit.SuperTip = superToolTip6;
            ProovedorescheckEdit.TabIndex = 6;
            // 
            // SolicitudGridControl
            // 
            gridLevelNode1.RelationName = "Level1";
            SolicitudGridControl.LevelTree.Nodes.AddRange(new DevExpress.XtraGrid.GridLevelNode[] {
            gridLevelNode1});
            SolicitudGridControl.Location = new System.Drawing.Point(12, 251);
            SolicitudGridControl.MainView = SolicitudGridView;
            SolicitudGridControl.MenuManager = RibbonControl;
            SolicitudGridControl.Name = "SolicitudGridControl";
            SolicitudGridControl.Size = new System.Drawing.Size(766, 135);
            SolicitudGridControl.TabIndex = 14;
            SolicitudGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            SolicitudGridView});
            // 
            // SolicitudGridView
            // 
            SolicitudGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            FechaGridColumn,
            IdSolicitudGridColumn,
            FechaInicialGridColumn,
            FechaFinalGridColumn,
            RFCEmisorGridColumn,
            RFCReceptorGridColumn,
            EstatusGridColumn,
            DescEstatusGridColumn,
            TipoDeSolicitud});
            SolicitudGridView.GridControl = SolicitudGridControl;
            SolicitudGridView.Name = "SolicitudGridView";
            SolicitudGridView.OptionsView.ShowViewCaption = true;
            SolicitudGridView.ViewCaption = "Solicitudes de Descarga Enviadas";
            // 
            // FechaGridColumn
            // 
            FechaGridColumn.Caption = "Fecha Solicitud";
            FechaGridColumn.FieldName = "FechaSolicitud";
            FechaGridColumn.Name = "FechaGridColumn";
            FechaGridColumn.OptionsColumn.AllowEdit = false;
            FechaGridColumn.OptionsColumn.ReadOnly = true;
            FechaGridColumn.Visible = true;
            FechaGridColumn.VisibleIndex = 0;
            // 
            // IdSolicitudGridColumn
            // 
            IdSolicitudGridColumn.Caption = "Id Solicitud";
            IdSolicitudGridColumn.FieldName = "IdSolicitud";
            IdSolicitudGridColumn.Name = "IdSolicitudGridColumn";
            IdSolicitudGridColumn.OptionsColumn.AllowEdit = false;
            IdSolicitudGridColumn.OptionsColumn.ReadOnly = true;
            IdSolicitudGridColumn.Visible = true;
            IdSolicitudGridColumn.VisibleIndex = 2;
            // 
            // FechaInicialGridColumn
            // 
            FechaInicialGridColumn.Caption = "Fecha Inicial";
            FechaInicialGridColumn.FieldName = "FechaInicial";
            FechaInicialGridColumn.Name = "FechaInicialGridColumn";
            FechaInicialGridColumn.OptionsColumn.AllowEdit = false;
            FechaInicialGridColumn.OptionsColumn.ReadOnly = true;
            FechaInicialGridColumn.Visible = true;
            FechaInicialGridColumn.VisibleIndex = 3;
            // 
            // FechaFinalGridColumn
            // 
            FechaFinalGridColumn.Caption = "Fecha Final";
            FechaFinalGridColumn.FieldName = "FechaFinal";
            FechaFinalGridColumn.Name = "FechaFinalGridColumn";
            FechaFinalGridColumn.OptionsColumn.AllowEdit = false;
            FechaFinalGridColumn.OptionsColumn.ReadOnly = true;
            FechaFinalGridColumn.Visible = true;
            FechaFinalGridColumn.VisibleIndex = 4;
            // 
            // RFCEmisorGridColumn
            // 
            RFCEmisorGridColumn.Caption = "RFC Emisor";
            RFCEmisorGridColumn.FieldName = "RFCEmisor";
            RFCEmisorGridColumn.Name = "RFCEmisorGridColumn";
            RFCEmisorGridColumn.OptionsColumn.AllowEdit = false;
            RFCEmisorGridColumn.OptionsColumn.ReadOnly = true;
            RFCEmisorGridColumn.Visible = true;
            RFCEmisorGridColumn.VisibleIndex = 5;
            // 
            // RFCReceptorGridColumn
            // 
            RFCReceptorGridColumn.Caption = "RFC Receptor";
            RFCReceptorGridColumn.FieldName = "RFCReceptor";
            RFCReceptorGridColumn.Name = "RFCReceptorGridColumn";
            RFCReceptorGridColumn.OptionsColumn.AllowEdit = false;
            RFCReceptorGridColumn.OptionsColumn.ReadOnly = true;
            RFCReceptorGridColumn.Visible = true;
            RFCReceptorGridColumn.VisibleIndex = 6;
            // 
            // EstatusGridColumn
            // 
            EstatusGridColumn.Caption = "Valor Estatus ";
            EstatusGridColumn.FieldName = "EstatusAuditaNET";
            EstatusGridColumn.Name = "EstatusGridColumn";
            EstatusGridColumn.OptionsColumn.AllowEdit = false;
            EstatusGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // DescEstatusGridColumn
            // 
            DescEstatusGridColumn.Caption = "Estatus";
            DescEstatusGridColumn.FieldName = "DescEstatusAuditaNET";
            DescEstatusGridColumn.Name = "DescEstatusGridColumn";
            DescEstatusGridColumn.OptionsColumn.AllowEdit = false;
            DescEstatusGridColumn.OptionsColumn.ReadOnly = true;
            DescEstatusGridColumn.Visible = true;
            DescEstatusGridColumn.VisibleIndex = 7;
            // 
            // TipoDeSolicitud
            // 
            TipoDeSolicitud.Caption = "TipodeSolicitud";
            TipoDeSolicitud.FieldName = "TipoSolicitud";
            TipoDeSolicitud.Name = "TipoDeSolicitud";
            TipoDeSolicitud.Visible = true;
            TipoDeSolicitud.VisibleIndex = 1;
            // 
            // ReceptorTextEdit
            // 
            ReceptorTextEdit.Location = new System.Drawing.Point(482, 103);
            ReceptorTextEdit.MenuManager = RibbonControl;
            ReceptorTextEdit.Name = "ReceptorTextEdit";
            ReceptorTextEdit.Properties.Mask.EditMask = "([A-ZÑ\\x26]{3,4}([0-9]{2})(0[1-9]|1[0-2])(0[1-9]|1[0-9]|2[0-9]|3[0-1])([A-Z]|[0-9]){2}([A]|[0-9]){1})?";
            ReceptorTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx;
            ReceptorTextEdit.Properties.Mask.ShowPlaceHolders = false;
            ReceptorTextEdit.Properties.ReadOnly = true;
            ReceptorTextEdit.Size = new System.Drawing.Size(296, 20);
            ReceptorTextEdit.StyleController = layoutControl1;
            toolTipTitleItem13.Text = "RFC Receptor";
            toolTipItem7.LeftIndent = 6;
            toolTipItem7.Text = "Atributo que define el RFC de quien recibe el comprobante (Persona moral o física).";
            toolTipTitleItem14.LeftIndent = 6;
            toolTipTitleItem14.Text = "RalleNia";
            superToolTip7.Items.Add(toolTipTitleItem13);
            superToolTip7.Items.Add(toolTipItem7);
            superToolTip7.Items.Add(toolTipSeparatorItem6);
            superToolTip7.Items.Add(toolTipTitleItem14);
            ReceptorTextEdit.SuperTip = superToolTip7;
            ReceptorTextEdit.TabIndex = 4;
            // 
            // EmisorTextEdit
            // 
            EmisorTextEdit.Location = new System.Drawing.Point(123, 103);
            EmisorTextEdit.MenuManager = RibbonControl;
            EmisorTextEdit.Name = "EmisorTextEdit";
            EmisorTextEdit.Properties.Mask.BeepOnError = true;
            EmisorTextEdit.Properties.Mask.EditMask = "([A-ZÑ\\x26]{3,4}([0-9]{2})(0[1-9]|1[0-2])(0[1-9]|1[0-9]|2[0-9]|3[0-1])([A-Z]|[0-9]){2}([A]|[0-9]){1})?";
            EmisorTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx;
            EmisorTextEdit.Properties.Mask.ShowPlaceHolders = false;
            EmisorTextEdit.Properties.ReadOnly = true;
            EmisorTextEdit.Size = new System.Drawing.Size(244, 20);
            EmisorTextEdit.StyleController = layoutControl1;
            toolTipTitleItem15.Text = "RFC Emisor";
            toolTipItem8.LeftIndent = 6;
            toolTipItem8.Text = "Atributo que define el RFC de quien emite el comprobante (Persona moral o física).";
            toolTipTitleItem16.LeftIndent = 6;
            toolTipTitleItem16.Text = "RalleNia";
            superToolTip8.Items.Add(toolTipTitleItem15);
            superToolTip8.Items.Add(toolTipItem8);
            superToolTip8.Items.Add(toolTipSeparatorItem7);
            superToolTip8.Items.Add(toolTipTitleItem16);
            EmisorTextEdit.SuperTip = superToolTip8;
            EmisorTextEdit.TabIndex = 3;
            // 
            // FinalDateEdit
            // 
            FinalDateEdit.EditValue = null;
            FinalDateEdit.Location = new System.Drawing.Point(482, 50);
            FinalDateEdit.MenuManager = RibbonControl;
            FinalDateEdit.Name = "FinalDateEdit";
            FinalDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            FinalDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            FinalDateEdit.Size = new System.Drawing.Size(296, 20);
            FinalDateEdit.StyleController = layoutControl1;
            toolTipTitleItem17.Text = "Fecha Final";
            toolTipItem9.LeftIndent = 6;
            toolTipItem9.Text = "Atributo que define la fecha final de la solicitud.";
            toolTipTitleItem18.LeftIndent = 6;
            toolTipTitleItem18.Text = "RalleNia";
            superToolTip9.Items.Add(toolTipTitleItem17);
            superToolTip9.Items.Add(toolTipItem9);
            superToolTip9.Items.Add(toolTipSeparatorItem8);
            superToolTip9.Items.Add(toolTipTitleItem18);
            FinalDateEdit.SuperTip = superToolTip9;
            FinalDateEdit.TabIndex = 1;
            // 
            // InicialDateEdit
            // 
            InicialDateEdit.EditValue = null;
            InicialDateEdit.Location = new System.Drawing.Point(123, 50);
            InicialDateEdit.MenuManager = RibbonControl;
            InicialDateEdit.Name = "InicialDateEdit";
            InicialDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            InicialDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            InicialDateEdit.Size = new System.Drawing.Size(244, 20);
            InicialDateEdit.StyleController = layoutControl1;
            toolTipTitleItem19.Text = "Fecha Inicial";
            toolTipItem10.LeftIndent = 6;
            toolTipItem10.Text = "Atributo que define la fecha inicial de la solicitud.";
            toolTipTitleItem20.LeftIndent = 6;
            toolTipTitleItem20.Text = "RalleNia";
            superToolTip10.Items.Add(toolTipTitleItem19);
            superToolTip10.Items.Add(toolTipItem10);
            superToolTip10.Items.Add(toolTipSeparatorItem9);
            superToolTip10.Items.Add(toolTipTitleItem20);
            InicialDateEdit.SuperTip = superToolTip10;
            InicialDateEdit.TabIndex = 0;
            // 
            // SolicitanteLabelControl
            // 
            SolicitanteLabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            SolicitanteLabelControl.Appearance.Options.UseFont = true;
            SolicitanteLabelControl.Location = new System.Drawing.Point(12, 12);
            SolicitanteLabelControl.Name = "SolicitanteLabelControl";
            SolicitanteLabelControl.Size = new System.Drawing.Size(100, 19);
            SolicitanteLabelControl.StyleController = layoutControl1;
            SolicitanteLabelControl.TabIndex = 0;
            SolicitanteLabelControl.Text = "RFCSolicitante";
            // 
            // ClientescheckEdit
            // 
            ClientescheckEdit.Location = new System.Drawing.Point(24, 174);
            ClientescheckEdit.MenuManager = RibbonControl;
            ClientescheckEdit.Name = "ClientescheckEdit";
            ClientescheckEdit.Properties.Caption = "Clientes";
            ClientescheckEdit.Size = new System.Drawing.Size(120, 19);
            ClientescheckEdit.StyleController = layoutControl1;
            toolTipTitleItem21.Text = "Clientes";
            toolTipItem11.LeftIndent = 6;
            toolTipItem11.Text = "Atributo que al estar marcado da de alta automáticamente a los clientes que no existieran en la BD.";
            toolTipTitleItem22.LeftIndent = 6;
            toolTipTitleItem22.Text = "RalleNia";
            superToolTip11.Items.Add(toolTipTitleItem21);
            superToolTip11.Items.Add(toolTipItem11);
            superToolTip11.Items.Add(toolTipSeparatorItem10);
            superToolTip11.Items.Add(toolTipTitleItem22);
            ClientescheckEdit.SuperTip = superToolTip11;
            ClientescheckEdit.TabIndex = 5;
            // 
            // ProductoscheckEdit
            // 
            ProductoscheckEdit.Location = new System.Drawing.Point(272, 174);
            ProductoscheckEdit.MenuManager = RibbonControl;
            ProductoscheckEdit.Name = "ProductoscheckEdit";
            ProductoscheckEdit.Properties.Caption = "Productos";
            ProductoscheckEdit.Size = new System.Drawing.Size(120, 19);
            ProductoscheckEdit.StyleController = layoutControl1;
            toolTipTitleItem23.Text = "Productos";
            toolTipItem12.LeftIndent = 6;
            toolTipItem12.Text = "Atributo que al estar marcado da de alta automáticamente a los productos que no existieran en la BD.";
            toolTipTitleItem24.LeftIndent = 6;
            toolTipTitleItem24.Text = "RalleNia";
            superToolTip12.Items.Add(toolTipTitleItem23);
            superToolTip12.Items.Add(toolTipItem12);
            superToolTip12.Items.Add(toolTipSeparatorItem11);
            superToolTip12.Items.Add(toolTipTitleItem24);
            ProductoscheckEdit.SuperTip = superToolTip12;
            ProductoscheckEdit.TabIndex = 7;
            // 
            // TrabajadorescheckEdit
            // 
            TrabajadorescheckEdit.Location = new System.Drawing.Point(396, 174);
            TrabajadorescheckEdit.MenuManager = RibbonControl;
            TrabajadorescheckEdit.Name = "TrabajadorescheckEdit";
            TrabajadorescheckEdit.Properties.Caption = "Trabajadores";
            TrabajadorescheckEdit.Size = new System.Drawing.Size(109, 19);
            TrabajadorescheckEdit.StyleController = layoutControl1;
            toolTipTitleItem25.Text = "Trabajadores";
            toolTipItem13.LeftIndent = 6;
            toolTipItem13.Text = "Atributo que al estar marcado da de alta automáticamente a los trabajadores que no existieran en la BD.";
            toolTipTitleItem26.LeftIndent = 6;
            toolTipTitleItem26.Text = "RalleNia";
            superToolTip13.Items.Add(toolTipTitleItem25);
            superToolTip13.Items.Add(toolTipItem13);
            superToolTip13.Items.Add(toolTipSeparatorItem12);
            superToolTip13.Items.Add(toolTipTitleItem26);
            TrabajadorescheckEdit.SuperTip = superToolTip13;
            TrabajadorescheckEdit.TabIndex = 8;
            // 
            // ProvProdcheckEdit
            // 
            ProvProdcheckEdit.Location = new System.Drawing.Point(509, 174);
            ProvProdcheckEdit.MenuManager = RibbonControl;
            ProvProdcheckEdit.Name = "ProvProdcheckEdit";
            ProvProdcheckEdit.Properties.Caption = "Proveedor - Producto";
            ProvProdcheckEdit.Size = new System.Drawing.Size(125, 19);
            ProvProdcheckEdit.StyleController = layoutControl1;
            toolTipTitleItem27.Text = "Proveedor - Producto";
            toolTipItem14.LeftIndent = 6;
            toolTipItem14.Text = "Atributo que al estar marcado da de alta automáticamente la relacion del proveedor con el producto que no existieran en la BD.";
            toolTipTitleItem28.LeftIndent = 6;
            toolTipTitleItem28.Text = "RalleNia";
            superToolTip14.Items.Add(toolTipTitleItem27);
            superToolTip14.Items.Add(toolTipItem14);
            superToolTip14.Items.Add(toolTipSeparatorItem13);
            superToolTip14.Items.Add(toolTipTitleItem28);
            ProvProdcheckEdit.SuperTip = superToolTip14;
            ProvProdcheckEdit.TabIndex = 9;
            // 
            // TrabProcheckEdit
            // 
            TrabProcheckEdit.Location = new System.Drawing.Point(638, 174);
            TrabProcheckEdit.MenuManager = RibbonControl;
            TrabProcheckEdit.Name = "TrabProcheckEdit";
            TrabProcheckEdit.Properties.Caption = "Trabajador - Producto";
            TrabProcheckEdit.Size = new System.Drawing.Size(128, 19);
            TrabProcheckEdit.StyleController = layoutControl1;
            toolTipTitleItem29.Text = "Trabajador - Producto";
            toolTipItem15.LeftIndent = 6;
            toolTipItem15.Text = "Atributo que al estar marcado da de alta automáticamente la relacion del proveedor con el producto que no existieran en la BD.";
            toolTipTitleItem30.LeftIndent = 6;
            toolTipTitleItem30.Text = "RalleNia";
            superToolTip15.Items.Add(toolTipTitleItem29);
            superToolTip15.Items.Add(toolTipItem15);
            superToolTip15.Items.Add(toolTipSeparatorItem14);
            superToolTip15.Items.Add(toolTipTitleItem30);
            TrabProcheckEdit.SuperTip = superToolTip15;
            TrabProcheckEdit.TabIndex = 10;
            // 
            // SobrescribirCompcheckEdit
            // 
            SobrescribirCompcheckEdit.Location = new System.Drawing.Point(273, 216);
            SobrescribirCompcheckEdit.MenuManager = RibbonControl;
            SobrescribirCompcheckEdit.Name = "SobrescribirCompcheckEdit";
            SobrescribirCompcheckEdit.Properties.Caption = "Sobrescribir Comprobantes Existentes";
            SobrescribirCompcheckEdit.Size = new System.Drawing.Size(244, 19);
            SobrescribirCompcheckEdit.StyleController = layoutControl1;
            toolTipTitleItem31.Text = "Sobrescribir Comprobantes Existentes";
            toolTipItem16.LeftIndent = 6;
            toolTipItem16.Text = "Al marcar esta casilla se actualizarán los comprobantes que existan en el sistema, mediante el proceso de sobrescribirlos.";
            toolTipTitleItem32.LeftIndent = 6;
            toolTipTitleItem32.Text = "RalleNia";
            superToolTip16.Items.Add(toolTipTitleItem31);
            superToolTip16.Items.Add(toolTipItem16);
            superToolTip16.Items.Add(toolTipSeparatorItem15);
            superToolTip16.Items.Add(toolTipTitleItem32);
            SobrescribirCompcheckEdit.SuperTip = superToolTip16;
            SobrescribirCompcheckEdit.TabIndex = 12;
            // 
            // MantenerXMLcheckEdit
            // 
            MantenerXMLcheckEdit.Location = new System.Drawing.Point(24, 216);
            MantenerXMLcheckEdit.MenuManager = RibbonControl;
            MantenerXMLcheckEdit.Name = "MantenerXMLcheckEdit";
            MantenerXMLcheckEdit.Properties.Caption = "Mantener XML's descargados";
            MantenerXMLcheckEdit.Size = new System.Drawing.Size(245, 19);
            MantenerXMLcheckEdit.StyleController = layoutControl1;
            toolTipTitleItem33.Text = "Mantener XML's descargados";
            toolTipItem17.LeftIndent = 6;
            toolTipItem17.Text = "Al marcar esta casilla se mantendrá una copia de los XML que se descarguen en el equipo.";
            toolTipTitleItem34.LeftIndent = 6;
            toolTipTitleItem34.Text = "RalleNia";
            superToolTip17.Items.Add(toolTipTitleItem33);
            superToolTip17.Items.Add(toolTipItem17);
            superToolTip17.Items.Add(toolTipSeparatorItem16);
            superToolTip17.Items.Add(toolTipTitleItem34);
            MantenerXMLcheckEdit.SuperTip = superToolTip17;
            MantenerXMLcheckEdit.TabIndex = 11;
            // 
            // layoutControlGroup1
            // 
            layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            layoutControlGroup1.GroupBordersVisible = false;
            layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            layoutControlItem1,
            emptySpaceItem1,
            layoutControlItem4,
            layoutControlItem6,
            emptySpaceItem2,
            layoutControlGroup2,
            layoutControlItem5,
            layoutControlItem3,
            layoutControlItem17,
            layoutControlItem2,
            layoutControlItem18,
            layoutControlItem19,
            layoutControlItem20});
            layoutControlGroup1.Name = "Root";
            layoutControlGroup1.Size = new System.Drawing.Size(790, 438);
            layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            layoutControlItem1.Control = SolicitanteLabelControl;
            layoutControlItem1.Location = new System.Drawing.Point(0, 0);
            layoutControlItem1.Name = "layoutControlItem1";
            layoutControlItem1.Size = new System.Drawing.Size(770, 23);
            layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            layoutControlItem1.TextVisible = false;
            // 
            // emptySpaceItem1
            // 
            emptySpaceItem1.AllowHotTrack = false;
            emptySpaceItem1.Location = new System.Drawing.Point(0, 378);
            emptySpaceItem1.Name = "emptySpaceItem1";
            emptySpaceItem1.Size = new System.Drawing.Size(770, 40);
            emptySpaceItem1.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlItem4
            // 
            layoutControlItem4.Control = EmisorTextEdit;
            layoutControlItem4.Location = new System.Drawing.Point(0, 91);
            layoutControlItem4.Name = "layoutControlItem4";
            layoutControlItem4.Size = new System.Drawing.Size(359, 24);
            layoutControlItem4.Text = "RFC Emisor:";
            layoutControlItem4.TextSize = new System.Drawing.Size(108, 13);
            layoutControlItem4.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // layoutControlItem6
            // 
            layoutControlItem6.Control = SolicitudGridControl;
            layoutControlItem6.Location = new System.Drawing.Point(0, 239);
            layoutControlItem6.Name = "layoutControlItem6";
            layoutControlItem6.Size = new System.Drawing.Size(770, 139);
            layoutControlItem6.TextSize = new System.Drawing.Size(0, 0);
            layoutControlItem6.TextVisible = false;
            // 
            // emptySpaceItem2
            // 
            emptySpaceItem2.AllowHotTrack = false;
            emptySpaceItem2.Location = new System.Drawing.Point(0, 23);
            emptySpaceItem2.Name = "emptySpaceItem2";
            emptySpaceItem2.Size = new System.Drawing.Size(770, 15);
            emptySpaceItem2.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlGroup2
            // 
            layoutControlGroup2.CustomizationFormText = "Configuraciones";
            layoutControlGroup2.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            layoutControlItem7,
            simpleSeparator1,
            layoutControlItem13,
            simpleLabelItem1,
            layoutControlItem8,
            layoutControlItem9,
            layoutControlItem10,
            layoutControlItem11,
            layoutControlItem12,
            simpleLabelItem2,
            layoutControlItem14,
            layoutControlItem15});
            layoutControlGroup2.Location = new System.Drawing.Point(0, 115);
            layoutControlGroup2.Name = "layoutControlGroup2";
            layoutControlGroup2.Size = new System.Drawing.Size(770, 124);
            layoutControlGroup2.Text = "Configuraciones";
            // 
            // layoutControlItem7
            // 
            layoutControlItem7.Control = ClientescheckEdit;
            layoutControlItem7.Location = new System.Drawing.Point(0, 17);
            layoutControlItem7.Name = "layoutControlItem7";
            layoutControlItem7.Size = new System.Drawing.Size(124, 23);
            layoutControlItem7.TextSize = new System.Drawing.Size(0, 0);
            layoutControlItem7.TextVisible = false;
            // 
            // simpleSeparator1
            // 
            simpleSeparator1.AllowHotTrack = false;
            simpleSeparator1.Location = new System.Drawing.Point(0, 40);
            simpleSeparator1.Name = "simpleSeparator1";
            simpleSeparator1.Size = new System.Drawing.Size(746, 2);
            // 
            // layoutControlItem13
            // 
            layoutControlItem13.Control = SobrescribirCompcheckEdit;
            layoutControlItem13.Location = new System.Drawing.Point(249, 59);
            layoutControlItem13.Name = "layoutControlItem13";
            layoutControlItem13.Size = new System.Drawing.Size(248, 23);
            layoutControlItem13.TextSize = new System.Drawing.Size(0, 0);
            layoutControlItem13.TextVisible = false;
            // 
            // simpleLabelItem1
            // 
            simpleLabelItem1.AllowHotTrack = false;
            simpleLabelItem1.Location = new System.Drawing.Point(0, 0);
            simpleLabelItem1.Name = "simpleLabelItem1";
            simpleLabelItem1.Size = new System.Drawing.Size(746, 17);
            simpleLabelItem1.Text = "Alta Automática";
            simpleLabelItem1.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem8
            // 
            layoutControlItem8.Control = ProovedorescheckEdit;
            layoutControlItem8.Location = new System.Drawing.Point(124, 17);
            layoutControlItem8.Name = "layoutControlItem8";
            layoutControlItem8.Size = new System.Drawing.Size(124, 23);
            layoutControlItem8.TextSize = new System.Drawing.Size(0, 0);
            layoutControlItem8.TextVisible = false;
            // 
            // layoutControlItem9
            // 
            layoutControlItem9.Control = ProductoscheckEdit;
            layoutControlItem9.Location = new System.Drawing.Point(248, 17);
            layoutControlItem9.Name = "layoutControlItem9";
            layoutControlItem9.Size = new System.Drawing.Size(124, 23);
            layoutControlItem9.TextSize = new System.Drawing.Size(0, 0);
            layoutControlItem9.TextVisible = false;
            // 
            // layoutControlItem10
            // 
            layoutControlItem10.Control = TrabajadorescheckEdit;
            layoutControlItem10.Location = new System.Drawing.Point(372, 17);
            layoutControlItem10.Name = "layoutControlItem10";
            layoutControlItem10.Size = new System.Drawing.Size(113, 23);
            layoutControlItem10.TextSize = new System.Drawing.Size(0, 0);
            layoutControlItem10.TextVisible = false;
            // 
            // layoutControlItem11
            // 
            layoutControlItem11.Control = ProvProdcheckEdit;
            layoutControlItem11.Location = new System.Drawing.Point(485, 17);
            layoutControlItem11.Name = "layoutControlItem11";
            layoutControlItem11.Size = new System.Drawing.Size(129, 23);
            layoutControlItem11.TextSize = new System.Drawing.Size(0, 0);
            layoutControlItem11.TextVisible = false;
            // 
            // layoutControlItem12
            // 
            layoutControlItem12.Control = TrabProcheckEdit;
            layoutControlItem12.Location = new System.Drawing.Point(614, 17);
            layoutControlItem12.Name = "layoutControlItem12";
            layoutControlItem12.Size = new System.Drawing.Size(132, 23);
            layoutControlItem12.TextSize = new System.Drawing.Size(0, 0);
            layoutControlItem12.TextVisible = false;
            // 
            // simpleLabelItem2
            // 
            simpleLabelItem2.AllowHotTrack = false;
            simpleLabelItem2.CustomizationFormText = "XML y Comprobantes";
            simpleLabelItem2.Location = new System.Drawing.Point(0, 42);
            simpleLabelItem2.Name = "simpleLabelItem2";
            simpleLabelItem2.Size = new System.Drawing.Size(746, 17);
            simpleLabelItem2.Text = "XML's y Comprobantes";
            simpleLabelItem2.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem14
            // 
            layoutControlItem14.Control = MantenerXMLcheckEdit;
            layoutControlItem14.Location = new System.Drawing.Point(0, 59);
            layoutControlItem14.Name = "layoutControlItem14";
            layoutControlItem14.Size = new System.Drawing.Size(249, 23);
            layoutControlItem14.TextSize = new System.Drawing.Size(0, 0);
            layoutControlItem14.TextVisible = false;
            // 
            // layoutControlItem15
            // 
            layoutControlItem15.Control = VisualizarcheckEdit;
            layoutControlItem15.Location = new System.Drawing.Point(497, 59);
            layoutControlItem15.Name = "layoutControlItem15";
            layoutControlItem15.Size = new System.Drawing.Size(249, 23);
            layoutControlItem15.TextSize = new System.Drawing.Size(0, 0);
            layoutControlItem15.TextVisible = false;
            // 
            // layoutControlItem5
            // 
            layoutControlItem5.Control = ReceptorTextEdit;
            layoutControlItem5.Location = new System.Drawing.Point(359, 91);
            layoutControlItem5.Name = "layoutControlItem5";
            layoutControlItem5.Size = new System.Drawing.Size(411, 24);
            layoutControlItem5.Text = "RFC Receptor:";
            layoutControlItem5.TextSize = new System.Drawing.Size(108, 13);
            layoutControlItem5.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // layoutControlItem3
            // 
            layoutControlItem3.Control = FinalDateEdit;
            layoutControlItem3.Location = new System.Drawing.Point(359, 38);
            layoutControlItem3.Name = "layoutControlItem3";
            layoutControlItem3.Size = new System.Drawing.Size(411, 24);
            layoutControlItem3.Text = "Fecha Final:";
            layoutControlItem3.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem17
            // 
            layoutControlItem17.Control = TypeRadioGroup;
            layoutControlItem17.Location = new System.Drawing.Point(0, 62);
            layoutControlItem17.Name = "layoutControlItem17";
            layoutControlItem17.Size = new System.Drawing.Size(359, 29);
            layoutControlItem17.Text = "Tipo de Comprobante";
            layoutControlItem17.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem2
            // 
            layoutControlItem2.Control = InicialDateEdit;
            layoutControlItem2.Location = new System.Drawing.Point(0, 38);
            layoutControlItem2.Name = "layoutControlItem2";
            layoutControlItem2.Size = new System.Drawing.Size(359, 24);
            layoutControlItem2.Text = "Fecha Inicial:";
            layoutControlItem2.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem18
            // 
            layoutControlItem18.Control = SolicitarTipolabelControl;
            layoutControlItem18.ControlAlignment = System.Drawing.ContentAlignment.MiddleCenter;
            layoutControlItem18.Location = new System.Drawing.Point(359, 62);
            layoutControlItem18.Name = "layoutControlItem18";
            layoutControlItem18.Size = new System.Drawing.Size(115, 29);
            layoutControlItem18.TextSize = new System.Drawing.Size(0, 0);
            layoutControlItem18.TextVisible = false;
            // 
            // layoutControlItem19
            // 
            layoutControlItem19.Control = CFDIcheckEdit;
            layoutControlItem19.Location = new System.Drawing.Point(474, 62);
            layoutControlItem19.Name = "layoutControlItem19";
            layoutControlItem19.Size = new System.Drawing.Size(106, 29);
            layoutControlItem19.TextSize = new System.Drawing.Size(0, 0);
            layoutControlItem19.TextVisible = false;
            // 
            // layoutControlItem20
            // 
            layoutControlItem20.Control = MetadatacheckEdit;
            layoutControlItem20.Location = new System.Drawing.Point(580, 62);
            layoutControlItem20.Name = "layoutControlItem20";
            layoutControlItem20.Size = new System.Drawing.Size(190, 29);
            layoutControlItem20.TextSize = new System.Drawing.Size(0, 0);
            layoutControlItem20.TextVisible = false;
            // 
            // checkButton1
            // 
            checkButton1.Location = new System.Drawing.Point(0, 0);
            checkButton1.Name = "checkButton1";
            checkButton1.Size = new System.Drawing.Size(75, 23);
            checkButton1.TabIndex = 0;
            // 
            // layoutControlItem16
            // 
            layoutControlItem16.Control = checkButton1;
            layoutControlItem16.Location = new System.Drawing.Point(384, 60);
            layoutControlItem16.Name = "layoutControlItem16";
            layoutControlItem16.Size = new System.Drawing.Size(1, 24);
            layoutControlItem16.TextSize = new System.Drawing.Size(0, 0);
            layoutControlItem16.TextVisible = false;
            // 
            // gridColumn1
            // 
            gridColumn1.Caption = "TipoDeSolicitud";
            gridColumn1.FieldName = "Tipo de Solicitud";
            gridColumn1.Name = "gridColumn1";
            gridColumn1.Visible = true;
            gridColumn1.VisibleIndex = 1;
            // 
            // xANC340011
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(790, 599);
            DescripcionFormulario = "Formulario que permite realizar las solicitud de una descarga al WebService del SAT";
            FechaCreacionFormulario = new System.DateTime(2018, 6, 1, 0, 0, 0, 0);
            KeyPreview = true;
            Name = "xANC340011";
            ProgramadorAutor = "Juan Pérez";
            Text = "Solicitud CFDI y XML [WS]";
            Load += new System.EventHandler(xANC340011_Load);
            ((System.ComponentModel.ISupportInitialize)(RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(ClientPanel)).EndInit();
            ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControl1)).EndInit();
            layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(MetadatacheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(CFDIcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(TypeRadioGroup.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(VisualizarcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(ProovedorescheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(SolicitudGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(SolicitudGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(ReceptorTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(EmisorTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(FinalDateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(FinalDateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(InicialDateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(InicialDateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(ClientescheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(ProductoscheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(TrabajadorescheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(ProvProdcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(TrabProcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(SobrescribirCompcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(MantenerXMLcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(emptySpaceItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(emptySpaceItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlGroup2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem7)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(simpleSeparator1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem13)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(simpleLabelItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem8)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem9)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem10)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem11)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem12)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(simpleLabelItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem14)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem15)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem17)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem18)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem19)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem20)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(layoutControlItem16)).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }

        /// <summary>
        /// Controls created in InitializeComponent; the code above reads the date editors, RFC
        /// editors, radio group, checkboxes and grid by these names.
        /// </summary>
        private DevExpress.XtraBars.BarButtonItem SubmitBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage OptionsRibbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup GeneralRibbonPageGroup;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraGrid.GridControl SolicitudGridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView SolicitudGridView;
        private DevExpress.XtraGrid.Columns.GridColumn FechaGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn IdSolicitudGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaInicialGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaFinalGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCEmisorGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCReceptorGridColumn;
        /// <summary>
        /// Read-only and hidden; filled by the radio handler or by automatic mode, then compared
        /// with the company RFC in IsFormValid and IsRankValid.
        /// </summary>
        private DevExpress.XtraEditors.TextEdit EmisorTextEdit;
        private DevExpress.XtraEditors.DateEdit FinalDateEdit;
        private DevExpress.XtraEditors.DateEdit InicialDateEdit;
        private DevExpress.XtraEditors.LabelControl SolicitanteLabelControl;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem6;
        private DevExpress.XtraGrid.Columns.GridColumn EstatusGridColumn;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem2;
        private DevExpress.XtraGrid.Columns.GridColumn DescEstatusGridColumn;
        private DevExpress.XtraEditors.CheckEdit ProovedorescheckEdit;
        private DevExpress.XtraEditors.CheckEdit ClientescheckEdit;
        private DevExpress.XtraEditors.CheckEdit ProductoscheckEdit;
        private DevExpress.XtraEditors.CheckEdit TrabajadorescheckEdit;
        private DevExpress.XtraEditors.CheckEdit ProvProdcheckEdit;
        private DevExpress.XtraEditors.CheckEdit TrabProcheckEdit;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem7;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem8;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem9;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem10;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem11;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem12;
        private DevExpress.XtraEditors.CheckEdit SobrescribirCompcheckEdit;
        private DevExpress.XtraEditors.CheckEdit MantenerXMLcheckEdit;
        private DevExpress.XtraLayout.SimpleSeparator simpleSeparator1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem13;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem14;
        private DevExpress.XtraLayout.SimpleLabelItem simpleLabelItem1;
        private DevExpress.XtraLayout.SimpleLabelItem simpleLabelItem2;
        private DevExpress.XtraBars.BarButtonItem ActualizarbarButtonItem;
        private DevExpress.XtraEditors.CheckEdit VisualizarcheckEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem15;
        private DevExpress.XtraEditors.CheckButton checkButton1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem16;
        /// <summary>
        /// Its SelectedIndex of 0 or 1 also serves as the voucher type passed to
        /// GetEntityObjectByRankStatus and to xANC440010.
        /// </summary>
        private DevExpress.XtraEditors.RadioGroup TypeRadioGroup;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem17;
        private DevExpress.XtraBars.BarSubItem CantidadesbarSubItem;
        private DevExpress.XtraBars.BarButtonItem ConsultadasEbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem barButtonItem2;
        private DevExpress.XtraBars.BarButtonItem ConsultadasRbarButtonItem;
        private DevExpress.XtraGrid.Columns.GridColumn TipoDeSolicitud;
        private DevExpress.XtraEditors.TextEdit ReceptorTextEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem5;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn1;
        /// <summary>
        /// Both request-kind checkboxes start checked, and the Metadata request is processed before
        /// the CFDI one.
        /// </summary>
        private DevExpress.XtraEditors.CheckEdit MetadatacheckEdit;
        private DevExpress.XtraEditors.CheckEdit CFDIcheckEdit;
        private DevExpress.XtraEditors.LabelControl SolicitarTipolabelControl;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem18;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem19;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem20;

        #endregion
    }
}
