/*
 * Sends Metadata and CFDI download requests to the SAT web service through a helper class. Before
 * sending, it checks the inputs, the analysed daily counts, and whether the same request already
 * exists locally or on a central server. Load reads the company record and the general
 * configuration into fields that validation, the type radio handler and the monitor launcher all
 * read, and it closes the form when either is missing. A submit builds one request per checked
 * type, Metadata first and then CFDI, and saves those answered with code 5000 both locally and
 * centrally. Its finally block then starts the external monitor process, resets the inputs and
 * reloads the grid of accepted and recovering requests. With IsAuto set, Load fills the fields
 * from ParameterList, presses Submit itself, and the form closes when the submit ends.
 */
using AuditaNET.Classes;
using AuditaNET.Requester;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.DXErrorProvider;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;
using DevExpress.XtraLayout;
using DevExpress.XtraLayout.Utils;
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
using System.Windows.Forms;
using System.Xml.Linq;

namespace AuditaNET.Forms.SATWSProcess
{
    public partial class xANC340012 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Positional string parameters, read only when IsAuto is true: [0] and [1] are dates, [2]
        /// is "0" for emitted or "1" for received, [3] is the overwrite flag, [4] is the keep-XML
        /// flag, [5] is a number of days back from today, and [6] is "1" for a single day or "0"
        /// for a range ending yesterday. Load reads indices 0 through 6, so an automatic caller
        /// must supply at least seven entries.
        /// </summary>
        public List<string> ParameterList { get; set; }

        /// <summary>
        /// When true, Load submits by itself, and the overlap and duplicate message boxes are
        /// skipped. The submit's finally block then launches the monitor and closes the form. The
        /// Metadata overlap dialog also sets this to true, so a click that takes that path ends the
        /// same way.
        /// </summary>
        public bool IsAuto { get; set; }

        public bool dontOpenMonitor { get; set; }

        /// <summary>
        /// Company record loaded in Load. The radio handler copies its Rfc into the emisor or
        /// receptor box, and IsFormValid and IsRankValid compare against it. If it is null, Load
        /// throws and the form is closed before any other handler can read it.
        /// </summary>
        private CLS_CompaniaInfo CompanyInfo;
        private CLS_CompaniaBAL CompanyBAL = new CLS_CompaniaBAL();
        /// <summary>
        /// General configuration loaded in Load, which refuses to continue when it is null or its
        /// Id is not positive. IsRankValid reads ForceAnalysis from it and LaunchVerifyForm reads
        /// MonitorAutomatico; Load also copies its import and view flags into the check boxes.
        /// </summary>
        private CLS_GeneralConfig_Info GeneralConfigInfo;
        public xANC340012()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Binds the grid to the requests whose local status is Aceptada or Recuperacion. New,
        /// rejected or any other statuses never appear here. Load, the Actualizar ribbon button and
        /// the end of every submit all call it.
        /// </summary>
        private void LoadData()
        {
            CLS_Solicitud_BAL Blayer = new CLS_Solicitud_BAL();
            int[] Estatus = new int[] { 
                (int)SolicitudSAT.Status.Aceptada,
                (int)SolicitudSAT.Status.Recuperacion 
			};

            List<CLS_SolicitudInfo> ListData = Blayer.GetEntityObjectByEstatus(Estatus);
            SolicitudGridControl.DataSource = ListData;
            SolicitudGridControl.RefreshDataSource();
        }

        /// <summary>
        /// Runs every check in order and lets each failure overwrite Message, so only the last
        /// failing rule is reported and at most one box appears. For example, an inverted date
        /// range with no type selected reports only the missing type. Returns true only when no
        /// check failed.
        /// </summary>
        private bool IsFormValid()
        {
            string Message = string.Empty;

            if (string.IsNullOrEmpty(Convert.ToString(InicialDateEdit.EditValue)))
                Message = "Falta capturar la fecha inicial";
            if (string.IsNullOrEmpty(Convert.ToString(FinalDateEdit.EditValue)))
                Message = "Falta capturar la fecha final";

            // Compares full DateTime values from the two editors, so equal dates pass and a
            // one-day range is allowed.
            if (DateTime.Compare(InicialDateEdit.DateTime, FinalDateEdit.DateTime) > 0)
                Message = "La fecha inicial debe ser menor a la final";

            // The type radio fills exactly one of these boxes with the company RFC, so this rule
            // holds whenever a type is chosen. With both boxes empty this check fails too, but the
            // next check replaces its message with the more specific one.
            if (EmisorTextEdit.Text != CompanyInfo.Rfc && ReceptorTextEdit.Text != CompanyInfo.Rfc)
                Message = "Al menos un RFC especificado debe corresponder a la empresa";

            if (string.IsNullOrEmpty(EmisorTextEdit.Text) && string.IsNullOrEmpty(ReceptorTextEdit.Text))
                Message = "Falta capturar el RFC de Emisor o RFC Receptor (al menos debe especificar uno)";

            // -1 is the state ClearControls leaves, so after every submit the user must pick the
            // type again.
            if (TypeRadioGroup.SelectedIndex == -1)
                Message = "Seleccione el tipo de comprobante";

            // At least one request type is needed. Both boxes start checked in the designer, and
            // the automatic path forces both on.
            if (!MetadatacheckEdit.Checked && !CFDIcheckEdit.Checked)
                Message = "Seleccione el tipo de Solicitud";

            if (!string.IsNullOrEmpty(Message))
                MessageBox.Show(Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);

            return string.IsNullOrEmpty(Message);
        }

