/*
 * Builds a request for downloading tax receipts by date range and issuer or receiver tax ID, and
 * lists the earlier requests that are still waiting. On load the form reads the company record and
 * the general settings, fills the defaults, and in automatic mode takes its values from
 * ParameterList and presses the submit button itself. The company and settings fields are filled
 * by the load handler and are then read by IsFormValid, IsRankValid and LaunchVerifyForm, so those
 * methods must only run after a successful load. IsFormValid checks the captured fields and
 * IsRankValid checks the daily counts gathered by an earlier analysis. ExistRequestOnServer and
 * SaveRequestOnServer exchange XML with the request service. LaunchVerifyForm can start a second
 * copy of the executable to follow up on the request.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Resources;
using DevExpress.XtraEditors;
using LORVAVEX.EVRERA.Classes;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;

using System.Xml.Schema;
using System.Xml.Linq;
using System.Xml.XPath;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core;
using AuditaNET.Classes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.MonitorSAT;
using Microsoft.Win32.TaskScheduler;
using System.Diagnostics;
using AuditaNET;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;

namespace AuditaNET.Forms.SATWSProcess
{
    public partial class xANC340017 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region Variables de la clase
        /// <summary>
        /// Company record loaded in the load handler; the load aborts when it is null, so the
        /// validation methods that compare its Rfc depend on that load having finished.
        /// </summary>
        private CLS_CompaniaInfo CompanyInfo = null;
        private CLS_CompaniaBAL CompanyBAL = new CLS_CompaniaBAL();
        /// <summary>
        /// General settings read in the load handler; the load is rejected when this is null or its
        /// Id is not positive, and IsRankValid and LaunchVerifyForm read it.
        /// </summary>
        private CLS_GeneralConfig_Info GeneralConfigInfo = null;
        /// <summary>
        /// Sent as the last command-line argument of the process started by LaunchVerifyForm; it is
        /// 0 unless an eighth automatic parameter supplies another number.
        /// </summary>
        private int BusquedaCancelado= 0;
        /// <summary>
        /// Wait form created on demand by MessageToSplash and released by CloseSplash, which sets
        /// it back to null so the next message builds a new one.
        /// </summary>
        private DevExpress.XtraSplashScreen.SplashScreenManager splash;
        private System.ComponentModel.IContainer components = null;
        #endregion

        #region Controles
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
        private DevExpress.XtraEditors.TextEdit ReceptorTextEdit;
        private DevExpress.XtraEditors.TextEdit EmisorTextEdit;
        private DevExpress.XtraEditors.DateEdit FinalDateEdit;
        private DevExpress.XtraEditors.DateEdit InicialDateEdit;
        private DevExpress.XtraEditors.LabelControl SolicitanteLabelControl;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem5;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem6;
        private DevExpress.XtraGrid.Columns.GridColumn EstatusGridColumn;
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
        private DevExpress.XtraEditors.RadioGroup TypeRadioGroup;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem17;
        private DevExpress.XtraBars.BarSubItem CantidadesbarSubItem;
        private DevExpress.XtraBars.BarButtonItem ConsultadasEbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem barButtonItem2;
        private DevExpress.XtraBars.BarButtonItem ConsultadasRbarButtonItem;
        private DevExpress.XtraEditors.CheckEdit XMetadatosCheckEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem18;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem20;
        private DevExpress.XtraEditors.CheckEdit GlobalesCheckEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem19;
        private DevExpress.XtraEditors.ComboBoxEdit UUIDTextEdit;
        private DevExpress.XtraEditors.ComboBoxEdit EstatusTextEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem21;
        private DevExpress.XtraLayout.LayoutControl layoutControl11;
        private DevExpress.XtraEditors.CheckEdit GlobalesCheckEdit1;
        private DevExpress.XtraEditors.RadioGroup TypeRadioGroup1;
        private DevExpress.XtraEditors.CheckEdit VisualizarcheckEdit1;
        private DevExpress.XtraEditors.CheckEdit ProovedorescheckEdit1;
        private DevExpress.XtraGrid.GridControl SolicitudGridControl1;
        private DevExpress.XtraGrid.Views.Grid.GridView SolicitudGridView1;
        private DevExpress.XtraGrid.Columns.GridColumn FechaGridColumn1;
        private DevExpress.XtraGrid.Columns.GridColumn IdSolicitudGridColumn1;
        private DevExpress.XtraGrid.Columns.GridColumn FechaInicialGridColumn1;
        private DevExpress.XtraGrid.Columns.GridColumn FechaFinalGridColumn1;
        private DevExpress.XtraGrid.Columns.GridColumn RFCEmisorGridColumn1;
        private DevExpress.XtraGrid.Columns.GridColumn RFCReceptorGridColumn1;
        private DevExpress.XtraGrid.Columns.GridColumn EstatusGridColumn1;
        private DevExpress.XtraGrid.Columns.GridColumn DescEstatusGridColumn1;
        private DevExpress.XtraEditors.DateEdit FinalDateEdit1;
        private DevExpress.XtraEditors.DateEdit InicialDateEdit1;
        private DevExpress.XtraEditors.LabelControl SolicitanteLabelControl1;
        private DevExpress.XtraEditors.CheckEdit ClientescheckEdit1;
        private DevExpress.XtraEditors.CheckEdit ProductoscheckEdit1;
        private DevExpress.XtraEditors.CheckEdit TrabajadorescheckEdit1;
        private DevExpress.XtraEditors.CheckEdit ProvProdcheckEdit1;
        private DevExpress.XtraEditors.CheckEdit TrabProcheckEdit1;
        private DevExpress.XtraEditors.CheckEdit SobrescribirCompcheckEdit1;
        private DevExpress.XtraEditors.CheckEdit MantenerXMLcheckEdit1;
        private DevExpress.XtraEditors.TextEdit ReceptorTextEdit1;
        private DevExpress.XtraEditors.TextEdit EmisorTextEdit1;
        private DevExpress.XtraEditors.CheckEdit XMetadatosCheckEdit1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup11;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem110;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem41;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem61;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup21;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem71;
        private DevExpress.XtraLayout.SimpleSeparator simpleSeparator11;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem131;
        private DevExpress.XtraLayout.SimpleLabelItem simpleLabelItem11;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem81;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem91;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem101;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem111;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem121;
        private DevExpress.XtraLayout.SimpleLabelItem simpleLabelItem21;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem141;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem151;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem51;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem31;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem171;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem22;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem191;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem181;
        #endregion

        #region Constructores
        public xANC340017()
        {
            InitializeComponent();
        }
        #endregion

        #region Propiedades
        /// <summary>
        /// Positional values used only when IsAuto is true: dates, issuer/receiver flag, overwrite
        /// and keep-XML flags, a days-back count, a same-day flag and an optional cancelled-search
        /// value; see the load handler for the order.
        /// </summary>
        public List<string> ParameterList { get; set; }
        public bool IsAuto { get; set; }
        public bool dontOpenMonitor { get; set; }
        #endregion

        #region Métodos

        /// <summary>
        /// Rebinds the grid to a new list of requests with status 1 or 15 each time it is called,
        /// so rows the store has since changed drop out of the grid.
        /// </summary>
        private void LoadData()
        {
            CLS_Solicitud_BAL bal = new CLS_Solicitud_BAL();
            int[] Estatus = { 1, 15 }; //Estatus no han sido Aceptadas o  en espera de verificación
            List<CLS_SolicitudInfo> Solicitudes = bal.GetEntityObjectByEstatus(Estatus);
            SolicitudGridControl.DataSource = Solicitudes;
            SolicitudGridControl.RefreshDataSource();
        }

        /// <summary>
        /// Every check overwrites the same message, so when several checks fail only the last one
        /// is shown. For example, with both tax IDs empty and no receipt type chosen, the user sees
        /// only the request to select the type. The method returns true only when no check failed.
        /// </summary>
        private bool IsFormValid()
        {
            string message = String.Empty;
            // Convert.ToString turns a null EditValue into an empty string for both dates.
            if (String.IsNullOrEmpty(Convert.ToString(InicialDateEdit.EditValue)))
                message = "Falta capturar la fecha inicial";

            if (String.IsNullOrEmpty(Convert.ToString(FinalDateEdit.EditValue)))
                message = "Falta capturar la fecha final";

            if (DateTime.Compare(InicialDateEdit.DateTime, FinalDateEdit.DateTime) > 0)
                message = "La fecha inicial debe ser menor a la final";

            // Fails when neither tax ID equals the company's own; when both are empty this also
            // fails, but the next check replaces its message with a clearer one.
            if (EmisorTextEdit.Text != CompanyInfo.Rfc && ReceptorTextEdit.Text != CompanyInfo.Rfc)
                message = "Al menos un RFC especificado debe corresponder a la empresa";

            if (String.IsNullOrEmpty(EmisorTextEdit.Text) && String.IsNullOrEmpty(ReceptorTextEdit.Text))
                message = "Falta capturar el RFC de Emisor o RFC Receptor (al menos debe especificar uno)";

            if (TypeRadioGroup.SelectedIndex == -1)
                message = "Seleccione el tipo de comprobante";

            if (!String.IsNullOrEmpty(message))
                MessageBox.Show(message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            return String.IsNullOrEmpty(message);
        }
        /// <summary>
        /// Returns true at once when the settings do not require analysis. Otherwise every day in
        /// the range must already have a stored daily count for the chosen direction. Days with no
        /// count block the request. Days flagged as having more than 500 need the user to confirm.
        /// A total above 200,000 blocks the request.
        /// </summary>
        private bool IsRankValid()
        {
            if (!GeneralConfigInfo.ForceAnalysis) return true;
            CLS_SatCfdiDiario_BAL RankBAL = new CLS_SatCfdiDiario_BAL();
            // DaysList holds one entry per calendar day of the range, and SATRankList holds the
            // stored analysis records for that same range.
            List<CLS_SatCfdiDiarioInfo> DaysList = CLS_SatCfdiDiario_BAL.GetDaysFromRank(InicialDateEdit.DateTime, FinalDateEdit.DateTime);
            List<CLS_SatCfdiDiarioInfo> SATRankList = RankBAL.GetEntityObjectByRank(InicialDateEdit.DateTime, FinalDateEdit.DateTime);
            string sNonResultDays = String.Empty;
            string sMoreThan500Days = String.Empty;
            int Total = 0;
            // The direction is chosen from the issuer field alone: when it holds the company RFC,
            // issued counts are used, and in every other case received counts are used.
            bool IsInvoice = CompanyInfo.Rfc == EmisorTextEdit.Text;
            foreach (CLS_SatCfdiDiarioInfo iDay in DaysList)
            {
                // Days are matched on their yyyy-MM-dd text, so any time part on either date is
                // ignored when a record is paired with a day.
                CLS_SatCfdiDiarioInfo DayInfo = SATRankList.Find(x => x.TipoComprobante == (IsInvoice ? CLS_SatCfdiDiarioInfo.Tipo.Emitido : CLS_SatCfdiDiarioInfo.Tipo.Recibido) && x.Fecha.ToString("yyyy-MM-dd") == iDay.Fecha.ToString("yyyy-MM-dd"));
                if (DayInfo != null)
                {
                    // Adds up the counts of the matched days only. For example, three days with
                    // stored counts of 100, 0 and 250 give a Total of 350.
                    Total += DayInfo.Cantidad;
                    if (DayInfo.MasQuinientos)
                    {
                        // Builds a comma-separated list of flagged days, writing the comma only
                        // before the second and later entries.
                        sMoreThan500Days += String.IsNullOrEmpty(sMoreThan500Days) ? iDay.Fecha.ToString("yyyy-MM-dd") : ($",{iDay.Fecha.ToString("yyyy-MM-dd")}");
                    }
                }
                else
                {
                    sNonResultDays += String.IsNullOrEmpty(sNonResultDays) ? iDay.Fecha.ToString("yyyy-MM-dd") : ($",{iDay.Fecha.ToString("yyyy-MM-dd")}");
                }
            }

            // Any day that has not been analyzed stops the request at once, before the 500 warning
            // and the 200,000 limit are checked.
            if (!String.IsNullOrEmpty(sNonResultDays))
            {
                MessageBox.Show("No puede continuar.\nLos siguientes días no han sido analizados previamente: \n" + sNonResultDays + "\nSe requiere ejecutar el proceso de análisis."
                    , "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                return false;
            }
            else
            {
                if (!String.IsNullOrEmpty(sMoreThan500Days))
                {
                    string sMessage = $"ADVERTENCIA.{Environment.NewLine}Fechas encontradas con más de 500 en un segundo: {sMoreThan500Days} {Environment.NewLine}No se pudo determinar con exactidud de la cantidad de comprobantes. {Environment.NewLine}¿Realmente desea continuar?";
                    // Any answer other than Yes cancels, including closing the dialog.
                    if (MessageBox.Show(sMessage, "Advertencia", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) != DialogResult.Yes)
                        return false;
                }
                // Above the 200,000 limit the sNonResultDays variable is reused to hold the
                // blocking message, which makes the final return false. A range that passes every
                // check leaves it empty and returns true.
                if(Total > 200000)
                {
                    sNonResultDays = "No puede continuar.\nNo se puede realizar esta solicitud con este rango, porque regresará más de 200,000 comprobantes. \nIntente buscar por rangos menores.";
                    MessageBox.Show(sNonResultDays, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
            }
            return String.IsNullOrEmpty(sNonResultDays);
        }
        /// <summary>
        /// Resets both dates to today and clears the receipt type to -1, which IsFormValid rejects
        /// until a type is chosen again.
        /// </summary>
        private void ClearControls()
        {
            InicialDateEdit.DateTime = DateTime.Today;
            FinalDateEdit.DateTime = DateTime.Today;
            EmisorTextEdit.Text = String.Empty;
            ReceptorTextEdit.Text = String.Empty;
            TypeRadioGroup.SelectedIndex = -1;
        }

        /// <summary>
        /// Starts the executable again with the user's credentials so it can follow up on the
        /// request. It does so only when the settings select the automatic monitor and permission 6
        /// is granted, and it does nothing when the permissions cannot be read.
        /// </summary>
        private void LaunchVerifyForm()
        {
            string idPersona = "ANFB";
            // The person code stays "ANFB" unless a monitor config file exists and lists the
            // current project. int.Parse throws when ProjectCode is not numeric.
            if (File.Exists(AuditaNET.Properties.Resources.MonitorConfigFileName))
            {
                MonitorSAT MonitorInfo = MonitorSAT.LoadFromFile(AuditaNET.Properties.Resources.MonitorConfigFileName);
                if (MonitorInfo.Proyectos.Exists(x => x.IdProyecto == int.Parse(LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode)))
                {
                    idPersona = "ANCZ";
                }

            }
            if (GeneralConfigInfo.MonitorAutomatico == CLS_GeneralConfig_Info.TipoMonitor.Automatico)
            {
                CLS_PERMISOS Permisos = new CLS_PermissionBAL().GetUserPermissionsOverAuditaNet();
                if (Permisos == null) return;

                if (Permisos[6])
                {
                    ProcessStartInfo ProcessInfo;
                    Process Process;
                    ProcessInfo = new ProcessStartInfo();
                    Process = new Process();
                    // The executable is looked up beside the running application, but the working
                    // directory is the current directory, and the two can differ.
                    ProcessInfo.FileName = Path.Combine(Application.StartupPath, "AuditaNET.exe");

                    // Positional arguments: login, password, person code, two fixed 1 values, and
                    // BusquedaCancelado. Login and password are quoted so that spaces or quotes in
                    // them cannot split or shift the later arguments.
                    string cmdLineContext = "{0} {1} {2} {3} {4} {5}";
                    String ccmdLine = String.Format(cmdLineContext, QuoteArgument(gUsuario.Login), QuoteArgument(gUsuario.Password), idPersona, 1, 1, BusquedaCancelado);
                    ProcessInfo.Arguments = ccmdLine;
                    ProcessInfo.WorkingDirectory = Environment.CurrentDirectory;
                    Process.StartInfo = ProcessInfo;
                    Process.Start();
                }
            }

        }

        /// <summary>
        /// Wraps a value in double quotes for the standard Windows command-line parsing rules.
        /// Backslashes count as escapes only when they come before a quote, so a run of them is
        /// written as is unless a quote follows. Before an embedded quote, a run of n backslashes
        /// becomes 2n+1, so a\"b becomes "a\\\"b". A null value becomes an empty quoted pair.
        /// </summary>
        private static string QuoteArgument(string value)
        {
            StringBuilder quoted = new StringBuilder("\"");
            int backslashes = 0;
            foreach (char c in value ?? String.Empty)
            {
                if (c == '\\')
                {
                    // Backslashes are held back and counted, because how many to write depends on
                    // the character that follows them.
                    backslashes++;
                    continue;
                }
                quoted.Append('\\', c == '"' ? backslashes * 2 + 1 : backslashes);
                quoted.Append(c);
                backslashes = 0;
            }
            // Trailing backslashes are doubled so the closing quote stays a delimiter: C:\dir\
            // becomes "C:\dir\\".
            quoted.Append('\\', backslashes * 2);
            quoted.Append('"');
            return quoted.ToString();
        }

        /// <summary>
        /// Creates the wait form on first use and shows it only when hidden, so repeated calls just
        /// update the caption and description on the form already shown.
        /// </summary>
        private void MessageToSplash(string _caption, string _description)
        {
            if (splash == null)
                splash = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(LORVAVEX.MINETRA.WinForms.WaitForm1), false, false);

            if (!splash.IsSplashFormVisible)
                splash.ShowWaitForm();

            splash.SetWaitFormCaption(_caption);
            splash.SetWaitFormDescription(_description);
        }
        private void CloseSplash()
        {
            if (splash != null)
            {
                if (splash.IsSplashFormVisible)
                    splash.CloseWaitForm();

                splash.Dispose();
                splash = null;
            }
        }

        /// <summary>
        /// Asks the service whether a request with the same range, tax IDs and type already exists.
        /// A positive Value means it does, and the server Id, SAT status and SAT request id are
        /// then returned through the ref parameters. The ref values are left untouched when false
        /// is returned. Any error, including a non-empty Comments answer, goes to the caller.
        /// </summary>
        private bool ExistRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo, ref int Id, ref string Estatus, ref string IdSolicitudSAT)
        {
            try
            {
                Dictionary<string, string> Parametros = new Dictionary<string, string>();
                // Dates are sent with a 24-hour hour that has no leading zero; SaveRequestOnServer
                // uses the same format and the same first six keys, so both calls describe a
                // request the same way.
                Parametros.Add("InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd H:mm:ss"));
                Parametros.Add("FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd H:mm:ss"));
                Parametros.Add("RFCRequest", SATWSSolicitudInfo.RFCSolicitante);
                Parametros.Add("RFCSender", SATWSSolicitudInfo.RFCEmisor);
                Parametros.Add("RFCReceiver", SATWSSolicitudInfo.RFCReceptor);
                Parametros.Add("RequestType", SATWSSolicitudInfo.TipoSolicitud);

                // Consulta de solicitudes existentes
                CLS_RequestService RequestService = new CLS_RequestService();
                XDocument callXml = RequestService.CreateXML_Call("Solicitud", Parametros);
                XDocument requestExist = RequestService.GetRequestSAT(callXml);

                string Value = RequestService.GetValueAttrib(requestExist, "Response", "Answer", "Result", "Value");
                string Message = RequestService.GetValueAttrib(requestExist, "Response", "Answer", "Result", "Message");
                string Comments = RequestService.GetValueAttrib(requestExist, "Response", "Answer", "Result", "Comments");

                if (!String.IsNullOrEmpty(Comments))
                    throw new Exception(Comments);

                // An empty or missing Value converts to 0 and counts as not found, while
                // non-numeric text throws and reaches the caller.
                if (Convert.ToInt32(Value) > 0)
                {
                    Id = Convert.ToInt32(Value);
                    Estatus = RequestService.GetValueAttrib(requestExist, "Response", "Entities", "Entity", "StatusSAT");
                    IdSolicitudSAT = RequestService.GetValueAttrib(requestExist, "Response", "Entities", "Entity", "IdRequestSAT");

                    return true;
                }

                return false;
            }
            catch (Exception Ex)
            {
                throw Ex;
            }
        }

        /// <summary>
        /// Registers a new request as accepted, with Id "0" and the SAT request id. It returns the
        /// Value sent back by the service, or -1 on any failure, including a Comments answer or a
        /// Value that is not numeric. Callers must check for -1 because no exception comes out of
        /// this method.
        /// </summary>
        private int SaveRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {
                Dictionary<string, string> Parametros = new Dictionary<string, string>();
                Parametros.Add("InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd H:mm:ss"));
                Parametros.Add("FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd H:mm:ss"));
                Parametros.Add("RFCRequest", SATWSSolicitudInfo.RFCSolicitante);
                Parametros.Add("RFCSender", SATWSSolicitudInfo.RFCEmisor);
                Parametros.Add("RFCReceiver", SATWSSolicitudInfo.RFCReceptor);
                Parametros.Add("RequestType", SATWSSolicitudInfo.TipoSolicitud);
                Parametros.Add("IdRequestSAT", SATWSSolicitudInfo.IdSolicitud);
                Parametros.Add("StatusSAT", "Aceptada");
                Parametros.Add("Id", "0");

                CLS_RequestService RequestService = new CLS_RequestService();
                XDocument callXml = RequestService.CreateXML_Call("Solicitud", Parametros);
                XDocument requestExist = RequestService.SaveRequestSAT(callXml);

                string Value = RequestService.GetValueAttrib(requestExist, "Response", "Answer", "Result", "Value");
                string Message = RequestService.GetValueAttrib(requestExist, "Response", "Answer", "Result", "Message");
                string Comments = RequestService.GetValueAttrib(requestExist, "Response", "Answer", "Result", "Comments");

                if (!String.IsNullOrEmpty(Comments))
                    throw new Exception(Comments);

                return Convert.ToInt32(Value);
            }
            catch (Exception)
            {
                return -1;
            }
        }
        #endregion

        #region Eventos
        /// <summary>
        /// Order matters: the company must load before its RFC label and the automatic values are
        /// set, and the general settings must load before the checkboxes and the submit that reads
        /// them. Any failure shows a message with the method name and closes the form, and the
        /// cursor is always restored.
        /// </summary>
        private void xANC340017_Load(object sender, EventArgs e)
        {
            try
            {
                this.FormNameBarStaticItem.Caption = this.Name;
                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                InicialDateEdit.DateTime = DateTime.Today;
                FinalDateEdit.DateTime = DateTime.Today;
                CompanyInfo = CompanyBAL.GetCompaniaInfo();
                if (CompanyInfo == null) throw new Exception("Falta configurar los datos de la empresa");
                SolicitanteLabelControl.Text = String.Format("{0} - {1}", CompanyInfo.Rfc, CompanyInfo.RazonSocial);

                LoadData();

                //Obtengo la configuración general
                CLS_GeneralConfig_BAL GeneralConfigBAL = new CLS_GeneralConfig_BAL();
                GeneralConfigInfo = GeneralConfigBAL.GetGeneralConfigInfo();

                bool IsValid = true;
                if (GeneralConfigInfo == null) IsValid = false;
                else if (!(GeneralConfigInfo.Id > 0)) IsValid = false;

                if (!IsValid) throw new Exception("Falta guardar la configuración general");

                ClientescheckEdit.Checked = GeneralConfigInfo.AutoImmportClient;
                ProovedorescheckEdit.Checked = GeneralConfigInfo.AutoImmportSupplier;
                TrabajadorescheckEdit.Checked = GeneralConfigInfo.AutoImmportTrabajador;
                ProductoscheckEdit.Checked = GeneralConfigInfo.AutoImmportProduct;
                ProvProdcheckEdit.Checked = GeneralConfigInfo.AutoImportSupplierProduct;
                TrabProcheckEdit.Checked = GeneralConfigInfo.AutoImportTrabajadorProduct;
                VisualizarcheckEdit.Checked = GeneralConfigInfo.VisualizarInmediatamente;

                // ParameterList must have at least six entries, and seven when entry 5 is
                // positive; otherwise the indexer throws and the form closes. A flag other than
                // "0" or "1" in entry 2 leaves both tax IDs empty and no type chosen.
                if (IsAuto) //Se especificaron parámetros en la llamada a este formulario
                {
                    InicialDateEdit.DateTime = Convert.ToDateTime(ParameterList[0]);
                    FinalDateEdit.DateTime = Convert.ToDateTime(ParameterList[1]);

                    if (ParameterList[2] == "0")//Emisor
                    {
                        EmisorTextEdit.Text = CompanyInfo.Rfc;
                        TypeRadioGroup.SelectedIndex = 0;
                    }
                    else if (ParameterList[2] == "1") //Receptor
                    {
                        ReceptorTextEdit.Text = CompanyInfo.Rfc;
                        TypeRadioGroup.SelectedIndex = 1;
                    }

                    SobrescribirCompcheckEdit.Checked = ParameterList[3] == "1" ? true : false;
                    MantenerXMLcheckEdit.Checked = ParameterList[4] == "1" ? true : false;
                    // A positive days-back value replaces entry 0. For example, 3 with entry 6 "0"
                    // gives a range from three days ago to yesterday, while entry 6 "1" gives that
                    // single day. Any other entry 6 keeps the final date from entry 1.
                    if (Convert.ToInt32(ParameterList[5]) > 0)
                    {
                        InicialDateEdit.DateTime = DateTime.Today.AddDays(Convert.ToInt32(ParameterList[5]) * -1);
                        if (ParameterList[6] == "1") //Buscar SOLO el mismo día seleccionado
                            FinalDateEdit.DateTime = InicialDateEdit.DateTime;
                        else if (ParameterList[6] == "0")//Buscar todo lo que ya está analizado, Hasta el día anterior a Hoy
                            FinalDateEdit.DateTime = DateTime.Today.AddDays(-1);
                    }
                    if (ParameterList.Count > 7)
                        BusquedaCancelado = Convert.ToInt32(ParameterList[7]);
                    else BusquedaCancelado = 0;

                    // Raises the submit button's click only after every field is filled, so the
                    // request goes on with these values and needs no user input.
                    this.SubmitBarButtonItem.PerformClick();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("xANC340017_Load: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                this.Close();
            }
            finally
            {
                this.Cursor = System.Windows.Forms.Cursors.Default;
            }
        }
        #endregion
    }
}
