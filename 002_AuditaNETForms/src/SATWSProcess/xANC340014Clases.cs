/*
 * Builds download requests to the SAT web service for a date range, as metadata, CFDI or both, and
 * records each accepted request locally and on a central server. Load reads the company and
 * general configuration and fills the option checkboxes from it. In automatic mode it also fills
 * the fields from ParameterList and clicks Submit itself. Submit validates the form and, when
 * ForceAnalysis is on, the stored daily counts. It then sends one metadata request per day and
 * CFDI requests per minute partition of each day. When a range already exists locally or on the
 * server, the code lengthens its end by one second at a time until it finds an unused range.
 * bEnableEvents blocks re-entry, ExecMonitor counts the requests sent so the verification monitor
 * can be launched afterwards, and one lazily created splash manager shows progress.
 */
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.MonitorSAT;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.Classes;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace AuditaNET.Forms.SATWSProcess
{
    public partial class xANC340014 : eBookGeneralRibbonForm
    {
        #region [ VARIABLES ]
        /// <summary>
        /// Used only in Load to fetch the company record into CompanyInfo.
        /// </summary>
        CLS_CompaniaBAL CompanyBAL = new CLS_CompaniaBAL();
        /// <summary>
        /// Read only when IsAuto is set, and then it needs at least seven entries: [0] start date,
        /// [1] end date, [2] "0" for emitted or "1" for received, [3] and [4] "1" to check
        /// overwrite and keep XML. [5] is a count of days back, which replaces both dates when
        /// above zero. [6] is "1" for a one-day range or "0" to end yesterday.
        /// </summary>
        public List<String> ParameterList { get; set; }
        /// <summary>
        /// When true, Load fills the form and submits by itself, the final success dialog is not
        /// shown, the monitor is always launched and Submit's finally block closes the form.
        /// </summary>
        public bool IsAuto { get; set; }
        public bool dontOpenMonitor { get; set; }
        /// <summary>
        /// Counts the requests actually sent to SAT during one Submit, whether or not they were
        /// accepted. A nonzero count shows the last message and launches the monitor, and the
        /// finally block resets it to 0.
        /// </summary>
        int ExecMonitor = 0;
        #endregion

        public xANC340014()
        {
            InitializeComponent();
        }

        #region [ METHODS ]

        /// <summary>
        /// Fills the grid from the local store with the requests whose status is in the list below.
        /// Called on load, by the refresh button and after every Submit.
        /// </summary>
        private void LoadData()
        {
            CLS_Solicitud_BAL _solicitud_bal = new CLS_Solicitud_BAL();
            Int32[] _estatusList = { (Int32)SolicitudSAT.Status.Aceptada, (Int32)SolicitudSAT.Status.Aceptada };
            List<CLS_SolicitudInfo> _lstSolicitud = _solicitud_bal.GetEntityObjectByEstatus(_estatusList);
            SolicitudGridControl.DataSource = _lstSolicitud;
            SolicitudGridControl.RefreshDataSource();
        }

        /// <summary>
        /// Every check runs and each failure overwrites msg, so only the last failing check in code
        /// order is reported. For example, with no dates and no request type checked, the user only
        /// sees "Seleccione el tipo de Solicitud". Returns true only if msg stayed empty.
        /// </summary>
        private bool IsFormValid()
        {
            String msg = String.Empty;

            if (String.IsNullOrEmpty(Convert.ToString(InicialDateEdit.EditValue)))
                msg = "Falta capturar la fecha inicial";

            if (String.IsNullOrEmpty(Convert.ToString(FinalDateEdit.EditValue)))
                msg = "Falta capturar la fecha final";

            // Compare is above zero only when the start is later than the end, so equal dates pass
            // as a one-day range.
            if (DateTime.Compare(InicialDateEdit.DateTime, FinalDateEdit.DateTime) > 0)
                msg = "La fecha inicial debe ser menor a la final";

            // The company RFC must be in the emitter or receiver box. When both boxes are empty,
            // the check below overwrites this message.
            if (EmisorTextEdit.Text != CompanyInfo.Rfc && ReceptorTextEdit.Text != CompanyInfo.Rfc)
                msg = "Al menos un RFC especificado debe corresponder a la empresa";

            if (String.IsNullOrEmpty(EmisorTextEdit.Text) && String.IsNullOrEmpty(ReceptorTextEdit.Text))
                msg = "Falta capturar el RFC de Emisor o RFC Receptor (al menos debe especificar uno)";

            // -1 is the state ClearControls leaves behind, so the type must be chosen again after
            // each Submit.
            if (TypeRadioGroup.SelectedIndex == -1)
                msg = "Seleccione el tipo de comprobante";

            if (!MetadatacheckEdit.Checked && !CFDIcheckEdit.Checked)
                msg = "Seleccione el tipo de Solicitud";

            if (!String.IsNullOrEmpty(msg))
                MessageBox.Show(msg, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);

            return String.IsNullOrEmpty(msg);
        }

        /// <summary>
        /// Validar que el rango de fechas no sobrepase los 200,000 comprobantes
        /// </summary>
        /// <returns></returns>
        private bool IsRankValid()
        {
            // With ForceAnalysis off, no per-day analysis or 200,000 limit is enforced.
            if (!GeneralConfigInfo.ForceAnalysis)
                return true;

            CLS_SatCfdiDiario_BAL _satCfdiDiario_bal = new CLS_SatCfdiDiario_BAL();
            // lstDays holds one entry per calendar day of the range. lstPreviouslyAnalized holds
            // the daily counts already stored for that range.
            List<CLS_SatCfdiDiarioInfo> lstDays = CLS_SatCfdiDiario_BAL.GetDaysFromRank(InicialDateEdit.DateTime, FinalDateEdit.DateTime);
            List<CLS_SatCfdiDiarioInfo> lstPreviouslyAnalized = _satCfdiDiario_bal.GetEntityObjectByRank(InicialDateEdit.DateTime, FinalDateEdit.DateTime);

            String day = String.Empty;
            String invalidDay = String.Empty;
            int totalComprobantes = 0;
            // When the company is the emitter, the lookup below matches TipoComprobante 0,
            // otherwise 1.
            bool IsInvoice = (CompanyInfo.Rfc == EmisorTextEdit.Text);

            foreach (CLS_SatCfdiDiarioInfo iDay in lstDays)
            {
                // Days are matched by their "yyyy-MM-dd" text, so the time of day on either side
                // is ignored.
                CLS_SatCfdiDiarioInfo _previouslyDay = lstPreviouslyAnalized.Find(x =>
                        (Int32)x.TipoComprobante == (IsInvoice ? 0 : 1) &&
                        x.Fecha.ToString("yyyy-MM-dd") == iDay.Fecha.ToString("yyyy-MM-dd"));

                if (_previouslyDay != null)
                {
                    // Analyzed days add their Cantidad to the total. A day flagged MasQuinientos
                    // is also listed in invalidDay, because its count cannot be trusted.
                    totalComprobantes += _previouslyDay.Cantidad;
                    if (_previouslyDay.MasQuinientos)
                    {
                        invalidDay += String.IsNullOrEmpty(invalidDay) ?
                                  iDay.Fecha.ToString("yyyy-MM-dd") : String.Format(",{0}", iDay.Fecha.ToString("yyyy-MM-dd"));
                    }
                }
                else
                {
                    // Unanalyzed days build a comma-separated list, for example three missing days
                    // give "d1,d2,d3". Any entry blocks the request below.
                    day += String.IsNullOrEmpty(day) ?
                              iDay.Fecha.ToString("yyyy-MM-dd") : String.Format(",{0}", iDay.Fecha.ToString("yyyy-MM-dd"));
                }
            }

            // A single day without a stored analysis is enough to refuse the whole range.
            if (!String.IsNullOrEmpty(day))
            {
                MessageBox.Show("No puede continuar." + 
                                        "\nLos siguientes días no han sido analizados previamente: " +
                                        "\n" + day +
                                        "\nSe requiere ejecutar el proceso de análisis.", "Información",
                                        MessageBoxButtons.OK, MessageBoxIcon.Information);
                return false;
            }

            if (!String.IsNullOrEmpty(invalidDay))
            {
                String msg = String.Format(
                    "ADVERTENCIA.{1}Fechas encontradas con más de 500 en un segundo: {0} {1}" +
                    "No se pudo determinar con exactidud de la cantidad de comprobantes. {1}" +
                    "¿Realmente desea continuar?", invalidDay, Environment.NewLine);
                // Only an explicit Yes lets flagged days continue, and No or closing the dialog
                // returns false.
                if (MessageBox.Show(msg, "Advertencia", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) != DialogResult.Yes)
                    return false;
            }

            // The limit is strict: a total of exactly 200,000 passes and 200,001 is refused.
            if (totalComprobantes > 200000)
            {
                // The message is stored in day so that the final return below yields false.
                day = "No puede continuar." +
                      "\nNo se puede realizar esta solicitud con este rango, porque regresará más de 200,000 comprobantes. " +
                      "\nIntente buscar por rangos menores.";
                MessageBox.Show(day, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }


            // True only when no day was missing and the total stayed within the limit.
            return String.IsNullOrEmpty(day);
        }

        /// <summary>
        /// Resets the dates to today, empties both RFC boxes and clears the type selection. The
        /// import, request-type and partition controls keep their values.
        /// </summary>
        void ClearControls()
        {
            InicialDateEdit.DateTime = DateTime.Today;
            FinalDateEdit.DateTime = DateTime.Today;
            EmisorTextEdit.Text = String.Empty;
            ReceptorTextEdit.Text = String.Empty;
            TypeRadioGroup.SelectedIndex = -1;
        }

        /// <summary>
        /// Abre el monitor de verificación de solicitudes si el usuario tiene permiso
        /// </summary>
        void LaunchVerifyForm()
        {
            // Default project key, replaced when the monitor config file lists the current
            // project.
            String projectKey = "ANFB";
            if (System.IO.File.Exists(AuditaNET.Properties.Resources.MonitorConfigFileName))
            {
                MonitorSAT monitorSAT = MonitorSAT.LoadFromFile(AuditaNET.Properties.Resources.MonitorConfigFileName);
                // int.Parse throws FormatException if ProjectCode is not numeric, and that
                // exception leaves this method.
                if (monitorSAT.Proyectos.Exists(x => x.IdProyecto == int.Parse(LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode)))
                    projectKey = "ANFC";
            }

            // Nothing is launched unless the general configuration sets the monitor to automatic.
            if (GeneralConfigInfo.MonitorAutomatico == CLS_GeneralConfig_Info.TipoMonitor.Automatico)
            {
                CLS_PERMISOS permisos = new CLS_PermissionBAL().GetUserPermissionsOverAuditaNet();
                // A null permission set ends quietly without launching anything.
                if (permisos == null)
                    return;

                // Entry 6 of the permission set decides whether the monitor may start.
                if (permisos[6])
                {
                    System.Diagnostics.Process monitorProcess = new System.Diagnostics.Process();
                    monitorProcess.StartInfo.FileName = System.IO.Path.Combine(Application.StartupPath, "AuditaNET.exe");
                    // Builds five space-separated arguments: the current user's quoted login and
                    // password, the project key and two literal 1s. Quoting keeps values with
                    // spaces or quotes as single arguments.
                    monitorProcess.StartInfo.Arguments = String.Format("{0} {1} {2} {3} {4}",
                        QuoteArgument(LORVAVEX.EVRERA.GLOBAL.gUsuario.Login), QuoteArgument(LORVAVEX.EVRERA.GLOBAL.gUsuario.Password), projectKey, 1, 1);
                    monitorProcess.StartInfo.UseShellExecute = false;
                    monitorProcess.StartInfo.WorkingDirectory = Environment.CurrentDirectory;
                    monitorProcess.Start();
                    // Dispose only releases the Process handle here, and the started program keeps
                    // running.
                    monitorProcess.Dispose();
                }
            }
        }

        /// <summary>
        /// Encierra un argumento entre comillas para la línea de comandos
        /// </summary>
        static String QuoteArgument(String value)
        {
            // A null value becomes an empty argument, "" on the command line.
            value = value ?? String.Empty;
            // Doubles any backslashes before a quote and then escapes the quote itself, following
            // Windows command-line parsing. For example a"b becomes a\"b, and a\"b becomes a\\\"b.
            value = System.Text.RegularExpressions.Regex.Replace(value, @"(\\*)""", @"$1$1\""");
            // Trailing backslashes are doubled so they do not escape the closing quote, for
            // example C:\dir\ becomes "C:\dir\\".
            value = System.Text.RegularExpressions.Regex.Replace(value, @"(\\+)$", @"$1$1");
            return "\"" + value + "\"";
        }
        #endregion

        #region [ EVENTS ] 

        private void xANC340014_Load(Object sender, EventArgs e)
        {
            try
            {
                // Shows the form's Name in the status bar item.
                FormNameBarStaticItem.Caption = Name;
                this.Cursor = Cursors.WaitCursor;

                InicialDateEdit.DateTime = DateTime.Today;
                FinalDateEdit.DateTime = DateTime.Today;

                // Load cannot continue without a company record, because validation, the radio
                // group and every request read CompanyInfo.
                CompanyInfo = CompanyBAL.GetCompaniaInfo();
                if (CompanyInfo == null)
                    throw new Exception("Falta configurar los datos de la empresa");

                SolicitanteLabelControl.Text = String.Format("{0} - {1}", CompanyInfo.Rfc, CompanyInfo.RazonSocial);

                // The grid is loaded before the configuration, so a missing configuration still
                // shows the list briefly before closing.
                LoadData();
                CLS_GeneralConfig_BAL _generalConfig_bal = new CLS_GeneralConfig_BAL();
                // Later code reads ForceAnalysis, MonitorAutomatico and the import defaults from
                // this object, so it must exist with an Id above 0.
                GeneralConfigInfo = _generalConfig_bal.GetGeneralConfigInfo();


                var isOk = true;
                if (GeneralConfigInfo == null)
                    isOk = false;
                else if (!(GeneralConfigInfo.Id > 0))
                    isOk = false;

                if (!isOk)
                    throw new Exception("Falta guardar la configuración general");

                // The import checkboxes start from the saved configuration and are copied into
                // every request built in Submit.
                ClientescheckEdit.Checked = GeneralConfigInfo.AutoImmportClient;
                ProovedorescheckEdit.Checked = GeneralConfigInfo.AutoImmportSupplier;
                TrabajadorescheckEdit.Checked = GeneralConfigInfo.AutoImmportTrabajador;
                ProductoscheckEdit.Checked = GeneralConfigInfo.AutoImmportProduct;
                ProvProdcheckEdit.Checked = GeneralConfigInfo.AutoImportSupplierProduct;
                TrabProcheckEdit.Checked = GeneralConfigInfo.AutoImportTrabajadorProduct;

                VisualizarcheckEdit.Checked = GeneralConfigInfo.VisualizarInmediatamente;

                if (IsAuto)
                {
                    // Convert.ToDateTime parses with the current culture, so the dates must be in
                    // a format it accepts.
                    InicialDateEdit.DateTime = Convert.ToDateTime( ParameterList[0]);
                    FinalDateEdit.DateTime = Convert.ToDateTime(ParameterList[1]);

                    ///Tipo de Comprobante
                    if(ParameterList[2] == "0")
                    {        
                        EmisorTextEdit.Text = CompanyInfo.Rfc;
                        TypeRadioGroup.SelectedIndex = 0;
                    }
                    else if(ParameterList[2] == "1")
                    {
                        ReceptorTextEdit.Text = CompanyInfo.Rfc;
                        TypeRadioGroup.SelectedIndex = 1;
                    }

                    SobrescribirCompcheckEdit.Checked = ParameterList[3] == "1" ? true : false;
                    MantenerXMLcheckEdit.Checked = ParameterList[4] == "1" ? true : false;


                    // With [5] = "3", the start becomes today minus 3 days. [6] = "1" makes the
                    // end that same day, and [6] = "0" ends yesterday, giving three days. Any
                    // other [6] keeps the end from [1].
                    if (Convert.ToInt32(ParameterList[5]) > 0)
                    {
                        // Días Atrás
                        InicialDateEdit.DateTime = DateTime.Today.AddDays(Convert.ToInt32(ParameterList[5]) * -1);

                        //Entregar Hasta                
                        if (ParameterList[6] == "1")
                            FinalDateEdit.DateTime = InicialDateEdit.DateTime;
                        else if (ParameterList[6] == "0")
                            FinalDateEdit.DateTime = DateTime.Today.AddDays(-1);
                    }

                    // Automatic runs always request both metadata and CFDI.
                    CFDIcheckEdit.Checked = true;
                    MetadatacheckEdit.Checked = true;

                    // Runs Submit synchronously inside Load, and Submit's finally block closes the
                    // form because IsAuto is set.
                    SubmitBarButtonItem.PerformClick();
                }
            }
            catch (Exception ex)
            {
                // Any failure during load, including missing company or configuration, shows the
                // method name and message and closes the form.
                MessageBox.Show("xANC340014_Load: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                this.Close();
            }
            finally
            {
                this.Cursor = Cursors.Default;
            }
        }

        private void SubmitBarButtonItem_ItemClick(Object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                CLS_Bitacora _bitacoraBAL = new CLS_Bitacora();
                String msg = String.Empty;

                Cursor = Cursors.WaitCursor;

                // The splash is shown before validation and is closed again in the finally block
                // if validation fails.
                MessageToSplash("Enviando solicitud", "");

                // The && chain short-circuits, so IsRankValid and its dialogs run only for a valid
                // form and only when no other action holds bEnableEvents.
                if (bEnableEvents && IsFormValid() && IsRankValid())
                {
                    bEnableEvents = false;

                    // One entry per calendar day, inclusive. For a start D and end D+2, Subtract
                    // gives 2 days, so Range(0, 3) yields D, D+1 and D+2.
                    List<DateTime> dates = Enumerable.Range(0, 1 + FinalDateEdit.DateTime.Subtract(InicialDateEdit.DateTime).Days)
                                                .Select(incremento => InicialDateEdit.DateTime.AddDays(incremento))
                                                .ToList();

                    #region [ CANTIDADES AUDITA SAT WS ]

                    // Metadata is requested as one range per day, from 00:00:00 to 23:59:59 plus
                    // any retry seconds.
                    if (MetadatacheckEdit.Checked)
                    {
                        MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                        foreach (DateTime date in dates)
                        {
                            MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                            DateTime _date = Convert.ToDateTime(date.ToString());

                            // incremental is the number of extra seconds added to the end. It
                            // grows on each retry and is set to -1 after a send to leave the loop.
                            int incremental = 0;
                            while (incremental >= 0)
                            {
                                CLS_Solicitud_BAL _solicitud_bal = new CLS_Solicitud_BAL();
                                MessageToSplash("Enviando solicitud", _date.ToString());

                                CLS_SolicitudInfo _solicitudInfo = new CLS_SolicitudInfo();

                                _solicitudInfo.FechaSolicitud = DateTime.Now;
                                _solicitudInfo.FechaInicial = _date.Date;
                                // incremental 0 ends at 23:59:59, 1 ends at 00:00:00 of the next
                                // day and 2 at 00:00:01, so every retry makes the range one second
                                // longer.
                                _solicitudInfo.FechaFinal = _date.Date.AddDays(1).AddSeconds(-1 + incremental);
                                _solicitudInfo.RFCSolicitante = CompanyInfo.Rfc;
                                _solicitudInfo.RFCEmisor = EmisorTextEdit.Text;
                                _solicitudInfo.RFCReceptor = ReceptorTextEdit.Text;
                                _solicitudInfo.TipoSolicitud = "Metadata";
                                _solicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.Nueva;

                                _solicitudInfo.ImportClients = ClientescheckEdit.Checked;
                                _solicitudInfo.ImportEmployes = TrabajadorescheckEdit.Checked;
                                _solicitudInfo.ImportProducts = ProductoscheckEdit.Checked;
                                _solicitudInfo.ImportSuppliers = ProovedorescheckEdit.Checked;
                                _solicitudInfo.ImportEmployesProduct = TrabProcheckEdit.Checked;
                                _solicitudInfo.ImportSuplierProduct = ProvProdcheckEdit.Checked;

                                _solicitudInfo.Overwrite = SobrescribirCompcheckEdit.Checked;
                                _solicitudInfo.KeepFiles = MantenerXMLcheckEdit.Checked;
                                _solicitudInfo.VerReporte = VisualizarcheckEdit.Checked;

                                CLS_SatCfdiDiario_BAL _satCfdiDiario_Bal = new CLS_SatCfdiDiario_BAL();
                                List<CLS_SatCfdiDiarioInfo> _lstSatCfdiDiario = _satCfdiDiario_Bal.GetEntityObjectByRankStatus(_solicitudInfo.FechaInicial, _solicitudInfo.FechaFinal, TypeRadioGroup.SelectedIndex);

                                #region [ Verificar su existencia en Servidor o en Local ]
                                MessageToSplash("Enviando solicitud", "Verificando su existencia");

                                Int32 _id = 0;
                                String _estatus = String.Empty;
                                String _idSolicitudSAT = String.Empty;
                                bool explorar = true;

                                // SolicitudExist returns the local id or 0. Only when it is 0 is
                                // the central server asked, and explorar becomes true when neither
                                // store knows the range.
                                _id = _solicitud_bal.SolicitudExist(_solicitudInfo);

                                if (_id == 0)
                                    explorar = !ExistRequestOnServer(_solicitudInfo, ref _id, ref _estatus, ref _idSolicitudSAT);
                                else
                                {
                                    explorar = false;
                                    CLS_SolicitudInfo _lo_solicitudInfo_exist = _solicitud_bal.GetEntityObject(_id);
                                    _idSolicitudSAT = _lo_solicitudInfo_exist.IdSolicitud;
                                    _estatus = CLS_Solicitud_BAL.GetEstatusEquivalent(_lo_solicitudInfo_exist.EstatusAuditaNET);
                                }

                                // A known range is not sent again: the loop retries with a
                                // one-second longer end. There is no cap, so the loop only ends on
                                // a send or an exception.
                                if (!explorar)
                                    incremental++;
                                else
                                {
                                    #endregion

                                    #region [ Enviando Solicitud y Guardando en Local ]
                                    MessageToSplash("Enviando solicitud", "Esperando respuesta del SAT");
                                    // SendRequestWSSAT fills the request through ref. A non-empty
                                    // result is thrown, which abandons all remaining days and
                                    // partitions and lands in the catch below.
                                    var msg_send = AuditaNET.Classes.CLS_SATWSProcess.SendRequestWSSAT(ref _solicitudInfo, AuditaNET.Requester.TipoDescargaMasivaTerceros.Metadata);
                                    if (!String.IsNullOrEmpty(msg_send))
                                    {
                                        throw new Exception(msg_send);
                                    }
                                    else
                                    {
                                        String _mensaje = "Proceso Finalizado";
                                        Boolean IsCorrect = true;
                                        // Only code "5000" is treated as accepted. Such a request
                                        // is saved, logged, applied to the daily counts and copied
                                        // to the server, while any other code is only logged.
                                        if (_solicitudInfo.CodEstatus == "5000")
                                        {
                                            _solicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.Aceptada;
                                            MessageToSplash("Enviando solicitud", "Guardando solicitud localmente");

                                            // The local id returned by Save is stored on the
                                            // object before the server copy is attempted.
                                            _solicitudInfo.Id = _solicitud_bal.Save(_solicitudInfo);


                                            _bitacoraBAL.PushBitacora(LORVAVEX.EVRERA.GLOBAL.gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Solicitud,
                                                String.Format("La solicitud {0} de Tipo {1} tiene el Estatus {2}",
                                                _solicitudInfo.IdSolicitud, _solicitudInfo.TipoSolicitud, _solicitudInfo.EstatusAuditaNET));

                                            // Updates the stored daily counts from the accepted
                                            // request.
                                            new CLS_SatCfdiDiario_BAL().ActualizarPorSolicitud(_solicitudInfo);

                                            #region [CentraliZado]
                                            MessageToSplash("Enviando solicitud", "Guardando solicitud centralizadamente");
                                            // A failed server save does not undo the local save.
                                            // It only appends to the message and writes a log
                                            // entry.
                                            int _id_server = SaveRequestOnServer(_solicitudInfo);
                                            if (!(_id_server > 0))
                                            {
                                                IsCorrect = false;
                                                _mensaje += String.Format("La información de la solicitud no se pudo guardar en el Servidor. Contacte soporte técnico para más información.{0}", Environment.NewLine);
                                                _bitacoraBAL.PushBitacora(LORVAVEX.EVRERA.GLOBAL.gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Solicitud, _mensaje);
                                            }
                                            #endregion

                                        }
                                        else
                                        {
                                            IsCorrect = false;
                                            _mensaje += String.Format("Al no ser una solicitud aceptada, no se guardará el registro, ni continuará el proceso. Contacte soporte técnico para más información.{0}", Environment.NewLine);
                                            _bitacoraBAL.PushBitacora(LORVAVEX.EVRERA.GLOBAL.gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Solicitud, _mensaje);
                                        }
                                        #endregion
                                        // The splash manager is closed and disposed after each
                                        // request, and the next MessageToSplash creates a new one.
                                        CloseSplash();
                                        // msg keeps only the last request's message, which is
                                        // shown once at the end.
                                        msg = _mensaje;
                                        ExecMonitor++;
                                        // Leaves the retry loop so the next day starts with
                                        // incremental back at 0.
                                        incremental = -1;
                                    }
                                }
                            }
                        }
                    }

                    #endregion

                    #region [ CANTIDADES AUDITA SAT WS CFDI ]      

                    if (CFDIcheckEdit.Checked)
                    {

                        #region [ ENVIA LA SOLICITUD Y LA GUARDA ]
                        MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                        foreach (DateTime date in dates)
                        {
                            // The spin value is used as minutes per partition, despite the name.
                            // Zero or a negative value becomes 1440, one partition for the whole
                            // day.
                            int segundos = Convert.ToInt32(SegundosSpinEdit.Text);
                            if (segundos <= 0)
                                segundos = 1440;
                            MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                            DateTime _date = Convert.ToDateTime(date.ToString());

                            // minutoParticion counts the minutes already covered, and
                            // incrementalPadre is the start minute of the next partition. The loop
                            // continues while a partition can start before minute 1440.
                            Int32 minutoParticion = 0;
                            Int32 incrementalPadre = 0;
                            while (minutoParticion <= 1439)
                            {
                                MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                                int incremental = 0;
                                while (incremental >= 0)
                                {
                                    CLS_Solicitud_BAL _solicitud_bal = new CLS_Solicitud_BAL();
                                    MessageToSplash("Enviando solicitud", _date.ToString());

                                    CLS_SolicitudInfo _solicitudInfo = new CLS_SolicitudInfo();

                                    _solicitudInfo.FechaSolicitud = DateTime.Now;
                                    // With segundos = 360 the partitions are 00:00:00–05:59:59,
                                    // 06:00:00–11:59:59, 12:00:00–17:59:59 and 18:00:00–23:59:59,
                                    // and minutoParticion steps 0, 360, 720, 1080, 1440.
                                    _solicitudInfo.FechaInicial = _date.Date.AddMinutes(incrementalPadre);
                                    // Sizes that do not divide 1440 make the last partition cross
                                    // midnight. With 7, the last one starts at minute 1435 and
                                    // ends at 00:01:59 of the next day.
                                    _solicitudInfo.FechaFinal = _date.Date.AddMinutes(incrementalPadre + segundos).AddSeconds(-1 + incremental);
                                    _solicitudInfo.RFCSolicitante = CompanyInfo.Rfc;
                                    _solicitudInfo.RFCEmisor = EmisorTextEdit.Text;
                                    _solicitudInfo.RFCReceptor = ReceptorTextEdit.Text;
                                    _solicitudInfo.TipoSolicitud = "CFDI";
                                    _solicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.Nueva;

                                    _solicitudInfo.ImportClients = ClientescheckEdit.Checked;
                                    _solicitudInfo.ImportEmployes = TrabajadorescheckEdit.Checked;
                                    _solicitudInfo.ImportProducts = ProductoscheckEdit.Checked;
                                    _solicitudInfo.ImportSuppliers = ProovedorescheckEdit.Checked;
                                    _solicitudInfo.ImportEmployesProduct = TrabProcheckEdit.Checked;
                                    _solicitudInfo.ImportSuplierProduct = ProvProdcheckEdit.Checked;

                                    _solicitudInfo.Overwrite = SobrescribirCompcheckEdit.Checked;
                                    _solicitudInfo.KeepFiles = MantenerXMLcheckEdit.Checked;
                                    _solicitudInfo.VerReporte = VisualizarcheckEdit.Checked;


                                    // incrementalPadre is advanced before the existence check so
                                    // that a retry below can step it back.
                                    incrementalPadre = incrementalPadre + segundos;

                                    CLS_SatCfdiDiario_BAL _satCfdiDiario_Bal = new CLS_SatCfdiDiario_BAL();
                                    List<CLS_SatCfdiDiarioInfo> _lstSatCfdiDiario = _satCfdiDiario_Bal.GetEntityObjectByRankStatus(_solicitudInfo.FechaInicial, _solicitudInfo.FechaFinal, TypeRadioGroup.SelectedIndex);

                                    #region [ Verificar su existencia en Servidor o en Local ]
                                    MessageToSplash("Enviando solicitud", "Verificando su existencia");

                                    Int32 _id = 0;
                                    String _estatus = String.Empty;
                                    String _idSolicitudSAT = String.Empty;
                                    bool explorar = true;

                                    _id = _solicitud_bal.SolicitudExist(_solicitudInfo);

                                    if (_id == 0)
                                        explorar = !ExistRequestOnServer(_solicitudInfo, ref _id, ref _estatus, ref _idSolicitudSAT);
                                    else
                                    {
                                        explorar = false;
                                        CLS_SolicitudInfo _lo_solicitudInfo_exist = _solicitud_bal.GetEntityObject(_id);
                                        _idSolicitudSAT = _lo_solicitudInfo_exist.IdSolicitud;
                                        _estatus = CLS_Solicitud_BAL.GetEstatusEquivalent(_lo_solicitudInfo_exist.EstatusAuditaNET);
                                    }

                                    if (!explorar)
                                    {
                                        incremental++;
                                        // Stepping back keeps the same start for the retry, so
                                        // only the end grows by one second.
                                        if (incrementalPadre > 0)
                                            incrementalPadre = incrementalPadre - segundos;
                                    }
                                    else
                                    {
                                        #endregion

                                        #region [ Enviando Solicitud y Guardando en Local ]
                                        MessageToSplash("Enviando solicitud", "Esperando respuesta del SAT");
                                        // Same send, accept and save sequence as the metadata
                                        // branch, but with the CFDI download type.
                                        var msg_send = AuditaNET.Classes.CLS_SATWSProcess.SendRequestWSSAT(ref _solicitudInfo, AuditaNET.Requester.TipoDescargaMasivaTerceros.CFDI);
                                        if (!String.IsNullOrEmpty(msg_send))
                                        {
                                            throw new Exception(msg_send);
                                        }
                                        else
                                        {
                                            String _mensaje = "Proceso Finalizado";
                                            Boolean IsCorrect = true;
                                            if (_solicitudInfo.CodEstatus == "5000")
                                            {
                                                _solicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.Aceptada;
                                                MessageToSplash("Enviando solicitud", "Guardando solicitud localmente");

                                                _solicitudInfo.Id = _solicitud_bal.Save(_solicitudInfo);


                                                    _bitacoraBAL.PushBitacora(LORVAVEX.EVRERA.GLOBAL.gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Solicitud,
                                                        String.Format("La solicitud {0} de Tipo {1} tiene el Estatus {2}",
                                                        _solicitudInfo.IdSolicitud, _solicitudInfo.TipoSolicitud, _solicitudInfo.EstatusAuditaNET));

                                                new CLS_SatCfdiDiario_BAL().ActualizarPorSolicitud(_solicitudInfo);

                                                #region [CentraliZado]
                                                MessageToSplash("Enviando solicitud", "Guardando solicitud centralizadamente");
                                                int _id_server = SaveRequestOnServer(_solicitudInfo);
                                                if (!(_id_server > 0))
                                                {
                                                    IsCorrect = false;
                                                    _mensaje += String.Format("La información de la solicitud no se pudo guardar en el Servidor. Contacte soporte técnico para más información.{0}", Environment.NewLine);
                                                    _bitacoraBAL.PushBitacora(LORVAVEX.EVRERA.GLOBAL.gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Solicitud, _mensaje);
                                                }
                                                #endregion
                                            }
                                            else
                                            {
                                                IsCorrect = false;
                                                _mensaje += String.Format(
                                                    "Al no ser una solicitud aceptada, no se guardará el registro, " +
                                                    "ni continuará el proceso. Contacte soporte técnico para más " +
                                                    "información.{0}", Environment.NewLine);
                                                _bitacoraBAL.PushBitacora(LORVAVEX.EVRERA.GLOBAL.gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Solicitud, _mensaje);
                                            }
                                            #endregion
                                            CloseSplash();
                                            msg = _mensaje;
                                            ExecMonitor++;
                                            incremental = -1;
                                            // Keeps other actions blocked until the finally block
                                            // restores bEnableEvents.
                                            bEnableEvents = false;
                                        }
                                    }

                                }
                                // Advanced once per partition, only after the retry loop has sent
                                // a request for it.
                                minutoParticion += segundos;
                            }
                        }
                        #endregion
                    }


                    #endregion

                    // The last message is shown only for interactive runs that sent at least one
                    // request.
                    if (!IsAuto && ExecMonitor != 0)
                        MessageBox.Show(msg, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch (Exception ex)
            {
                CloseSplash();
                MessageBox.Show("SubmitBarButtonItem_ItemClick: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {

                // Runs after success, validation failure or an exception. Automatic runs always
                // try to launch the monitor.
                if (ExecMonitor != 0 || IsAuto)
                {
                    LaunchVerifyForm();
                }

                ExecMonitor = 0;

                // Dates, RFCs and type are cleared after every click, even a rejected one, and the
                // grid is reloaded.
                ClearControls();
                LoadData();
                Cursor = Cursors.Default;
                bEnableEvents = true;

                CloseSplash();
                // An automatic run ends by closing the form.
                if (IsAuto)
                    Close();
            }
        }

        /// <summary>
        /// Funcion que retorna verdadero o falso si encuentra la solicitud del Servidor.
        /// </summary>
        /// <param name="SATWSSolicitudInfo"></param>
        /// <param name="Id"></param>
        /// <param name="Estatus"></param>
        /// <param name="IdSolicitudSAT"></param>
        /// <returns></returns>
        bool ExistRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo, ref Int32 Id, ref String Estatus, ref String IdSolicitudSAT)
        {
            // Looks the range up on the central server. Dates are sent as "yyyy-MM-dd H:mm:ss",
            // with a 24-hour hour that is not zero-padded, and are compared with the same range
            // values built in Submit.
            try
            {
                Dictionary<String, String> getParameters = new Dictionary<String, String>();
                getParameters.Add("InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd H:mm:ss"));
                getParameters.Add("FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd H:mm:ss"));
                getParameters.Add("RFCRequest", SATWSSolicitudInfo.RFCSolicitante);
                getParameters.Add("RFCSender", SATWSSolicitudInfo.RFCEmisor);
                getParameters.Add("RFCReceiver", SATWSSolicitudInfo.RFCReceptor);
                getParameters.Add("RequestType", SATWSSolicitudInfo.TipoSolicitud);

                AuditaNET.Classes.CLS_RequestService wsRequester = new AuditaNET.Classes.CLS_RequestService();

                System.Xml.Linq.XDocument xDocument = wsRequester.CreateXML_Call("Solicitud", getParameters);

                System.Xml.Linq.XDocument xRequestDocumentReceived = wsRequester.GetRequestSAT(xDocument);

                String value = wsRequester.GetValueAttrib(xRequestDocumentReceived, new string[] { "Response", "Answer", "Result", "Value" });
                String message = wsRequester.GetValueAttrib(xRequestDocumentReceived, new string[] { "Response", "Answer", "Result", "Message" });
                String comments = wsRequester.GetValueAttrib(xRequestDocumentReceived, new string[] { "Response", "Answer", "Result", "Comments" });


                // Non-empty Comments from the server becomes an exception that propagates to
                // Submit and stops the run.
                if (!String.IsNullOrEmpty(comments))
                    throw new Exception(comments);

                // Convert.ToInt32 returns 0 for a null value and throws for an empty string. A
                // value above 0 means found, and the id, SAT status and SAT request id are then
                // taken from the returned entity.
                if (Convert.ToInt32(value) > 0)
                {
                    Id = Convert.ToInt32(value);
                    Estatus = wsRequester.GetValueAttrib(xRequestDocumentReceived, new string[] { "Response", "Entities", "Entity", "StatusSAT" });
                    IdSolicitudSAT = wsRequester.GetValueAttrib(xRequestDocumentReceived, new string[] { "Response", "Entities", "Entity", "IdRequestSAT" });
                    return true;
                }
                else
                    return false;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Retorna el Id del registro guardado en el Servidor, o -1 si no se pudo guardar.
        /// </summary>
        /// <param name="SATWSSolicitudInfo"></param>
        int SaveRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            // Sends the accepted request to the central server. StatusSAT is fixed to "Aceptada"
            // because callers only reach this for code "5000", and Id "0" asks for a new record.
            try
            {
                Dictionary<String, String> getParameters = new Dictionary<String, String>();
                getParameters.Add("InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd H:mm:ss"));
                getParameters.Add("FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd H:mm:ss"));
                getParameters.Add("RFCRequest", SATWSSolicitudInfo.RFCSolicitante);
                getParameters.Add("RFCSender", SATWSSolicitudInfo.RFCEmisor);
                getParameters.Add("RFCReceiver", SATWSSolicitudInfo.RFCReceptor);
                getParameters.Add("RequestType", SATWSSolicitudInfo.TipoSolicitud);
                getParameters.Add("IdRequestSAT", SATWSSolicitudInfo.IdSolicitud);
                getParameters.Add("StatusSAT", "Aceptada");
                getParameters.Add("Id", "0");
                


                AuditaNET.Classes.CLS_RequestService wsRequester = new AuditaNET.Classes.CLS_RequestService();

                System.Xml.Linq.XDocument xDocument = wsRequester.CreateXML_Call("Solicitud", getParameters);

                System.Xml.Linq.XDocument xRequestDocumentReceived = wsRequester.SaveRequestSAT(xDocument);

                String value = wsRequester.GetValueAttrib(xRequestDocumentReceived, new string[] { "Response", "Answer", "Result", "Value" });
                String message = wsRequester.GetValueAttrib(xRequestDocumentReceived, new string[] { "Response", "Answer", "Result", "Message" });
                String comments = wsRequester.GetValueAttrib(xRequestDocumentReceived, new string[] { "Response", "Answer", "Result", "Comments" });

                if (!String.IsNullOrEmpty(comments))
                    throw new Exception(comments);

                // Returns the server's id. Comments, a non-numeric value or any other exception
                // end as -1, and callers treat any value up to 0 as failure.
                return Convert.ToInt32(value);

            }
            catch (Exception)
            {
                return -1;
            }
        }

        private void ActualizarbarButtonItem1_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // Reloads the grid of accepted requests on demand.
                LoadData();
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("ActualizarbarButtonItem1_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Puts the company RFC in the emitter box for index 0, or in the receiver box for index 1,
        /// and clears the other box. Index -1, set by ClearControls, changes neither.
        /// </summary>
        private void TypeRadioGroup_SelectedIndexChanged(Object sender, EventArgs e)
        {
            DevExpress.XtraEditors.RadioGroup radioGroup = sender as DevExpress.XtraEditors.RadioGroup;
            if (radioGroup.SelectedIndex == 0)
            {
                EmisorTextEdit.Text = CompanyInfo.Rfc;
                ReceptorTextEdit.Text = String.Empty;
            }
            else if (radioGroup.SelectedIndex == 1)
            {
                EmisorTextEdit.Text = String.Empty;
                ReceptorTextEdit.Text = CompanyInfo.Rfc;
            }
        }

        private void ConsultadasEbarButtonItem_ItemClick(Object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // The same bEnableEvents guard as Submit prevents opening while another action
                // runs, and the finally block re-enables it.
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    // Opens the date form for emitted documents, Tipo 0, as a modal dialog.
                    xANC440010 _xANC440010 = new xANC440010 { Tipo = 0 };
                    _xANC440010.Text += " [Emitidos]";
                    _xANC440010.ShowDialog();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("ConsultadasbarButtonItem_ItemClick: {0}", ex.Message));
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
                    // Opens xANC420010 modally under the same guard.
                    xANC420010 _xANC420010 = new xANC420010();
                    _xANC420010.ShowDialog();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("CantidadesbarButtonItem_ItemClick: {0}", ex.Message));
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
                    // Same dialog as the emitted button, but with Tipo 1 and the received caption.
                    xANC440010 _xANC440010 = new xANC440010 { Tipo = 1 };
                    _xANC440010.Text += " [Recibidos]";
                    _xANC440010.ShowDialog();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("ConsultadasRbarButtonItem_ItemClick: {0}", ex.Message));
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }

        #region [ Splash ]
        /// <summary>
        /// One shared wait form manager, created lazily by MessageToSplash and discarded by
        /// CloseSplash.
        /// </summary>
        DevExpress.XtraSplashScreen.SplashScreenManager splash;

        /// <summary>
        /// Indica un mensaje especifico al Splash
        /// </summary>
        /// <param name="_caption"></param>
        /// <param name="_description"></param>
        void MessageToSplash(String _caption, String _description)
        {
            // Created without fade effects and owned by this form, so the wait form appears over
            // it.
            if (splash == null)
                splash = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(WaitForm1), false, false);    

            // Shows the wait form only once; later calls just change its caption and description.
            if (!splash.IsSplashFormVisible)
                splash.ShowWaitForm();

            splash.SetWaitFormCaption(_caption);
            splash.SetWaitFormDescription(_description);
        }

        void CloseSplash()
        {
            // Extra calls after the manager is gone do nothing, so Submit can call this both per
            // request and in its finally block.
            if (splash != null)
            {
                if (splash.IsSplashFormVisible)
                    splash.CloseWaitForm();

                splash.Dispose();
                splash = null;
            }
        }
        #endregion

        #endregion
    }
}