        /// <summary>
        /// Applies only when the configuration forces analysis; any ForceAnalysis value other than
        /// true passes immediately. Otherwise every day walked from the range must have a stored
        /// daily row of the matching type. The counts of those rows are summed and capped, and days
        /// flagged with more than 500 in a second need the user's confirmation. The hour spins play
        /// no part: only the two date editors' values are used.
        /// </summary>
        private bool IsRankValid()
        {
            //IF GeneralConfigInfo.ForceAnalysis es false. RETURN TRUE 
            if (GeneralConfigInfo.ForceAnalysis != true)
                return true;

            //CREAR BAL 
            CLS_SatCfdiDiario_BAL BLayer = new CLS_SatCfdiDiario_BAL();
            // FoundList is the list of days the loop walks. RangoList holds the stored daily rows
            // for the same range, searched once per day below.
            List<CLS_SatCfdiDiarioInfo> FoundList = CLS_SatCfdiDiario_BAL.GetDaysFromRank(InicialDateEdit.DateTime, FinalDateEdit.DateTime);
            List<CLS_SatCfdiDiarioInfo> RangoList = BLayer.GetEntityObjectByRank(InicialDateEdit.DateTime, FinalDateEdit.DateTime);

            string Message = string.Empty;
            string StringMayores = string.Empty;
            int TotalComprobantes = 0;
            // An emisor RFC equal to the company's means an emitted request, so only Emitido rows
            // count; otherwise only Recibido rows count.
            bool IsInvoice = CompanyInfo.Rfc == EmisorTextEdit.Text;
            foreach (CLS_SatCfdiDiarioInfo iDay in FoundList)
            {
                // Days are matched on their yyyy-MM-dd text, so the time of day in either value is
                // ignored, and Find returns the first matching row only.
                CLS_SatCfdiDiarioInfo iInfo = RangoList.Find(x =>
                                                               ((int)x.TipoComprobante == (IsInvoice ? (int)CLS_SatCfdiDiarioInfo.Tipo.Emitido : (int)CLS_SatCfdiDiarioInfo.Tipo.Recibido)) &&
                                                               x.Fecha.ToString("yyyy-MM-dd") == iDay.Fecha.ToString("yyyy-MM-dd")
                                                            );
                // Unanalysed days are joined with commas; for example, two missing days give
                // "d1,d2", which the stop message lists.
                if (iInfo == null)
                    Message += string.IsNullOrEmpty(Message) ? iDay.Fecha.ToString("yyyy-MM-dd") : string.Format(",{0}", iDay.Fecha.ToString("yyyy-MM-dd"));
                else
                {
                    // Counts from days flagged with more than 500 still add to the total used for
                    // the cap below.
                    TotalComprobantes += iInfo.Cantidad;
                    if (iInfo.MasQuinientos == true)
                        StringMayores += string.IsNullOrEmpty(StringMayores) ? iDay.Fecha.ToString("yyyy-MM-dd") : string.Format(",{0}", iDay.Fecha.ToString("yyyy-MM-dd"));
                }
            }

            //If Message.length>0  MESSAGE: No puede continuar. Los sigientes días no han sido analizados previamente: Fecha1, Fecha2, Fecha3 RETURN FALSE
            if (!string.IsNullOrEmpty(Message))
            {
                // This is a hard stop, checked before the warning and the cap, so any unanalysed
                // day blocks the request whatever the totals are.
                MessageBox.Show(
                    "No puede continuar.\nLos siguientes días no han sido analizados previamente: \n" +
                    Message + "\nSe requiere ejecutar el proceso de análisis.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return false;
            }


            // This is the only check the user may override: any answer other than Yes aborts, and
            // the cap is never reached.
            if (!string.IsNullOrEmpty(StringMayores))
            {
                // Pinta el mensaje Y RETURN FALSE; 
                if (
                    MessageBox.Show(
                        string.Format(
                        "ADVERTENCIA.{1}Fechas encontradas con más de 500 en un segundo: {0} {1}No se pudo determinar con exactidud de la cantidad de comprobantes. {1}¿Realmente desea continuar?",
                        StringMayores, Environment.NewLine)
                    , "Advertencia", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) != DialogResult.Yes)
                    return false;
            }

            // For example, three matched days of 90,000 each sum to 270,000 and are refused, while
            // two such days give 180,000 and pass. Setting Message is what makes the final return
            // false.
            if (TotalComprobantes > 200000)
            {
                Message =
                    "No puede continuar.\nNo se puede realizar esta solicitud con este rango, porque regresará más de 200,000 comprobantes. \nIntente buscar por rangos menores.";
                MessageBox.Show(Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

            return string.IsNullOrEmpty(Message);
        }

        /// <summary>
        /// Runs after every submit. It puts both dates back to today, empties both RFC boxes and
        /// clears the type. The RFC boxes are emptied here because SelectedIndex -1 matches neither
        /// branch of the radio handler. Check boxes and hour spins keep their values.
        /// </summary>
        private void ClearControls()
        {
            InicialDateEdit.DateTime = DateTime.Today;
            FinalDateEdit.DateTime = DateTime.Today;
            EmisorTextEdit.Text = string.Empty;
            ReceptorTextEdit.Text = string.Empty;
            TypeRadioGroup.SelectedIndex = -1;
        }

        /// <summary>
        /// Chooses an extension argument and starts AuditaNET.exe from the startup folder. It
        /// starts the process only when the configured monitor mode is Automatico and the user's
        /// permission list exists and grants entry 6; in every other case it returns without
        /// starting anything. It is called from the submit's finally block.
        /// </summary>
        private void LaunchVerifyForm()
        {
            // Default extension, replaced below only when the monitor config file exists and lists
            // this project.
            string Extension = "ANFB";

            //VERIFICAR EXISTENCIA DEL CONFIG DEL MONITOR 
            if (System.IO.File.Exists(Properties.Resources.MonitorConfigFileName))
            {
                //VERIFICAR EXISTENCIA DEL PROYECTO EN EL ARCHIVO dEL MONITOR 
                MonitorSAT mm = MonitorSAT.LoadFromFile(Properties.Resources.MonitorConfigFileName);
                // CONFIG.ProjectCode is parsed as an integer for each project compared, so a
                // non-numeric code makes int.Parse throw a FormatException here.
                if (mm.Proyectos.Exists(x => x.IdProyecto == int.Parse(CONFIG.ProjectCode)))
                {
                    //CAMBIAR LA EXTENSION 
                    Extension = "ANFC";
                }
            }

            if (GeneralConfigInfo.MonitorAutomatico == CLS_GeneralConfig_Info.TipoMonitor.Automatico)
            {
                CLS_PERMISOS PermisoList = new CLS_PermissionBAL().GetUserPermissionsOverAuditaNet();
                if (PermisoList == null)
                    return;

                if (!PermisoList[6])
                    return;

                System.Diagnostics.Process proc = new System.Diagnostics.Process();
                proc.StartInfo.FileName = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "AuditaNET.exe");
                // The executable from the startup folder runs in a hidden window. The arguments
                // are the user login and the password, quoted, the extension and two fixed 1
                // values, separated by spaces.
                string Arguments = string.Format(@"""{0}"" ""{1}"" {2} {3} {4}",
                    gUsuario.Login, gUsuario.Password, Extension, 1, 1);

                proc.StartInfo.Arguments = Arguments;
                proc.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden;
                proc.StartInfo.WorkingDirectory = System.Environment.CurrentDirectory;
                proc.Start();
                // Dispose only frees the Process object's resources. The started process keeps
                // running and this form does not wait for it.
                proc.Dispose();
            }
        }

        /// <summary>
        /// Single wait-form manager shared by MessageToSplash and CloseSplash; it is null whenever
        /// no wait form exists.
        /// </summary>
        private DevExpress.XtraSplashScreen.SplashScreenManager splash;

        /// <summary>
        /// Creates the manager on first use, shows the wait form if it is hidden, then replaces its
        /// caption and description. Repeated calls during a submit therefore update the same window
        /// instead of opening new ones.
        /// </summary>
        private void MessageToSplash(string _caption, string _description)
        {
            if (splash == null)
                splash = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(WaitForm1), false, false);

            if (!splash.IsSplashFormVisible)
                splash.ShowWaitForm();

            splash.SetWaitFormCaption(_caption);
            splash.SetWaitFormDescription(_description);
        }

        /// <summary>
        /// This disposes the manager and clears the field, so the next wait-form call creates a
        /// new one, and the method is called several times per submit. The visibility check
        /// guards the close call.
        /// </summary>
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
        /// Asks the central server whether a request with the same dates, RFCs and type exists.
        /// When the reply's Value is a positive integer, it fills Id, Estatus and IdSolicitudSAT
        /// from the reply's Entity element and returns true; otherwise it returns false. Non-empty
        /// Comments in the reply are raised as an exception, and every exception reaches the
        /// caller, where the submit's catch shows it.
        /// </summary>
        private bool ExistRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo, ref int Id, ref string Estatus, ref string IdSolicitudSAT)
        {
            try
            {
                Dictionary<string, string> Fields = new Dictionary<string, string>();
                // The "s" format writes yyyy-MM-ddTHH:mm:ss with no zone. SaveRequestOnServer uses
                // the same six keys and format, so both calls describe a request identically.
                Fields.Add("InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("s"));
                Fields.Add("FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("s"));
                Fields.Add("RFCRequest", SATWSSolicitudInfo.RFCSolicitante);
                Fields.Add("RFCSender", SATWSSolicitudInfo.RFCEmisor);
                Fields.Add("RFCReceiver", SATWSSolicitudInfo.RFCReceptor);
                Fields.Add("RequestType", SATWSSolicitudInfo.TipoSolicitud);

                CLS_RequestService cls = new CLS_RequestService();
                // The request document is named Solicitud and carries the dictionary fields. The
                // reply is read by path, with the result under Response/Answer/Result and the
                // match under Response/Entities/Entity.
                XDocument doc = cls.CreateXML_Call("Solicitud", Fields);

                XDocument retorno = cls.GetRequestSAT(doc);
                string Value = cls.GetValueAttrib(retorno, "Response", "Answer", "Result", "Value");
                string Message = cls.GetValueAttrib(retorno, "Response", "Answer", "Result", "Message");
                string Comments = cls.GetValueAttrib(retorno, "Response", "Answer", "Result", "Comments");

                if (!string.IsNullOrEmpty(Comments))
                    throw new Exception(Comments);
                else
                {
                    // A Value that is not integer text throws a FormatException here. Zero or a
                    // negative number means the server has no match.
                    if (Convert.ToInt32(Value) > 0)
                    {
                        Id = Convert.ToInt32(Value);
                        Estatus = cls.GetValueAttrib(retorno, "Response", "Entities", "Entity", "StatusSAT");
                        IdSolicitudSAT = cls.GetValueAttrib(retorno, "Response", "Entities", "Entity", "IdRequestSAT");
                        return true;
                    }
                    else
                        return false;
                }
            }
            catch (Exception exc)
            {
                throw exc;
            }
        }

        /// <summary>
        /// Registers an accepted request centrally. It sends the same fields as
        /// ExistRequestOnServer plus the SAT request id, a fixed StatusSAT of "Aceptada" and Id
        /// "0". It returns the server's Value, or -1 when the reply carries Comments or anything
        /// throws. Callers therefore treat any result of 0 or less as a failed save and carry on.
        /// </summary>
        private int SaveRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {

                Dictionary<string, string> Fields = new Dictionary<string, string>();
                Fields.Add("InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("s"));
                Fields.Add("FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("s"));
                Fields.Add("RFCRequest", SATWSSolicitudInfo.RFCSolicitante);
                Fields.Add("RFCSender", SATWSSolicitudInfo.RFCEmisor);
                Fields.Add("RFCReceiver", SATWSSolicitudInfo.RFCReceptor);
                Fields.Add("RequestType", SATWSSolicitudInfo.TipoSolicitud);
                Fields.Add("IdRequestSAT", SATWSSolicitudInfo.IdSolicitud);
                Fields.Add("StatusSAT", "Aceptada");
                Fields.Add("Id", "0");

                CLS_RequestService cls = new CLS_RequestService();
                XDocument doc = cls.CreateXML_Call("Solicitud", Fields);
                XDocument retorno = cls.SaveRequestSAT(doc);
                string Value = cls.GetValueAttrib(retorno, "Response", "Answer", "Result", "Value");
                string Message = cls.GetValueAttrib(retorno, "Response", "Answer", "Result", "Message");
                string Comments = cls.GetValueAttrib(retorno, "Response", "Answer", "Result", "Comments");
                if (!string.IsNullOrEmpty(Comments))
                    throw new Exception(Comments);
                else
                    return Convert.ToInt32(Value);

            }
            catch (Exception)
            {
                return -1;
            }
        }

        /// <summary>
        /// Fills both dates with today and hides the time row. It then loads the company and the
        /// configuration; if either is missing, it shows the error with this method's name and
        /// closes the form. Next it copies the configured import and view flags into the check
        /// boxes, and for automatic runs it overrides the fields from ParameterList and presses
        /// Submit. The finally block restores the cursor even when the form is closing.
        /// </summary>
        private void xANC340012_Load(object sender, EventArgs e)
        {
            try
            {
                FormNameBarStaticItem.Caption = Name;

                Cursor = Cursors.WaitCursor;
                // The time row starts hidden to match the unchecked Incluir horas box;
                // UsarHorasCheckEdit_CheckedChanged toggles it afterwards.
                MostrarTiempo(LayoutVisibility.Never);

                InicialDateEdit.DateTime = DateTime.Today;
                FinalDateEdit.DateTime = DateTime.Today;

                // Sets the spins to 00:00:00 for the start and 23:59:59 for the end, so switching
                // hours on still covers whole days until the user edits them.
                CargarHoraInicial(
                    new DateTime(
                        InicialDateEdit.DateTime.Year,
                        InicialDateEdit.DateTime.Month,
                        InicialDateEdit.DateTime.Day,
                        0, 0, 0)
                    );

                // CargarHoraFinal replaces the time it receives with 23:59:59, so only the date
                // part of this argument matters.
                CargarHoraFinal(
                    new DateTime(
                        FinalDateEdit.DateTime.Year,
                        FinalDateEdit.DateTime.Month,
                        FinalDateEdit.DateTime.Day,
                        23, 59, 59)
                    );

                // Must run before anything that reads CompanyInfo, including the SelectedIndex
                // assignments below, whose handler copies the RFC.
                CompanyInfo = CompanyBAL.GetCompaniaInfo();
                if (CompanyInfo == null)
                    throw new Exception("Falta configurar los datos de la empresa");

                //Usando StringFormat...
                SolicitanteLabelControl.Text = string.Format("{0} - {1}", CompanyInfo.Rfc, CompanyInfo.RazonSocial);

                //Cargar la parte del grid principal 
                LoadData();

                CLS_GeneralConfig_BAL GeneralConfigBAL = new CLS_GeneralConfig_BAL();
                GeneralConfigInfo = GeneralConfigBAL.GetGeneralConfigInfo();

                //VALIDAR SI LA CONFIGURACION EXISTE 
                bool ExistConfig = true;
                // A null configuration or one whose Id is not positive counts as unsaved and ends
                // Load with an error.
                if (GeneralConfigInfo == null)
                    ExistConfig = false;

                if (GeneralConfigInfo != null && GeneralConfigInfo.Id <= 0)
                    ExistConfig = false;

                if (!ExistConfig)
                    throw new Exception("Falta guardar la configuración general");

                // These are only defaults. The submit copies the check boxes, not the
                // configuration, into each request, so the user's changes win.
                ClientescheckEdit.Checked
                    = GeneralConfigInfo.AutoImmportClient;

                ProovedorescheckEdit.Checked
                    = GeneralConfigInfo.AutoImmportSupplier;

                TrabajadorescheckEdit.Checked
                    = GeneralConfigInfo.AutoImmportTrabajador;

                ProductoscheckEdit.Checked
                    = GeneralConfigInfo.AutoImmportProduct;

                ProvProdcheckEdit.Checked
                    = GeneralConfigInfo.AutoImportSupplierProduct;

                TrabProcheckEdit.Checked
                    = GeneralConfigInfo.AutoImportTrabajadorProduct;

                VisualizarcheckEdit.Checked
                    = GeneralConfigInfo.VisualizarInmediatamente;

                if (IsAuto)
                {
                    #region Vereficar que paso en el forms principal

                    InicialDateEdit.DateTime = Convert.ToDateTime(ParameterList[0]);
                    FinalDateEdit.DateTime = Convert.ToDateTime(ParameterList[1]);

                    // Setting SelectedIndex also fires the radio handler, which fills the same RFC
                    // box and empties the other. Any value other than "0" or "1" leaves the type
                    // unselected, and IsFormValid then stops the submit.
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

                    // Only the exact text "1" turns these flags on; any other value leaves them
                    // off.
                    SobrescribirCompcheckEdit.Checked = ParameterList[3] == "1" ? true : false;
                    MantenerXMLcheckEdit.Checked = ParameterList[4] == "1" ? true : false;

                    // For example, [5] = "3" with [6] = "0" gives today minus 3 through yesterday,
                    // and [6] = "1" gives today minus 3 alone. With [5] at 0 or less, the dates
                    // from [0] and [1] stay. Non-numeric text throws, and the catch below closes
                    // the form.
                    if (Convert.ToInt32(ParameterList[5]) > 0)
                    {
                        InicialDateEdit.DateTime = DateTime.Today.AddDays(Convert.ToInt32(ParameterList[5]) * -1);

                        if (ParameterList[6] == "1")
                            FinalDateEdit.DateTime = InicialDateEdit.DateTime;
                        else if (ParameterList[6] == "0")
                            FinalDateEdit.DateTime = DateTime.Today.AddDays(-1);
                    }
                    #endregion

                    // Both types are forced on, so an automatic run always attempts a Metadata and
                    // a CFDI request.
                    CFDIcheckEdit.Checked = true;
                    MetadatacheckEdit.Checked = true;
                    // Runs the submit handler from inside Load. Because IsAuto is true, that
                    // handler's finally block launches the monitor and closes the form.
                    SubmitBarButtonItem.PerformClick();
                }
            }
            catch (System.Exception ex)
            {
                MessageBox.Show("xANC340012_Load: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                Close();
            }
            finally
            {
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Counts the requests in the current click that were sent and answered without error, from
        /// 0 to 2. A nonzero count makes the summary box appear and the monitor launch, and it
        /// suppresses the CFDI overlap prompt. The finally block resets it to 0.
        /// </summary>
        private int ExecMonitor = 0;

        /// <summary>
        /// Metadata and then CFDI each go through the same steps: build the request from the form,
        /// offer the overlap dialog, check for a duplicate locally and then on the server, send to
        /// SAT, and save when the answer is code 5000. A return in the Metadata branch ends the
        /// whole click, so CFDI is skipped too. The finally block runs on every path, including
        /// failed validation, so inputs are always cleared and the grid reloaded.
        /// </summary>
        private void SubmitBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                CLS_Bitacora BitLayer = new CLS_Bitacora();
                string MessageTodo = string.Empty;

                Cursor = Cursors.WaitCursor;

                MessageToSplash("Enviando solicitud", string.Empty);

                // Short-circuit order: IsRankValid, with its queries and boxes, runs only after
                // IsFormValid passes. A false bEnableEvents makes the click do nothing but its
                // finally block.
                if (bEnableEvents && IsFormValid() && IsRankValid())
                {
                    // Stops the other ribbon handlers that test the same flag from opening their
                    // dialogs while this one shows its boxes.
                    bEnableEvents = false;

                    #region Verificar si algunas de las fechas a solicitar ya ha sido solicitada  

                    MessageToSplash("Enviando solicitud", "Validando datos ingresados");

                    if (MetadatacheckEdit.Checked)
                    {

                        CLS_Solicitud_BAL SATWSSolicitudBAL = new CLS_Solicitud_BAL();
                        CLS_SolicitudInfo SATWSSolicitudInfo = new CLS_SolicitudInfo();
                        SATWSSolicitudInfo.FechaSolicitud = DateTime.Now;
                        SATWSSolicitudInfo.FechaInicial = InicialDateEdit.DateTime;
                        // Metadata always covers whole days: a final date D at midnight becomes D
                        // at 23:59:59 by adding one day and subtracting one second. The hour spins
                        // are not used in this branch even when Incluir horas is checked.
                        SATWSSolicitudInfo.FechaFinal = FinalDateEdit.DateTime.AddDays(1).AddSeconds(-1);
                        SATWSSolicitudInfo.RFCSolicitante = CompanyInfo.Rfc;
                        SATWSSolicitudInfo.RFCEmisor = EmisorTextEdit.Text;
                        SATWSSolicitudInfo.RFCReceptor = ReceptorTextEdit.Text;
                        SATWSSolicitudInfo.TipoSolicitud = "Metadata";
                        SATWSSolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.Nueva;

                        SATWSSolicitudInfo.ImportClients = ClientescheckEdit.Checked;
                        SATWSSolicitudInfo.ImportEmployes = TrabajadorescheckEdit.Checked;
                        SATWSSolicitudInfo.ImportProducts = ProductoscheckEdit.Checked;
                        SATWSSolicitudInfo.ImportSuppliers = ProovedorescheckEdit.Checked;
                        SATWSSolicitudInfo.ImportEmployesProduct = TrabProcheckEdit.Checked;
                        SATWSSolicitudInfo.ImportSuplierProduct = ProvProdcheckEdit.Checked;
                        SATWSSolicitudInfo.Overwrite = SobrescribirCompcheckEdit.Checked;
                        SATWSSolicitudInfo.KeepFiles = MantenerXMLcheckEdit.Checked;
                        SATWSSolicitudInfo.VerReporte = VisualizarcheckEdit.Checked;

                        // The radio index is passed as the type, 0 for emitted and 1 for received.
                        // Any returned rows trigger the overlap question below.
                        List<CLS_SatCfdiDiarioInfo> SatRangeList = new CLS_SatCfdiDiario_BAL().GetEntityObjectByRankStatus(
                            SATWSSolicitudInfo.FechaInicial,
                            SATWSSolicitudInfo.FechaFinal,
                            TypeRadioGroup.SelectedIndex);
                        // Asked only on manual runs without hours. The wait form is closed first
                        // so it is gone while the question is on screen.
                        if (!IsAuto && SatRangeList.Count > 0 && UsarHorasCheckEdit.Checked == false)
                        {
                            CloseSplash();
                            if (MessageBox.Show(
                                    "Algunas fechas se encuentran inmersas en solicitudes previas. ¿Desea visualizarlo?\n\n" +
                                    "Pulse Si para mostrarlas\n" +
                                    "Pulse No para omitir el mensaje y continuar con el envio de la solicitud",
                                    "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                            {
                                xANC440010 F = new xANC440010();
                                F.SolicitudInfo = SATWSSolicitudInfo;
                                F.Tipo = TypeRadioGroup.SelectedIndex;
                                if (F.Tipo == 0)
                                    F.Text += " [Emitidos]";
                                else
                                    F.Text += " [Recibidos]";
                                F.ShowDialog();
                                // With IsAuto now true, the finally block launches the monitor and
                                // closes this form after the dialog. The return also skips the
                                // CFDI branch.
                                IsAuto = true;

                                return;
                            }
                        }


                        MessageToSplash("Enviando solicitud", "Verificando su existencia");
                        #region Se validara que no se ejecute dos veces la misma descarga

                        int Id = 0;
                        string Estatus = string.Empty;
                        string IdSolicitudSAT = string.Empty;
                        bool EsNuevaSolicitud = true;

                        // The local lookup runs first: a nonzero Id is a matching local record,
                        // and only an Id of 0 leads to the server query. A match from either
                        // source stops this request.
                        Id = SATWSSolicitudBAL.SolicitudExist(SATWSSolicitudInfo);
                        if (Id == 0)
                            EsNuevaSolicitud = !ExistRequestOnServer(SATWSSolicitudInfo, ref Id, ref Estatus, ref IdSolicitudSAT);
                        else // Si existe tiene una solicitud local 
                        {
                            EsNuevaSolicitud = false;

                            CLS_SolicitudInfo EnitityInfo = SATWSSolicitudBAL.GetEntityObject(Id);
                            IdSolicitudSAT = EnitityInfo.IdSolicitud;
                            // Turns the local status into the same text the server returns, so the
                            // status checks below work for both sources.
                            Estatus = CLS_Solicitud_BAL.GetEstatusEquivalent(EnitityInfo.EstatusAuditaNET);
                        }

                        if (EsNuevaSolicitud == false)
                        {
                            string Message = string.Format("Ya se ha solicitado previamente esta descarga [ IdSolicitud = {0} ], no se pueden enviar nuevamente los mismos parámetros. {1}", IdSolicitudSAT, Environment.NewLine);
                            BitLayer.PushBitacora(
                                gUsuario.ID,
                                LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.ProcesoDescargaDeComprobantes,
                                Message);

                            // A status of Aceptada or empty, and one of Descargada or Importada,
                            // both show the same box on manual runs. Any other status is only
                            // logged, and the click ends silently.
                            if (Estatus == "Aceptada" || Estatus == "")
                            {
                                if (!IsAuto)
                                    MessageBox.Show(
                                    Message,
                                    "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                            else if (!IsAuto)
                            {
                                if (Estatus == "Descargada" || Estatus == "Importada")
                                    MessageBox.Show(
                                    Message,
                                    "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                            // Ends the click, skipping CFDI as well; the finally block still
                            // clears the form and reloads the grid.
                            return;
                        }


                        #endregion Se validará que no se ejecute dos veces la misma descarga
                        MessageToSplash("Enviando solicitud", "Esperando respuesta del SAT");

                        // Fills IdSolicitud, CodEstatus and Mensaje on the object passed by
                        // reference. A non-empty error text is thrown to the catch, which shows
                        // it, and nothing is saved or counted.
                        string ErrorMessage = CLS_SATWSProcess.SendRequestWSSAT(ref SATWSSolicitudInfo, TipoDescargaMasivaTerceros.Metadata);
                        if (!string.IsNullOrEmpty(ErrorMessage))
                            throw new Exception(ErrorMessage);

                        string MessageTodoSAT = string.Empty;
                        MessageTodoSAT += string.Format("IdSolicitud: {0} {1}", SATWSSolicitudInfo.IdSolicitud, Environment.NewLine);
                        MessageTodoSAT += string.Format("CodEstatus: {0} {1}", SATWSSolicitudInfo.CodEstatus, Environment.NewLine);
                        MessageTodoSAT += string.Format("Mensaje: {0} {1}", SATWSSolicitudInfo.Mensaje, Environment.NewLine);
                        MessageTodoSAT += string.Format("Tipo de Solicitud: {0} {1}", SATWSSolicitudInfo.TipoSolicitud, Environment.NewLine);
                        MessageTodoSAT += string.Format(" {0}", Environment.NewLine);

                        // Only code "5000" is treated as accepted. The order is: local save to get
                        // the Id, then the log entry, then the daily table update, then the
                        // central save. A failed central save is logged and added to the summary
                        // but does not undo the local record.
                        if (SATWSSolicitudInfo.CodEstatus == "5000")
                        {
                            SATWSSolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.Aceptada;

                            MessageToSplash("Enviando solicitud", "Guardando solicitud localmente");
                            SATWSSolicitudInfo.Id = SATWSSolicitudBAL.Save(SATWSSolicitudInfo);
                            BitLayer.PushBitacora(
                                gUsuario.ID,
                                LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.ProcesoDescargaDeComprobantes,
                                string.Format("La solicitud {0} de Tipo {1} tiene el Estatus {2}", SATWSSolicitudInfo.IdSolicitud, SATWSSolicitudInfo.TipoSolicitud, SATWSSolicitudInfo.EstatusAuditaNET));

                            new CLS_SatCfdiDiario_BAL().ActualizarPorSolicitud(SATWSSolicitudInfo);

                            MessageToSplash("Enviando solicitud", "Guardando solicitud centralizadamente");
                            if (this.SaveRequestOnServer(SATWSSolicitudInfo) <= 0)
                            {
                                MessageTodoSAT += string.Format("La información de la solicitud no se pudo guardar en el Servidor. Contacte soporte técnico para más información.{0}", Environment.NewLine);
                                BitLayer.PushBitacora(
                                    gUsuario.ID,
                                    LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.ProcesoDescargaDeComprobantes,
                                    MessageTodoSAT);
                            }
                        }
                        else
                        {
                            // A rejected request is only logged; ExecMonitor still increases
                            // below, so the summary is shown and the monitor launched.
                            MessageTodoSAT += string.Format("Al no ser una solicitud aceptada, no se guardará el registro, ni continuará el proceso. Contacte soporte técnico para más información.{0}", Environment.NewLine);
                            BitLayer.PushBitacora(
                                gUsuario.ID,
                                LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.ProcesoDescargaDeComprobantes,
                                MessageTodoSAT);
                        }
                        CloseSplash();

                        // Assigned rather than appended, because this is the first result of the
                        // click; the CFDI branch appends its own.
                        MessageTodo = MessageTodoSAT;
                        ExecMonitor++;
                    }
                    #endregion Metadata

                    // Shown again because the Metadata branch closed the wait form when it
                    // finished.
                    MessageToSplash("Enviando solicitud", "Validando datos ingresados");

                    if (CFDIcheckEdit.Checked)
                    {
                        #region CFDIs

                        CLS_Solicitud_BAL BLayer = new CLS_Solicitud_BAL();
                        CLS_SolicitudInfo Info = new CLS_SolicitudInfo();
                        Info.FechaSolicitud = DateTime.Now;
                        // Unlike Metadata, CFDI uses GetFechaInicial and GetFechaFinal. With
                        // Incluir horas checked, the spin values bound the range; without it, the
                        // range runs from D at 00:00:00 to D at 23:59:59.
                        Info.FechaInicial = GetFechaInicial(UsarHorasCheckEdit.Checked);
                        Info.FechaFinal = GetFechaFinal(UsarHorasCheckEdit.Checked);
                        Info.RFCSolicitante = CompanyInfo.Rfc;
                        Info.RFCEmisor = EmisorTextEdit.Text;
                        Info.RFCReceptor = ReceptorTextEdit.Text;
                        Info.TipoSolicitud = "CFDI";
                        Info.EstatusAuditaNET = SolicitudSAT.Status.Nueva;

                        Info.ImportClients = ClientescheckEdit.Checked;
                        Info.ImportEmployes = TrabajadorescheckEdit.Checked;
                        Info.ImportProducts = ProductoscheckEdit.Checked;
                        Info.ImportSuppliers = ProovedorescheckEdit.Checked;
                        Info.ImportEmployesProduct = TrabProcheckEdit.Checked;
                        Info.ImportSuplierProduct = ProvProdcheckEdit.Checked;
                        Info.Overwrite = SobrescribirCompcheckEdit.Checked;
                        Info.KeepFiles = MantenerXMLcheckEdit.Checked;
                        Info.VerReporte = VisualizarcheckEdit.Checked;

                        List<CLS_SatCfdiDiarioInfo> SatRangeList = new CLS_SatCfdiDiario_BAL().GetEntityObjectByRankStatus(
                            Info.FechaInicial,
                            Info.FechaFinal,
                            TypeRadioGroup.SelectedIndex);
                        // Skipped when ExecMonitor is nonzero, which means Metadata was just sent
                        // in this click and its own prompt was already offered. Answering Yes here
                        // returns without setting IsAuto, so the form stays open.
                        if (!IsAuto && SatRangeList.Count > 0 && ExecMonitor == 0 && UsarHorasCheckEdit.Checked == false)
                        {
                            CloseSplash();
                            if (MessageBox.Show(
                                    "Algunas fechas se encuentran inmersas en solicitudes previas. ¿Desea visualizarlo?\n\n" +
                                    "Pulse Si para mostrarlas\n" +
                                    "Pulse No para omitir el mensaje y continuar con el envio de la solicitud",
                                    "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                            {
                                xANC440010 F = new xANC440010();
                                F.SolicitudInfo = Info;
                                F.Tipo = TypeRadioGroup.SelectedIndex;
                                if (F.Tipo == 0)
                                    F.Text += " [Emitidos]";
                                else
                                    F.Text += " [Recibidos]";
                                F.ShowDialog();
                                return;
                            }
                        }

                        #region Se validará que no se ejecute dos veces la misma descarga

                        MessageToSplash("Enviando solicitud", "Verificando su existencia");

                        int Id = 0;
                        string Estatus = string.Empty;
                        string IdSolicitudSAT = string.Empty;
                        bool EsNuevaSolicitud = true;

                        Id = BLayer.SolicitudExist(Info);

                        if (Id == 0)
                            EsNuevaSolicitud = !ExistRequestOnServer(Info, ref Id, ref Estatus, ref IdSolicitudSAT);
                        else // Si existe tiene una solicitud local 
                        {
                            EsNuevaSolicitud = false;

                            CLS_SolicitudInfo EnitityInfo = BLayer.GetEntityObject(Id);
                            IdSolicitudSAT = EnitityInfo.IdSolicitud;
                            Estatus = CLS_Solicitud_BAL.GetEstatusEquivalent(EnitityInfo.EstatusAuditaNET);
                        }

                        if (EsNuevaSolicitud == false)
                        {
                            string Message = string.Format("Ya se ha solicitado previamente esta descarga [IdSolicitud = {0}], no se pueden enviar nuevamente los mismos parámetros. {1}", IdSolicitudSAT, Environment.NewLine);
                            BitLayer.PushBitacora(
                                gUsuario.ID,
                                LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.ProcesoDescargaDeComprobantes,
                                Message);

                            // Writes a second log entry through CLS_Bitacora_BAL besides the user
                            // log above, tagged with the request type.
                            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", "Prueba", "", 0, Message, Info.TipoSolicitud.ToString(), "");

                            if (Estatus == "Aceptada" || Estatus == "")
                            {
                                if (!IsAuto)
                                    MessageBox.Show(
                                    Message,
                                    "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                            else if (!IsAuto)
                            {
                                // Only requests already downloaded or imported offer recovery. On
                                // "Yes" a new local record is saved with Recuperacion and
                                // the earlier request Id, so LoadData shows it in the grid.
                                if (Estatus == "Descargada" || Estatus == "Importada")
                                {
                                    Message += "Sin embargo tiene la posibilidad de recuperar sus comprobantes entre sus respaldos (1. Directorio en disco, 2. Respaldo de Zip en BD Local, 3. Respaldo de Zip en BD Central). \n";
                                    Message += "¿Desea intentar recuperar la información de sus comprobantes en este momento? \n";
                                    Message += "Presione Si, para tener esta solicitud en modo de recuperación, y verlo disponible en las descargas. \n";
                                    Message += "Presione No, para continuar sin acciones. ";
                                    if (MessageBox.Show(
                                        Message,
                                        "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                                    {
                                        // Recuperacion is one of the two statuses LoadData
                                        // lists, which is what makes the recovered request
                                        // visible.
                                        Info.EstatusAuditaNET = SolicitudSAT.Status.Recuperacion;
                                        Info.IdSolicitud = IdSolicitudSAT;
                                        Info.Id = BLayer.Save(Info);
                                        // A recovered request updates the daily table the same way
                                        // a newly accepted one does.
                                        new CLS_SatCfdiDiario_BAL().ActualizarPorSolicitud(Info);
                                        MessageBox.Show("Solicitud en modo de recuperación, puede ejecutarlo desde la ventana de descarags.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                                    }
                                }
                            }
                            return;
                        }
                        #endregion Se validará que no se ejecute dos veces la misma descarga


                        MessageToSplash("Enviando solicitud", "Esperando respuesta del SAT");
                        string ErrorMessage = CLS_SATWSProcess.SendRequestWSSAT(ref Info, TipoDescargaMasivaTerceros.CFDI);
                        if (!string.IsNullOrEmpty(ErrorMessage))
                            throw new Exception(ErrorMessage);

                        string MessageTodoSAT = string.Empty;
                        MessageTodoSAT += string.Format("IdSolicitud: {0} {1}", Info.IdSolicitud, Environment.NewLine);
                        MessageTodoSAT += string.Format("CodEstatus: {0} {1}", Info.CodEstatus, Environment.NewLine);
                        MessageTodoSAT += string.Format("Mensaje: {0} {1}", Info.Mensaje, Environment.NewLine);
                        MessageTodoSAT += string.Format("Tipo de Solicitud: {0} {1}", Info.TipoSolicitud, Environment.NewLine);

                        // Same acceptance rule and save order as the Metadata branch.
                        if (Info.CodEstatus == "5000")
                        {
                            Info.EstatusAuditaNET = SolicitudSAT.Status.Aceptada;

                            MessageToSplash("Enviando solicitud", "Guardando solicitud localmente");
                            Info.Id = BLayer.Save(Info);
                            BitLayer.PushBitacora(
                                gUsuario.ID,
                                LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.ProcesoDescargaDeComprobantes,
                                string.Format("La solicitud {0} de Tipo {1} tiene el Estatus {2}", Info.IdSolicitud, Info.TipoSolicitud, Info.EstatusAuditaNET));

                            new CLS_SatCfdiDiario_BAL().ActualizarPorSolicitud(Info);

                            MessageToSplash("Enviando solicitud", "Guardando solicitud centralizadamente");
                            if (this.SaveRequestOnServer(Info) <= 0)
                            {
                                MessageTodoSAT += string.Format("La información de la solicitud no se pudo guardar en el Servidor. Contacte soporte técnico para más información.{0}", Environment.NewLine);
                                BitLayer.PushBitacora(
                                    gUsuario.ID,
                                    LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.ProcesoDescargaDeComprobantes,
                                    MessageTodoSAT);
                            }
                        }
                        else
                        {
                            MessageTodoSAT += string.Format("Al no ser una solicitud aceptada, no se guardará el registro, ni continuará el proceso. Contacte soporte técnico para más información.{0}", Environment.NewLine);
                            BitLayer.PushBitacora(
                                gUsuario.ID,
                                LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.ProcesoDescargaDeComprobantes,
                                MessageTodoSAT);
                        }

                        CloseSplash();

                        // Appended, so the summary holds both results when both types were sent in
                        // one click.
                        MessageTodo += MessageTodoSAT;
                        ExecMonitor++;
                        bEnableEvents = false;
                        #endregion CFDIs
                    }

                    // The summary appears only on manual runs in which at least one request was
                    // sent and answered.
                    if (!IsAuto && ExecMonitor != 0)
                    {
                        MessageBox.Show(
                            MessageTodo,
                            "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
            }
            catch (System.Exception ex)
            {
                // The wait form is closed before the error box. CloseSplash does nothing if it is
                // already gone, and the finally block calls it again.
                CloseSplash();
                MessageBox.Show(
                                "SubmitBarButtonItem_ItemClick: " + ex.Message,
                                "Información",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information);
            }
            finally
            {
                // The monitor launch follows errors as well as successes, whenever something was
                // sent or the run is automatic.
                if (ExecMonitor != 0 || IsAuto == true)
                    LaunchVerifyForm();
                ExecMonitor = 0;
                // Runs even when validation failed or the user stopped at a prompt, so the inputs
                // are reset after every click.
                ClearControls();
                LoadData();
                Cursor = Cursors.Default;
                bEnableEvents = true;
                CloseSplash();

                // Automatic runs and the Metadata overlap-dialog path both end here with the form
                // closed.
                if (IsAuto == true)
                    this.Close();
            }
        }

        /// <summary>
        /// Manual reload of the grid. A failure is shown in a box and not rethrown.
        /// </summary>
        private void ActualizarbarButtonItem1_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                LoadData();
            }
            catch (Exception exc)
            {
                MessageBox.Show(string.Format("ActualizarbarButtonItem1_ItemClick: {0}", exc.Message),
                    "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Keeps one RFC box holding the company RFC: index 0 (Emitidos) fills the emisor box and
        /// index 1 (Recibidos) fills the receptor box, each emptying the other. Index -1 changes
        /// nothing. This needs CompanyInfo, which Load sets.
        /// </summary>
        private void TypeRadioGroup_SelectedIndexChanged(object sender, EventArgs e)
        {
            RadioGroup RGroup = sender as RadioGroup;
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

        /// <summary>
        /// Opens xANC440010 modally with Tipo 0 and " [Emitidos]" added to its title. The flag
        /// keeps other guarded handlers idle while it is open, and the finally block restores the
        /// flag and the cursor even after an error.
        /// </summary>
        private void ConsultadasEbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;

                    Cursor = Cursors.WaitCursor;

                    xANC440010 F = new xANC440010();
                    F.Tipo = 0;
                    F.Text += " [Emitidos]";
                    F.ShowDialog();

                }
            }
            catch (System.Exception ex)
            {
                MessageBox.Show("ConsultadasbarButtonItem_ItemClick: " + ex.Message);
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Opens xANC420010 modally with no parameters, behind the same flag guard as the other
        /// ribbon dialogs.
        /// </summary>
        private void CantidadesbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {

                if (bEnableEvents)
                {
                    bEnableEvents = false;

                    Cursor = Cursors.WaitCursor;

                    xANC420010 F = new xANC420010();
                    F.ShowDialog();

                }
            }
            catch (System.Exception ex)
            {
                MessageBox.Show("CantidadesbarButtonItem_ItemClick: " + ex.Message);
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Same as the emitted view, but with Tipo 1 and " [Recibidos]" in the title.
        /// </summary>
        private void ConsultadasRbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;

                    Cursor = Cursors.WaitCursor;

                    xANC440010 F = new xANC440010();
                    F.Tipo = 1;
                    F.Text += " [Recibidos]";
                    F.ShowDialog();

                }
            }
            catch (System.Exception ex)
            {
                MessageBox.Show("ConsultadasRbarButtonItem_ItemClick: " + ex.Message);
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Shows the hour, minute and second row when checked and hides it otherwise. This only
        /// changes the display; GetFechaInicial and GetFechaFinal read the check box itself when
        /// the submit runs.
        /// </summary>
        private void UsarHorasCheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                LayoutVisibility Visible = LayoutVisibility.Always;

                if (UsarHorasCheckEdit.Checked == true)
                    Visible = LayoutVisibility.Always;
                else
                    Visible = LayoutVisibility.Never;

                MostrarTiempo(Visible);

            }
            catch (Exception exc)
            {
                MessageBox.Show("ConsultadasRbarButtonItem_ItemClick: " + exc.Message,
                    "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// The three empty space items are toggled along with the six spin items, so the whole time
        /// row collapses instead of leaving a gap in the layout.
        /// </summary>
        private void MostrarTiempo(LayoutVisibility Visible)
        {
            emptySpaceItem3.Visibility = Visible;
            emptySpaceItem4.Visibility = Visible;
            emptySpaceItem5.Visibility = Visible;

            HoraInicialLayoutControlItem.Visibility = Visible;
            MinutoInicialLayoutControlItem.Visibility = Visible;
            SegundoInicialLayoutControlItem.Visibility = Visible;

            HoraFinalLayoutControlItem.Visibility = Visible;
            MinutoFinalLayoutControlItem.Visibility = Visible;
            SegundoFinalLayoutControlItem.Visibility = Visible;
        }

        /// <summary>
        /// The incoming time of day is replaced with 00:00:00, so the spins always receive 0, 0 and
        /// 0 whatever is passed.
        /// </summary>
        private void CargarHoraInicial(DateTime time)
        {
            time = new DateTime(time.Year, time.Month, time.Day, 00, 00, 00);

            HoraInicialSpinEdit.EditValue = time.Hour;
            MinutoInicialSpinEdit.EditValue = time.Minute;
            SegundoInicialSpinEdit.EditValue = time.Second;
        }

        /// <summary>
        /// The time is replaced with 23:59:59, so the spins always receive 23, 59 and 59.
        /// </summary>
        private void CargarHoraFinal(DateTime time)
        {
            time = new DateTime(time.Year, time.Month, time.Day, 23, 59, 59);

            HoraFinalSpinEdit.EditValue = time.Hour;
            MinutoFinalSpinEdit.EditValue = time.Minute;
            SegundoFinalSpinEdit.EditValue = time.Second;
        }

        /// <summary>
        /// With UseTime, combines the editor's date with the spin values: date D with 8, 30 and 0
        /// gives D at 08:30:00. Without it, the result is D at 00:00:00. The spin limits of 23 and
        /// 59 keep the constructor from throwing, and the round trip through "s" text yields whole
        /// seconds.
        /// </summary>
        private DateTime GetFechaInicial(bool UseTime)
        {
            DateTime time = new DateTime(); ;
            if (UseTime)
            {
                time = new DateTime(
                    InicialDateEdit.DateTime.Year,
                    InicialDateEdit.DateTime.Month,
                    InicialDateEdit.DateTime.Day,
                    Convert.ToInt32(HoraInicialSpinEdit.EditValue),
                    Convert.ToInt32(MinutoInicialSpinEdit.EditValue),
                    Convert.ToInt32(SegundoInicialSpinEdit.EditValue)
                );
                return Convert.ToDateTime(time.ToString("s"));
            }

            time = new DateTime(
                        InicialDateEdit.DateTime.Year,
                        InicialDateEdit.DateTime.Month,
                        InicialDateEdit.DateTime.Day,
                        00, 00, 00
                    );
            return Convert.ToDateTime(time.ToString("s"));
        }

        /// <summary>
        /// Same as GetFechaInicial, but the default without UseTime is D at 23:59:59 so that the
        /// final day is fully included.
        /// </summary>
        private DateTime GetFechaFinal(bool UseTime)
        {
            DateTime time = new DateTime(); ;
            if (UseTime)
            {
                time = new DateTime(
                    FinalDateEdit.DateTime.Year,
                    FinalDateEdit.DateTime.Month,
                    FinalDateEdit.DateTime.Day,
                    Convert.ToInt32(HoraFinalSpinEdit.EditValue),
                    Convert.ToInt32(MinutoFinalSpinEdit.EditValue),
                    Convert.ToInt32(SegundoFinalSpinEdit.EditValue)
                );
                return Convert.ToDateTime(time.ToString("s"));
            }

            time = new DateTime(
                        FinalDateEdit.DateTime.Year,
                        FinalDateEdit.DateTime.Month,
                        FinalDateEdit.DateTime.Day,
                        23, 59, 59
                    );
            return Convert.ToDateTime(time.ToString("s"));
        }
    }
}
