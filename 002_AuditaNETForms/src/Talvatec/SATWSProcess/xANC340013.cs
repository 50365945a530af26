/*
 * Drives a screen that sends download requests for a date range to the SAT web service: one
 * request per day for metadata, and one per hour slice of each day for CFDI. Load fills defaults
 * from the company record and the general configuration and, in automatic mode, from
 * ParameterList, then clicks Submit itself. Submit validates the form and the locally analysed
 * daily counts. For each range it checks the local store and the central server for a matching
 * request, moving the range end one second later until an unused range is found, then sends it and
 * saves accepted ones locally and centrally. Afterwards it may launch the monitor executable,
 * reset the inputs and reload the grid of pending requests.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Diagnostics;
using DevExpress.XtraPrinting;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography;
using AuditaNET.Classes;


namespace AuditaNET.Forms.Talvatec.SATWSProcess {
    public partial class xANC340013 :  LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm {
        /// <summary>
        /// Releases the designer's component container when disposing from code, then lets the base
        /// ribbon form dispose its own controls.
        /// </summary>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Atributes Properties Methods
        /// <summary>
        /// Read only when IsAuto is true, and then indexes 0 through 8 must all be present. 0 and 1
        /// are the dates, 2 is "0" for emitted or "1" for received, 3 and 4 are the overwrite and
        /// keep-files flags as "1"/other, 5 is a days-back count, 6 picks a single day or through
        /// yesterday, 7 is the request type and 8 is the hours per CFDI slice.
        /// </summary>
        public List<string> ParameterList { get; set; }
        /// <summary>
        /// When true, Load copies ParameterList into the controls and clicks Submit itself, no
        /// final summary box is shown, the monitor launch is always attempted and the form closes
        /// itself after Submit finishes.
        /// </summary>
        public bool IsAuto { get; set; }
        public bool dontOpenMonitor { get; set; }
        /// <summary>
        /// Used only in automatic mode as the CFDI slice length in hours, taken directly as the
        /// hour loop step. GUI mode derives the step as 24 divided by the combo value instead.
        /// </summary>
        public int NumParticiones { get; set; }
        /// <summary>
        /// 1 leaves only CFDI checked and 2 leaves only metadata checked. Any other value keeps
        /// both request types checked.
        /// </summary>
        public int TiposolicitudSat { get; set; }
        
        //States
        LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo CompanyInfo;
        LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL CompanyBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
        /// <summary>
        /// Read in Load, where a null value or an Id that is not positive aborts the form.
        /// IsRankValid reads its ForceAnalysis flag and LaunchVerifyForm reads MonitorAutomatico.
        /// </summary>
        CLS_GeneralConfig_Info GeneralConfigInfo;
        /// <summary>
        /// Created lazily by MessageToSplash and disposed and set back to null by CloseSplash, so
        /// each Submit pass can show a fresh wait form after the previous one was closed.
        /// </summary>
        DevExpress.XtraSplashScreen.SplashScreenManager splash;
        /// <summary>
        /// Counts the sends made during one Submit, including those not given code "5000". It
        /// decides whether the summary box and the monitor launch happen and is reset to 0 in
        /// Submit's finally block.
        /// </summary>
        int ExecMonitor = 0;

        #endregion

        #region Load

        public xANC340013() {
            InitializeComponent();
        }

        /// <summary>
        /// Fills the grid with the requests whose status is 1 or 15, as passed to
        /// GetEntityObjectByEstatus. RefreshDataSource makes the grid redraw even when the new list
        /// replaces an earlier one.
        /// </summary>
        private void LoadData() {
            CLS_Solicitud_BAL SolicitudBAL = new CLS_Solicitud_BAL();
            int[] arrEstatus = { 1, 15 };

            List<CLS_SolicitudInfo> List_Solicitudes = SolicitudBAL.GetEntityObjectByEstatus(arrEstatus);

            SolicitudGridControl.DataSource = List_Solicitudes;
            SolicitudGridControl.RefreshDataSource();
        }

        /// <summary>
        /// Each failing check overwrites ErrorDescription, so when several fail only the message of
        /// the last failing check in this order is shown. Returns true only when no check failed.
        /// </summary>
        private bool IsFormValid() {
            String ErrorDescription = String.Empty;

            if (String.IsNullOrEmpty(InicialDateEdit.EditValue?.ToString())) ErrorDescription = "Falta capturar la fecha inicial";
            if (String.IsNullOrEmpty(FinalDateEdit.EditValue?.ToString())) ErrorDescription = "Falta capturar la fecha final";
            // DateEdit.DateTime is compared directly, so an initial date equal to the final date
            // passes and only a later initial date fails.
            if (DateTime.Compare(InicialDateEdit.DateTime, FinalDateEdit.DateTime) > 0) ErrorDescription = "La fecha inicial debe ser menor a la final";

            // At least one of the two RFC boxes must hold the company RFC. The radio handler fills
            // exactly one of them, so choosing a type normally satisfies this check.
            if (EmisorTextEdit.Text != CompanyInfo.Rfc && ReceptorTextEdit.Text != CompanyInfo.Rfc)
                ErrorDescription = "Al menos un RFC especificado debe corresponder a la empresa";

            if (String.IsNullOrEmpty(EmisorTextEdit.Text) && String.IsNullOrEmpty(ReceptorTextEdit.Text))
                ErrorDescription = "Falta capturar el RFC de Emisor o RFC Receptor (al menos debe especificar uno)";

            if (TypeRadioGroup.SelectedIndex == -1) ErrorDescription = "Seleccione el tipo de comprobante";
             // At least one of the metadata and CFDI boxes must be checked, since Submit builds
             // requests only for the checked kinds.
             if(MetadatacheckEdit.Checked == false && CFDIcheckEdit.Checked == false )ErrorDescription = "Seleccione el tipo de Solicitud";

            if (!String.IsNullOrEmpty(ErrorDescription))
                System.Windows.Forms.MessageBox.Show(ErrorDescription, "Información", System.Windows.Forms.MessageBoxButtons.OK,
                    System.Windows.Forms.MessageBoxIcon.Asterisk);

            return String.IsNullOrEmpty(ErrorDescription);
        }

        /// <summary>
        /// Blocks a range unless every day in it has a locally analysed count for the chosen
        /// direction, asks to confirm days flagged as over 500, and rejects ranges whose counts add
        /// up to more than 200000. When ForceAnalysis is off it returns true without any of these
        /// checks.
        /// </summary>
        private bool IsRankValid() {
            //Si no tiene habilitado el análisis forzado mejor ni seguir validando
            if (!GeneralConfigInfo.ForceAnalysis) return true;

            //Si tiene habilitado el forzo de análisis habrá que validar los rangos
            CLS_SatCfdiDiario_BAL CfdiLocalBAL = new CLS_SatCfdiDiario_BAL();
            // One entry per calendar day of the range, used as the list of days that must each
            // have a local count.
            List<CLS_SatCfdiDiarioInfo> ListDiasComprendidos = CLS_SatCfdiDiario_BAL.GetDaysFromRank(InicialDateEdit.DateTime, FinalDateEdit.DateTime);
            List<CLS_SatCfdiDiarioInfo> ListCantidadesLocales = CfdiLocalBAL.GetEntityObjectByRank(InicialDateEdit.DateTime, FinalDateEdit.DateTime);
            
            string ErrorDescription = String.Empty;
            string WarnDescription = String.Empty;
            int totalGrandote = 0;

            //Validando si los comprobantes son emitidos o recibidos por la empresa
            bool IsInvoice = (CompanyInfo.Rfc == EmisorTextEdit.Text);

            foreach (var iDay in ListDiasComprendidos) {
                //Checando si hay registros faltantes
                var iNube = ListCantidadesLocales.Find(x =>
                                    (int) x.TipoComprobante == ((IsInvoice) ? 0 : 1) && 
                                    x.Fecha.ToString("yyyy-MM-dd") == iDay.Fecha.ToString("yyyy-MM-dd"));

                if (iNube != null) {
                    // The sum covers only matched days. With daily counts of 80000, 70000 and
                    // 60000 the total reaches 210000, which fails the 200000 limit below.
                    totalGrandote += iNube.Cantidad;

                    // A flagged day still counts toward the total but is also collected for the
                    // warning, comma-separated like the error list.
                    if (iNube.MasQuinientos) {
                        WarnDescription += (string.IsNullOrEmpty(WarnDescription))
                            ? iDay.Fecha.ToString("yyyy-MM-dd")
                            : $",{iDay.Fecha.ToString("yyyy-MM-dd")}";
                    }
                }
                else {
                    // Unmatched days are joined as "day1,day2,..." and any one of them blocks the
                    // request.
                    ErrorDescription += (string.IsNullOrEmpty(ErrorDescription))
                        ? iDay.Fecha.ToString("yyyy-MM-dd")
                        : $",{iDay.Fecha.ToString("yyyy-MM-dd")}";
                }
            }

            //Informando al usuario de los días que le hacen falta analizar o que si desea continuar de todas formas
            if (!String.IsNullOrEmpty(ErrorDescription)) {
                System.Windows.Forms.MessageBox.Show("No puede continuar.\nLos siguientes días no han sido analizados previamente: \n" + ErrorDescription + "\nSe requiere ejecutar el proceso de análisis.", 
                        "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                return false;
            } else {
                if (!string.IsNullOrEmpty(WarnDescription)) {
                    var StringAviso =
                        $"ADVERTENCIA.{Environment.NewLine}Fechas encontradas con más de 500 en un segundo: {WarnDescription} {Environment.NewLine}No se pudo determinar con exactidud de la cantidad de comprobantes. {Environment.NewLine}¿Realmente desea continuar?";

                    // Any answer other than Yes cancels, and the size limit below is checked only
                    // after a Yes.
                    if (System.Windows.Forms.MessageBox.Show(StringAviso, "Advertencia",System.Windows.Forms.MessageBoxButtons.YesNo, 
                            System.Windows.Forms.MessageBoxIcon.Warning) != DialogResult.Yes)
                        return false;
                }

                //Evitando que se seleccione una cantidad de comprobantes demasiado grande a la que podemos soportar
                if (totalGrandote > 200000) {
                    ErrorDescription = "No puede continuar.\nNo se puede realizar esta solicitud con este rango, porque regresará más de 200,000 comprobantes. \nIntente buscar por rangos menores.";
                    System.Windows.Forms.MessageBox.Show(ErrorDescription, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                }

                //Avisando al usuario y dejando que continue...
                return String.IsNullOrEmpty(ErrorDescription);
            }
        }
         
        /// <summary>
        /// Resets the dates to today and clears both RFC boxes and the type choice. Setting the
        /// index to -1 makes the radio handler change nothing, so both boxes stay empty. Check
        /// boxes keep their values.
        /// </summary>
        private void ClearControls() {
            InicialDateEdit.DateTime = DateTime.Today;
            FinalDateEdit.DateTime = DateTime.Today;
            EmisorTextEdit.Text = string.Empty;
            ReceptorTextEdit.Text = string.Empty;
            TypeRadioGroup.SelectedIndex = -1;
        }
        #endregion

        #region Other Functions
        /// <summary>
        /// Picks a monitor code, then starts AuditaNET.exe with the current user's quoted login and
        /// password, that code and two literal 1 arguments. It does this only when
        /// MonitorAutomatico is 0 and the user has permission.
        /// </summary>
        private void LaunchVerifyForm() {

            //Primero checando si se requiere el monitor de diario o el de todos
            string Monitor = "ANFB";
            // The default code "ANFB" becomes "ANFC" only when the monitor config file exists and
            // lists the current project code; int.Parse throws if that code is not numeric.
            if (System.IO.File.Exists(AuditaNET.Properties.Resources.MonitorConfigFileName)) {
                var ParametrosProyecto = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.MonitorSAT.MonitorSAT.LoadFromFile(AuditaNET.Properties.Resources.MonitorConfigFileName);
                if (ParametrosProyecto.Proyectos.Exists(x => x.IdProyecto == int.Parse(LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode)))
                    Monitor = "ANFC";

            }

            // With any other MonitorAutomatico value nothing is launched here.
            if (GeneralConfigInfo.MonitorAutomatico == 0) {
                //Checar los permisos del usuario para ejecutar el monitor

                //Primero recupera los permisos del usuario actual ANTES que de cierre este formulario
                LORVAVEX.EVRERA.Classes.CLS_PERMISOS Permisos = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL().GetUserPermissionsOverAuditaNet();

                //Si no tiene permisos en AuditaNET restringe el acceso antes de intentar lanzarlo via código
                if (Permisos == null)
                    return;

                // Entry 6 of the permission set must be true; a null set or a false entry returns
                // silently without launching.
                if (!Permisos[6])
                    return;

                Process p = new Process();
                p.StartInfo.FileName = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "AuditaNET.exe");
                var parametros = string.Format("\"{0}\" \"{1}\" {2} {3} {4}",
                LORVAVEX.EVRERA.GLOBAL.gUsuario.Login, LORVAVEX.EVRERA.GLOBAL.gUsuario.Password,
                Monitor,1,1);
                p.StartInfo.Arguments = parametros;
                p.StartInfo.WorkingDirectory = Environment.CurrentDirectory;
                p.Start();
                // Disposing the Process object releases its handle only; the started program keeps
                // running.
                p.Dispose();
                
            }

            
            
        }

        /// <summary>
        /// Creates the wait form on first use or after CloseSplash, shows it if hidden and replaces
        /// its caption and description, so it can be called repeatedly as a progress update.
        /// </summary>
        private void MessageToSplash(string _caption, string _description) {
            if (splash == null)
                splash = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(LORVAVEX.MINETRA.WinForms.WaitForm1),
                                false, false);

            if (!splash.IsSplashFormVisible)
                splash.ShowWaitForm();

            splash.SetWaitFormCaption(_caption);
            splash.SetWaitFormDescription(_description);

        }

        /// <summary>
        /// Safe to call when no wait form exists. Setting the field to null makes the next
        /// MessageToSplash create a new manager.
        /// </summary>
        private void CloseSplash() {
            if (splash != null) {
                if (splash.IsSplashFormVisible) splash.CloseWaitForm();
                splash.Dispose();
                splash = null;
            }
        }

        /// <summary>
        /// Asks the central server whether a request with the same dates, RFCs and type is already
        /// stored. On an Answer above 0 it fills the ref outputs with the server id, the SAT status
        /// and the SAT request id and returns true; otherwise the refs are left unchanged.
        /// </summary>
        private bool ExistRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo, ref int Id, ref string Estatus, ref string IdSolicitudSAT) {
            try {

                // Dates are sent as "yyyy-MM-dd H:mm:ss", so the one-second shifts made by
                // Submit's retry loop produce a different key on each attempt.
                Dictionary<string, string> SolicitudParameters = new Dictionary<string, string> {
                    {"InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd H:mm:ss") },
                    {"FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd H:mm:ss") },
                    {"RFCRequest", SATWSSolicitudInfo.RFCSolicitante },
                    {"RFCSender", SATWSSolicitudInfo.RFCEmisor },
                    {"RFCReceiver", SATWSSolicitudInfo.RFCReceptor },
                    {"RequestType", SATWSSolicitudInfo.TipoSolicitud } 
                };

                CLS_RequestService sat = new CLS_RequestService();
                System.Xml.Linq.XDocument RequestParameters = sat.CreateXML_Call("Solicitud", SolicitudParameters);
                System.Xml.Linq.XDocument ServiceRequest = sat.GetRequestSAT(RequestParameters);

                string Answer = sat.GetValueAttrib(ServiceRequest, "Response", "Answer", "Result", "Value");
                string Message = sat.GetValueAttrib(ServiceRequest, "Response", "Answer", "Result", "Message");
                string Comments = sat.GetValueAttrib(ServiceRequest, "Response", "Answer", "Result", "Comments");
                // A non-empty Comments attribute is treated as a server error and raised, which
                // ends Submit through its catch block.
                if (!String.IsNullOrEmpty(Comments)) throw new Exception(Comments);

                // Convert.ToInt32 returns 0 for a null Answer, which reads as not found;
                // non-numeric text throws.
                if (Convert.ToInt32(Answer) > 0) {
                    Id = Convert.ToInt32(Answer);
                    Estatus = sat.GetValueAttrib(ServiceRequest, "Response", "Entities", "Entity", "StatusSAT");
                    IdSolicitudSAT = sat.GetValueAttrib(ServiceRequest, "Response", "Entities", "Entity", "IdRequestSAT");
                    return true;
                }
                return false;
            } catch (Exception ex) {
                throw ex;
            }
        }

        /// <summary>
        /// Stores an accepted request on the central server with StatusSAT "Aceptada" and Id "0",
        /// and returns the server's Answer as an int. Every failure, including a non-empty
        /// Comments, becomes -1, which Submit treats like any result of 0 or less.
        /// </summary>
        private int SaveRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo) {
            try {

                Dictionary<string, string> SolicitudParameters = new Dictionary<string, string> {
                    {"InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd H:mm:ss") },
                    {"FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd H:mm:ss") },
                    {"RFCRequest", SATWSSolicitudInfo.RFCSolicitante },
                    {"RFCSender", SATWSSolicitudInfo.RFCEmisor },
                    {"RFCReceiver", SATWSSolicitudInfo.RFCReceptor },
                    {"RequestType", SATWSSolicitudInfo.TipoSolicitud },
                    {"IdRequestSAT", SATWSSolicitudInfo.IdSolicitud },
                    {"StatusSAT", "Aceptada" },
                    {"Id", "0" }
                };

                CLS_RequestService sat = new CLS_RequestService();
                System.Xml.Linq.XDocument RequestParameters = sat.CreateXML_Call("Solicitud", SolicitudParameters);
                System.Xml.Linq.XDocument ServiceRequest = sat.SaveRequestSAT(RequestParameters);

                string Answer = sat.GetValueAttrib(ServiceRequest, "Response", "Answer", "Result", "Value");
                string Message = sat.GetValueAttrib(ServiceRequest, "Response", "Answer", "Result", "Message");
                string Comments = sat.GetValueAttrib(ServiceRequest, "Response", "Answer", "Result", "Comments");
                if (!String.IsNullOrEmpty(Comments)) throw new Exception(Comments);

                return Convert.ToInt32(Answer);

            } catch (Exception) {
                return -1;
            }
        }
        #endregion

        #region Eventos

        /// <summary>
        /// Fills the day-count combo, defaults the dates to today, loads the company and the
        /// pending requests, then the general configuration and the auto-import defaults. In
        /// automatic mode it then applies ParameterList and clicks Submit. Any failure shows the
        /// message and closes the form.
        /// </summary>
        private void xANC340013_Load(object sender, EventArgs e) {
            try {
                FormNameBarStaticItem.Caption = this.Name;
             
                
                this.Cursor = Cursors.WaitCursor;

                //Opciones de días por Solicitud
                 Num_SolitudescomboBoxEdit.Properties.Items.Add(1);
                 Num_SolitudescomboBoxEdit.Properties.Items.Add(2);
                 Num_SolitudescomboBoxEdit.Properties.Items.Add(3);
                 Num_SolitudescomboBoxEdit.Properties.Items.Add(4);
                 Num_SolitudescomboBoxEdit.Properties.Items.Add(6);
                 Num_SolitudescomboBoxEdit.Properties.Items.Add(8);
                 Num_SolitudescomboBoxEdit.Properties.Items.Add(12);
                 Num_SolitudescomboBoxEdit.Properties.Items.Add(24);
                Num_SolitudescomboBoxEdit.Properties.Sorted = true;
                

                InicialDateEdit.DateTime = DateTime.Today;
                FinalDateEdit.DateTime = DateTime.Today;

                //Datos de la empresa
                CompanyInfo = CompanyBAL.GetCompaniaInfo();
                // The company RFC is needed by every later step, so a missing record stops the
                // form here.
                if (CompanyInfo == null) throw new Exception("Falta configurar los datos de la empresa");
                SolicitanteLabelControl.Text = $"{CompanyInfo.Rfc} - {CompanyInfo.RazonSocial}";

                //Cargando solicitudes existentes
                LoadData();

                //Configuración general
                CLS_GeneralConfig_BAL GeneralConfigBAL = new CLS_GeneralConfig_BAL();
                GeneralConfigInfo = GeneralConfigBAL.GetGeneralConfigInfo();
                bool IsValid = true;
                // A null configuration or one with an Id of 0 or less counts as not saved.
                if (GeneralConfigInfo == null) IsValid = false; else if (!(GeneralConfigInfo.Id > 0)) IsValid = false;
                if (!IsValid) throw new Exception("Falta guardar la configuración general");
              
                //Alta automática proveedores
                ClientescheckEdit.Checked = GeneralConfigInfo.AutoImmportClient;
                ProovedorescheckEdit.Checked = GeneralConfigInfo.AutoImmportSupplier;
                TrabajadorescheckEdit.Checked = GeneralConfigInfo.AutoImmportTrabajador;
                ProductoscheckEdit.Checked = GeneralConfigInfo.AutoImmportProduct;
                ProvProdcheckEdit.Checked = GeneralConfigInfo.AutoImportSupplierProduct;
                TrabProcheckEdit.Checked = GeneralConfigInfo.AutoImportTrabajadorProduct;

                //Visualizar registro
                VisualizarcheckEdit.Checked = GeneralConfigInfo.VisualizarInmediatamente;

                 
                //Check de Automatico
                if (IsAuto) {
                    // Convert.ToDateTime throws on text it cannot parse, which is caught below and
                    // closes the form.
                    InicialDateEdit.DateTime = Convert.ToDateTime(ParameterList[0]);
                    FinalDateEdit.DateTime = Convert.ToDateTime(ParameterList[1]);

                    if (ParameterList[2] == "0") {
                        EmisorTextEdit.Text = CompanyInfo.Rfc;
                        // Setting the index also raises the radio handler, which writes the same
                        // RFC and clears the other box.
                        TypeRadioGroup.SelectedIndex = 0;
                    } else if (ParameterList[2] == "1") {
                        ReceptorTextEdit.Text = CompanyInfo.Rfc;
                        TypeRadioGroup.SelectedIndex = 1;
                    }

                    //Overwrite y KeepFiles
                    SobrescribirCompcheckEdit.Checked = ParameterList[3] == "1" ? true : false;
                    MantenerXMLcheckEdit.Checked = ParameterList[4] == "1" ? true : false;

                    //El rango automático depende de otra variable
                    if (Convert.ToInt32(ParameterList[5]) > 0) {
                        InicialDateEdit.DateTime = DateTime.Today.AddDays(Convert.ToInt32(ParameterList[5]) * -1);

                        if (ParameterList[6] == "1")
                            FinalDateEdit.DateTime = InicialDateEdit.DateTime;
                        else if (ParameterList[6] == "0")
                            FinalDateEdit.DateTime = DateTime.Today.AddDays(-1);
                    }

                    TiposolicitudSat = Convert.ToInt32(ParameterList[7]);
                    NumParticiones = Convert.ToInt32(ParameterList[8]);

                    

                    // Both kinds start checked so that any TiposolicitudSat other than 1 or 2
                    // sends both.
                    CFDIcheckEdit.Checked = true;
                    MetadatacheckEdit.Checked = true;

                    if (TiposolicitudSat == 1) {
                        CFDIcheckEdit.Checked = true;
                        MetadatacheckEdit.Checked = false;
                    }
                    if (TiposolicitudSat == 2) {
                        CFDIcheckEdit.Checked = false;
                        MetadatacheckEdit.Checked = true;
                    }


                    //Cuando es automático clickeo el botón solito
                    SubmitBarButtonItem.PerformClick();
                }

            } catch (Exception ex) {
                System.Windows.Forms.MessageBox.Show($"xANC340013_Load: {ex.Message}", "Información",
                    System.Windows.Forms.MessageBoxButtons.OK,
                    System.Windows.Forms.MessageBoxIcon.Asterisk);
                Close();
            } finally {
                this.Cursor = Cursors.Default;
            }
        }

        #region Ribbon Events

        /// <summary>
        /// Validates, then sends metadata requests day by day and CFDI requests slice by slice for
        /// each checked kind. Accepted requests are saved locally and centrally. The finally block
        /// launches the monitor, resets the form and reloads the grid whether or not anything was
        /// sent.
        /// </summary>
        private void SubmitBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e) {
            try {
                LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora BitacoraBAL = new LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora();
                string RequestResponse = String.Empty;
                this.Cursor = Cursors.WaitCursor;

                MessageToSplash("Enviando solicitud", string.Empty);
                // bEnableEvents blocks re-entry while a run is in progress. IsRankValid runs only
                // after IsFormValid passes, so range messages appear only for a complete form.
                if (this.bEnableEvents && (IsFormValid() && IsRankValid())) {
                    bEnableEvents = false;

                    
                    //For para los días especificados
                    var rango = Enumerable.Range(0, 1 + FinalDateEdit.DateTime.Subtract(InicialDateEdit.DateTime).Days);
                    var dias = rango.Select(incremento => InicialDateEdit.DateTime.AddDays(incremento)).ToList();
                    
                   
                        if (MetadatacheckEdit.Checked) {

                            MessageToSplash("Enviando solicitud", "Validando datos ingresados");

                            foreach (var day in dias) {

                                MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                                DateTime InitialValid = Convert.ToDateTime(day.ToString());

                                //Repite recorriendo los segundos de la fecha final hasta que la solicitud se envíe
                                for (int incremento = 00; incremento >= 00; ) {

                                    CLS_Solicitud_BAL SolicitudBAL = new CLS_Solicitud_BAL();
                                    MessageToSplash("Enviando solicitud", $"{InitialValid}");

                                    CLS_SolicitudInfo SATWSSolicitudInfo = new CLS_SolicitudInfo {
                                        FechaSolicitud = DateTime.Now,
                                        FechaInicial = InitialValid.Date,
                                        FechaFinal = (InitialValid.Date.AddDays(1)).AddSeconds(-1 + incremento),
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
                                        VerReporte = VisualizarcheckEdit.Checked
                                    };
                                    CLS_SatCfdiDiario_BAL CfdiLocalBAL = new CLS_SatCfdiDiario_BAL();
                                    List<CLS_SatCfdiDiarioInfo> ListCantidadesLocales = CfdiLocalBAL.GetEntityObjectByRankStatus(SATWSSolicitudInfo.FechaInicial, SATWSSolicitudInfo.FechaFinal, TypeRadioGroup.SelectedIndex);

                                    MessageToSplash("Enviando solicitud", "Verificando su existencia");
                                    int Id_Solicitud = 0;
                                    string Estatus = string.Empty, IdSolicitudSAT = string.Empty;

                                    bool Proceed = true;


                                    // A local match skips the server lookup; only a request
                                    // unknown locally is checked against the central server.
                                    Id_Solicitud = SolicitudBAL.SolicitudExist(SATWSSolicitudInfo);
                                    if (Id_Solicitud == 0) 
                                        Proceed = !ExistRequestOnServer(SATWSSolicitudInfo, ref Id_Solicitud, ref Estatus, ref IdSolicitudSAT);
                                    else {
                                        Proceed = false;
                                        CLS_SolicitudInfo current = SolicitudBAL.GetEntityObject(Id_Solicitud);
                                        IdSolicitudSAT = current.IdSolicitud;
                                        Estatus = CLS_Solicitud_BAL.GetEstatusEquivalent(current.EstatusAuditaNET);
                                    }


                                    // A match on either side moves on to the next one-second shift
                                    // of the same day instead of sending a duplicate range.
                                    if (!Proceed) {
                                        incremento++;
                                        continue;
                                    } else {

                                        MessageToSplash("Enviando solicitud", "Esperando respuesta del SAT");
                                        // The call may update SATWSSolicitudInfo through the ref,
                                        // and its CodEstatus and IdSolicitud are read below.
                                        var re = CLS_SATWSProcess.SendRequestWSSAT(ref SATWSSolicitudInfo, AuditaNET.Requester.TipoDescargaMasivaTerceros.Metadata);
                                        // A non-empty result from the send means it failed, and
                                        // the submit ends with that error.
                                        if (!String.IsNullOrEmpty(re)) {
                                            throw new Exception(re);
                                        }

                                        string myAnswer = "Proceso Finalizado";
                                        bool CanCloseSplashScreen = true;
                                        // Only code "5000" marks the request Aceptada and stores
                                        // it locally, in the log, in the daily counts and on the
                                        // server. Other codes are only logged, and the loop still
                                        // moves on to the next day.
                                        if (SATWSSolicitudInfo.CodEstatus == "5000") {
                                           
                                           SATWSSolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.Aceptada;
                                            MessageToSplash("Enviando solicitud", "Guardando solicitud localmente");
                                            // The local id returned by Save is stored on the
                                            // object before it is passed to the daily counts and
                                            // the server save.
                                            SATWSSolicitudInfo.Id = SolicitudBAL.Save(SATWSSolicitudInfo);

                                            BitacoraBAL.PushBitacora(LORVAVEX.EVRERA.GLOBAL.gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Normal,
                                                $"La solicitud {SATWSSolicitudInfo.IdSolicitud} de Tipo {SATWSSolicitudInfo.TipoSolicitud} tiene el Estatus {SATWSSolicitudInfo.EstatusAuditaNET}");
                                            
                                            CLS_SatCfdiDiario_BAL SatCfdiDiarioBAL = new CLS_SatCfdiDiario_BAL();
                                            SatCfdiDiarioBAL.ActualizarPorSolicitud(SATWSSolicitudInfo);

                                        MessageToSplash("Enviando solicitud", "Guardando solicitud centralizadamente");
                                        int IdSolicitudServer = SaveRequestOnServer(SATWSSolicitudInfo);
                                            // A failed central save is only appended to the
                                            // summary and logged; the local record is kept and the
                                            // run continues.
                                            if (IdSolicitudServer <= 0) {
                                                CanCloseSplashScreen = false;
                                                myAnswer += $"La información de la solicitud no se pudo guardar en el Servidor. Contacte soporte técnico para más información.{Environment.NewLine}";
                                                BitacoraBAL.PushBitacora(LORVAVEX.EVRERA.GLOBAL.gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Normal,     myAnswer);
                                            }

                                        } else {
                                            CanCloseSplashScreen = false;
                                            myAnswer += $"Al no ser una solicitud aceptada, no se guardará el registro, ni continuará el proceso. Contacte soporte técnico para más información.{Environment.NewLine}";
                                            BitacoraBAL.PushBitacora(LORVAVEX.EVRERA.GLOBAL.gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Normal, myAnswer);
                                        }

                                        // Closing here and reopening in the next MessageToSplash
                                        // gives each send its own wait form.
                                        CloseSplash();
                                        RequestResponse = myAnswer;
                                        ExecMonitor++;
                                        // -1 fails the loop condition, ending retries for this
                                        // day.
                                        incremento = -1;
                                    }
                                }
                            }

                        }


                        if (CFDIcheckEdit.Checked) {

                        MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                        foreach (var day in dias) {
                            int ParticionPor;
                            // Automatic runs take the slice length in hours from NumParticiones.
                            // GUI runs divide 24 by the chosen count, so a count of 6 gives 4-hour
                            // slices.
                            if (IsAuto) {
                                ParticionPor = NumParticiones;
                            }
                            else {//Si es por GUI se cálcula con lo que diga en la lista
                                ParticionPor = 24/Convert.ToInt32(Num_SolitudescomboBoxEdit.Text);  
                            }
                            //Este numero me dice que en vez de empezar a las 00 vaya sumando el num de solic Particionadas
                            int AddAlDia = 0;


                            MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                            DateTime InitialValid = Convert.ToDateTime(day.ToString());




                            // With 4-hour slices Hora takes 0, 4, 8, 12, 16 and 20, giving six
                            // requests: 00:00:00 to 03:59:59, then 04:00:00 to 07:59:59, and so on
                            // up to 20:00:00 to 23:59:59.
                            for (int Hora = 00; Hora <= 23; Hora += ParticionPor)
                            {
                                
                                MessageToSplash("Enviando solicitud", "Validando datos ingresados");

                                // As in the metadata loop, each existing match moves only the
                                // slice end one second later, and a send ends the loop.
                                for (int incremento = 00; incremento >= 00; ) {
                                    CLS_Solicitud_BAL SolicitudBAL = new CLS_Solicitud_BAL();
                                    MessageToSplash("Enviando solicitud", $"{InitialValid}");

                                    CLS_SolicitudInfo SATWSSolicitudInfo = new CLS_SolicitudInfo {
                                        FechaSolicitud = DateTime.Now,
                                        FechaInicial = InitialValid.Date.AddHours(AddAlDia),
                                        FechaFinal = (InitialValid.Date.AddHours(ParticionPor+AddAlDia)).AddSeconds(-1 + incremento),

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
                                        VerReporte = VisualizarcheckEdit.Checked
                                    };
                                    // Advanced right after the slice is built so the next Hora
                                    // pass starts where this slice ended.
                                    AddAlDia += ParticionPor;
                                    CLS_SatCfdiDiario_BAL CfdiLocalBAL = new CLS_SatCfdiDiario_BAL();
                                    List<CLS_SatCfdiDiarioInfo> ListCantidadesLocales = CfdiLocalBAL.GetEntityObjectByRankStatus(SATWSSolicitudInfo.FechaInicial, SATWSSolicitudInfo.FechaFinal, TypeRadioGroup.SelectedIndex);

                                    MessageToSplash("Enviando solicitud", "Verificando su existencia");
                                    int Id_Solicitud = 0;
                                    string Estatus = string.Empty, IdSolicitudSAT = string.Empty;
                                    bool Proceed = true;

                                    

                                    Id_Solicitud = SolicitudBAL.SolicitudExist(SATWSSolicitudInfo);
                                    if (Id_Solicitud == 0)
                                        Proceed = !ExistRequestOnServer(SATWSSolicitudInfo, ref Id_Solicitud, ref Estatus, ref IdSolicitudSAT);
                                    else {
                                        Proceed = false;
                                        CLS_SolicitudInfo current = SolicitudBAL.GetEntityObject(Id_Solicitud);
                                        IdSolicitudSAT = current.IdSolicitud;
                                        Estatus = CLS_Solicitud_BAL.GetEstatusEquivalent(current.EstatusAuditaNET);
                                    }


                                    if (!Proceed) {
                                        incremento++;
                                        // Undoes the advance above so the retry rebuilds the same
                                        // slice start with the end one second later.
                                        if (AddAlDia > 0)
                                            AddAlDia -= ParticionPor;
                                        continue;
                                    } else {

                                        MessageToSplash("Enviando solicitud", "Esperando respuesta del SAT");
                                        var re = CLS_SATWSProcess.SendRequestWSSAT(ref SATWSSolicitudInfo, AuditaNET.Requester.TipoDescargaMasivaTerceros.CFDI);
                                        if (!String.IsNullOrEmpty(re)) {
                                            // A failed send ends the submit with that error.
                                            throw new Exception(re);
                                        }

                                        string myAnswer = "Proceso Finalizado";
                                        bool CanCloseSplashScreen = true;
                                        if (SATWSSolicitudInfo.CodEstatus == "5000") {
                                        
                                            SATWSSolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.Aceptada;
                                            MessageToSplash("Enviando solicitud", "Guardando solicitud localmente");
                                            SATWSSolicitudInfo.Id = SolicitudBAL.Save(SATWSSolicitudInfo);

                                            BitacoraBAL.PushBitacora(LORVAVEX.EVRERA.GLOBAL.gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Normal,
                                                $"La solicitud {SATWSSolicitudInfo.IdSolicitud} de Tipo {SATWSSolicitudInfo.TipoSolicitud} tiene el Estatus {SATWSSolicitudInfo.EstatusAuditaNET}");

                                            CLS_SatCfdiDiario_BAL SatCfdiDiarioBAL = new CLS_SatCfdiDiario_BAL();
                                            SatCfdiDiarioBAL.ActualizarPorSolicitud(SATWSSolicitudInfo);

                                            MessageToSplash("Enviando solicitud", "Guardando solicitud centralizadamente");
                                            int IdSolicitudServer = SaveRequestOnServer(SATWSSolicitudInfo);
                                            if (IdSolicitudServer <= 0) {
                                                CanCloseSplashScreen = false;
                                                myAnswer += $"La información de la solicitud no se pudo guardar en el Servidor. Contacte soporte técnico para más información.{Environment.NewLine}";
                                                BitacoraBAL.PushBitacora(LORVAVEX.EVRERA.GLOBAL.gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Normal, myAnswer);
                                            }
                                        } else {
                                            CanCloseSplashScreen = false;
                                            myAnswer += $"Al no ser una solicitud aceptada, no se guardará el registro, ni continuará el proceso. Contacte soporte técnico para más información.{Environment.NewLine}";
                                            BitacoraBAL.PushBitacora(LORVAVEX.EVRERA.GLOBAL.gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Normal, myAnswer);
                                        }

                                        CloseSplash();
                                        RequestResponse = myAnswer;
                                        ExecMonitor++;
                                        incremento = -1;
                                        // Keeps the re-entry guard off until the finally block
                                        // turns it back on.
                                        this.bEnableEvents = false;
                                    }
                                }
                                //Si tiene por rango de 1 entonces se suma un día más
                                if (Num_SolitudescomboBoxEdit.Text == "1") {
                                    ++Hora;
                                }
                            }
                        }
                    }
                    // RequestResponse holds only the last send's summary, so the box shows that
                    // one result.
                    if (!IsAuto && ExecMonitor != 0)
                        System.Windows.Forms.MessageBox.Show(RequestResponse, "Información", System.Windows.Forms.MessageBoxButtons.OK,
                                System.Windows.Forms.MessageBoxIcon.Asterisk);

                }

            } catch (Exception ex) {
                CloseSplash();
                System.Windows.Forms.MessageBox.Show($"SubmitBarButtonItem_ItemClick: {ex.Message}", "Información",
                    System.Windows.Forms.MessageBoxButtons.OK,
                    System.Windows.Forms.MessageBoxIcon.Asterisk);
            } finally {
                // Automatic runs always attempt the launch, even when validation stopped the run
                // and nothing was sent.
                if (ExecMonitor != 0 || IsAuto) {
                    LaunchVerifyForm();
                }
                
                ExecMonitor = 0;
                // Resetting here clears the entered range and RFCs after every attempt, including
                // failed validation.
                ClearControls();
                LoadData();
                this.Cursor = Cursors.Default;
                this.bEnableEvents = true;
                CloseSplash();
                if (IsAuto) Close();
            }
        }

        /// <summary>
        /// Reloads only the pending-request grid; the form's inputs are left as they are.
        /// </summary>
        private void ActualizarbarButtonItem1_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e) {
            try {
                LoadData();
            } catch (Exception ex) {
                System.Windows.Forms.MessageBox.Show($"ActualizarbarButtonItem1_ItemClick: {ex.Message}");
            }
        }

        #endregion

        #region Control Events

        /// <summary>
        /// The RFC boxes are read-only, so this handler is how they get filled: Emitidos puts the
        /// company RFC in the emitter box and Recibidos in the receiver box, clearing the other.
        /// Index -1 leaves both unchanged.
        /// </summary>
        private void TypeRadioGroup_SelectedIndexChanged(object sender, EventArgs e) {
            DevExpress.XtraEditors.RadioGroup curr = sender as DevExpress.XtraEditors.RadioGroup;
            if (curr.SelectedIndex == 0) {
                EmisorTextEdit.Text = CompanyInfo.Rfc;
                ReceptorTextEdit.Text = string.Empty;
            } else if (curr.SelectedIndex == 1) {
                EmisorTextEdit.Text = string.Empty;
                ReceptorTextEdit.Text = CompanyInfo.Rfc;
            }
        }

        //Abrir reporte de solicitudes Emitidas
        private void ConsultadasEbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e) {
            // Opens the report form modally with Tipo 0 while bEnableEvents is off, so the form's
            // other guarded handlers do nothing until it closes.
            try {
                if (this.bEnableEvents) {
                    this.bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;
                    var f = new AuditaNET.Forms.SATWSProcess.xANC440010() {
                        Tipo = 0
                    };
                    f.Text += " [Emitidos]";
                    f.ShowDialog();
                }
            } catch (Exception ex) {
                System.Windows.Forms.MessageBox.Show($"ConsultadasbarButtonItem_ItemClick: {ex.Message}");
            } finally {
                // The flag is set back to true even when it was already false on entry and the
                // dialog was skipped.
                this.bEnableEvents = true;
                this.Cursor = Cursors.Default;
            }
        }

        //Abrir reporte de solicitudes Existentes Enriquecidas con Data Local
        private void CantidadesbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e) {
            // Opens the report form modally under the same re-entry guard as the other report
            // buttons.
            try {
                if (this.bEnableEvents) {
                    this.bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;
                    var f = new AuditaNET.Forms.SATWSProcess.xANC420010();
                    f.ShowDialog();
                }
                
            } catch (Exception ex) {
                System.Windows.Forms.MessageBox.Show($"CantidadesbarButtonItem_ItemClick: {ex.Message}");
            } finally {
                this.bEnableEvents = true;
                this.Cursor = Cursors.Default;
            }
        }

        //Abrir reporte de solicitudes Recibidas
        private void ConsultadasRbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e) {
            // Same flow as the emitted report, with Tipo 1 and a "[Recibidos]" title suffix.
            try {
                if (this.bEnableEvents) {
                    this.bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;
                    var f = new AuditaNET.Forms.SATWSProcess.xANC440010() {
                        Tipo = 1
                    };
                    f.Text += " [Recibidos]";
                    f.ShowDialog();
                }
            } catch (Exception ex) {
                System.Windows.Forms.MessageBox.Show($"ConsultadasRbarButtonItem_ItemClick: {ex.Message}");
            } finally {
                this.bEnableEvents = true;
                this.Cursor = Cursors.Default;
            }
        }


        #endregion

        #endregion
    }
}
