/*
 * Lists stored download requests and, on a ribbon click, sends a series of one-day metadata
 * download requests, one for each row a test query returns. Load reads the general config and
 * company info, sets IsAuto and fills the grid. The click handler builds each request and checks
 * for a duplicate, first locally and then on the server through ExistRequestOnServer. It sends
 * only new requests, and when the response code is accepted it saves the request locally and then
 * centrally through SaveRequestOnServer, refreshing the grid after each one. MessageToSplash and
 * CloseSplash share the splash field to show progress during each step.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.WinForms;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Cn = LORVAVEX.EVRERA.Classes;
using Cg = LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.EVRERA.Classes;
using static LORVAVEX.EVRERA.GLOBAL;
using System.Xml.Linq;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using AuditaNET.Classes;
using System.Diagnostics;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.MonitorSAT;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;

namespace AuditaNET.Forms.SATWSProcess
{
    public partial class xANC800010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region Atributos

            /// <summary>
            /// Used only by Load to fill CompanyInfo, whose Rfc the click handler reads, so
            /// CompanyInfo is null until Load has run.
            /// </summary>
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL CompanyBAL = new CLS_CompaniaBAL();
            private CLS_CompaniaInfo CompanyInfo { get; set; }
            /// <summary>
            /// Set in Load; LaunchVerifyForm reads its MonitorAutomatico, so it needs Load to have
            /// run first.
            /// </summary>
            private CLS_GeneralConfig_Info GeneralConfigInfo { get; set; }
            /// <summary>
            /// Counts requests that reached the accepted-or-rejected response step during the
            /// form's lifetime; it is never reset, so once any request has been sent, every later
            /// click ends with the summary box when not in auto mode.
            /// </summary>
            private int ExecMonitor = 0;
            /// <summary>
            /// Load sets this to true, which suppresses every MessageBox guarded by !IsAuto in the
            /// click handler.
            /// </summary>
            private Boolean IsAuto { get; set; }
            #endregion

            #region Constructor
            public xANC800010()
            {
                InitializeComponent();
            }
            #endregion

            #region Metodos

            /// <summary>
            /// Picks the provider argument "ANFB", or "ANFC" when the monitor config file exists
            /// and lists a project whose IdProyecto equals CONFIG.ProjectCode. Only in automatic
            /// monitor mode and with the StartUpANT permission does it start AuditaNET.exe hidden,
            /// passing login, password, provider and two numeric flags.
            /// </summary>
            private void LaunchVerifyForm()
            {
                string _Proveedor = "ANFB";
                if(System.IO.File.Exists(Properties.Resources.MonitorConfigFileName))
                {
                    MonitorSAT _Proyectos = MonitorSAT.LoadFromFile(Properties.Resources.MonitorConfigFileName);
                    // int.Parse runs inside the predicate for each project checked, and it throws
                    // if ProjectCode is not numeric.
                    if(_Proyectos.Proyectos.Exists(x => x.IdProyecto == int.Parse(CONFIG.ProjectCode)))
                        _Proveedor = "ANFC";
                }
                if(GeneralConfigInfo.MonitorAutomatico == CLS_GeneralConfig_Info.TipoMonitor.Automatico)
                {
                    //Verificar, obtener y establecer permisos
                    CLS_PERMISOS _Permisos = new CLS_PermissionBAL().GetUserPermissionsOverAuditaNet();
                    // A null permission set ends the method without starting anything.
                    if(_Permisos == null)
                        return;
                    if(_Permisos[(int)CLS_Abs_Permissions.Actions.StartUpANT])
                    {
                        //Mandar a llamar a AuditNET y mandarle el parámetro deturnar los datos
                        System.Diagnostics.Process _AuditaNETProcess = new System.Diagnostics.Process();
                        _AuditaNETProcess.StartInfo.FileName = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "AuditaNET.exe");
                        string _CommandToExecute = string.Format("{0} {1} {2} {3} {4}",
                                                                    QuoteArgument(gUsuario.Login),
                                                                    QuoteArgument(gUsuario.Password),
                                                                    QuoteArgument(_Proveedor),
                                                                    1,// 1=> Verifica 2 Importa Metadata(XmlRestringido)
                                                                    1);
                        _AuditaNETProcess.StartInfo.Arguments = _CommandToExecute;
                        // UseShellExecute must be false for CreateNoWindow to take effect; Start
                        // returns without waiting for the child process to exit.
                        _AuditaNETProcess.StartInfo.UseShellExecute = false;
                        _AuditaNETProcess.StartInfo.CreateNoWindow = true;
                        _AuditaNETProcess.Start();
                    }
                }
            }

            /// <summary>
            /// Quotes a value as one Windows command-line argument: it wraps the value in quotes
            /// and escapes embedded quotes, and backslashes stay literal unless they precede a
            /// quote. Null or empty gives a bare pair of quotes. Example: a"b\ becomes "a\"b\\"
            /// because the quote gets one escaping backslash and the trailing backslash is doubled
            /// before the closing quote.
            /// </summary>
            private static string QuoteArgument(string value)
            {
                if (string.IsNullOrEmpty(value))
                    return "\"\"";
                StringBuilder _Builder = new StringBuilder("\"");
                int _Backslashes = 0;
                // Backslashes are only counted here; how many to write is decided by the character
                // that follows them.
                foreach (char c in value)
                {
                    if (c == '\\')
                    {
                        _Backslashes++;
                        continue;
                    }
                    // Before a quote, each pending backslash is doubled and one more is added, so
                    // \" becomes \\\" and the quote stays literal.
                    if (c == '"')
                        _Builder.Append('\\', _Backslashes * 2 + 1);
                    else
                        _Builder.Append('\\', _Backslashes);
                    _Backslashes = 0;
                    _Builder.Append(c);
                }
                // Trailing backslashes are doubled so that they do not escape the closing quote.
                _Builder.Append('\\', _Backslashes * 2);
                _Builder.Append('"');
                return _Builder.ToString();
            }

            /// <summary>
            /// Null whenever no wait form is active; MessageToSplash creates it and CloseSplash
            /// disposes it and clears it.
            /// </summary>
            private DevExpress.XtraSplashScreen.SplashScreenManager splash;

            /// <summary>
            /// Called from Load and after every sent request, so the grid always reflects the
            /// database after the latest save.
            /// </summary>
            private void LoadData()
            {
                CLS_Solicitud_BAL MyBAL = new CLS_Solicitud_BAL();
                // Requests with status Aceptada or the raw value 15 are listed.
                int[] Filtro = new int[] { ((int)SolicitudSAT.Status.Aceptada), 15 };
                List<CLS_SolicitudInfo> _DataSolicitudes = MyBAL.GetEntityObjectByEstatus(Filtro);
                SolicitudGridControl.DataSource = _DataSolicitudes;
                SolicitudGridControl.RefreshDataSource();
            }

            /// <summary>
            /// Creates the splash manager for this form on first use and shows the wait form only
            /// if it is hidden. Repeated calls during one request just change the text of the same
            /// wait form.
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
            /// <summary>
            /// Does nothing when no manager exists, so it can run both on the normal path and in
            /// the catch block.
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
            #endregion

            #region Eventos

            /// <summary>
            /// Runs a test query that returns at most 20 rows; only the row count is used.
            /// Iteration n asks for the day StartDate plus n days. For example, with _SumDays at 2,
            /// FechaInicial is StartDate plus 2 days at midnight and FechaFinal is StartDate plus 3
            /// days minus one second, the last second of that same day.
            /// </summary>
            private void IniciarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
            {
                string _QueryTest = "select top 20 *from dbMetaDatos where (Convert(date,FechaEmision)) between '2020-12-31' and '2021-12-31'";
                DataTable _TestDT = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(_QueryTest, CONFIG.SystemConnectionString);
                string Finalmsg = string.Empty;
               
                if(_TestDT.Rows.Count>0)
                {
                    // _SumDays is increased on both the skip path and the send path, so
                    // consecutive rows always map to consecutive days.
                    DateTime StartDate =  Convert.ToDateTime("2020-01-05");
                    int _SumDays = 0;

                    try
                    {
                    foreach(var item in _TestDT.Rows)
                    {
                        CLS_Solicitud_BAL BALTmp = new CLS_Solicitud_BAL();
                        // The company RFC serves as both requester and issuer, the receiver stays
                        // empty and the request starts as Nueva.
                        CLS_SolicitudInfo SATWSSolicitudInfo = new CLS_SolicitudInfo
                        {
                            FechaSolicitud = DateTime.Now,
                            FechaInicial = StartDate.AddDays(_SumDays),
                            FechaFinal = StartDate.AddDays(_SumDays + 1).AddSeconds(-1),
                            RFCSolicitante = CompanyInfo.Rfc,
                            RFCEmisor = CompanyInfo.Rfc,
                            RFCReceptor = "",
                            TipoSolicitud = Requester.TipoDescargaMasivaTerceros.Metadata.ToString(),
                            EstatusAuditaNET = SolicitudSAT.Status.Nueva
                        };
                        CLS_SatCfdiDiario_BAL MyBAL = new CLS_SatCfdiDiario_BAL();
                        List<CLS_SatCfdiDiarioInfo> _DataSatCfdiDiario = MyBAL.GetEntityObjectByRankStatus(SATWSSolicitudInfo.FechaInicial,
                                                                                                           SATWSSolicitudInfo.FechaFinal,
                                                                                                           (int)CLS_SatCfdiDiarioInfo.TEstatus.NoExistente);
                        MessageToSplash("Enviando solicitud", "Verificando su existencia");
                        int _Id = 0;
                        string _Estatus = string.Empty;
                        string _IdSolicitudSAT = string.Empty;
                        bool _CanSend = true;
                        _Id = BALTmp.SolicitudExist(SATWSSolicitudInfo);
                        // SolicitudExist returns a local id, or 0 when there is none; the server
                        // is queried only on a local miss. On a local hit, the SAT id and the
                        // status text come from the stored record instead.
                        if (_Id == 0)
                            _CanSend = !ExistRequestOnServer(SATWSSolicitudInfo, ref _Id, ref _Estatus, ref _IdSolicitudSAT);
                        else
                        {
                            _CanSend = false;
                            CLS_SolicitudInfo _InfoSolicitud = BALTmp.GetEntityObject(_Id);
                            _IdSolicitudSAT = _InfoSolicitud.IdSolicitud;
                            _Estatus = CLS_Solicitud_BAL.GetEstatusEquivalent(_InfoSolicitud.EstatusAuditaNET);
                        }

                        if (!_CanSend)
                        {
                            var _Caption = string.Format("Ya se ha solicitado previamente esta descarga [ IdSolicitud = {0} ], no se pueden enviar nuevamente los mismos parámetros. {1}", _IdSolicitudSAT, Environment.NewLine);
                            // A duplicate with status Aceptada or empty, or Descargada or
                            // Importada, only produces a message, and only outside auto mode.
                            // Other statuses show nothing. In every case the send below is
                            // skipped and the next day is taken.
                            if (_Estatus == "Aceptada" || _Estatus == "")
                            {
                                if (!IsAuto)
                                    MessageBox.Show(_Caption, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                            }
                            else
                            {
                                if (!IsAuto)
                                {
                                    if (_Estatus == "Descargada" || _Estatus == "Importada")
                                    {
                                        MessageBox.Show(_Caption, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                                    }
                                }
                            }
                            // The splash is closed before moving on so that the next day starts
                            // with a fresh wait form.
                            CloseSplash();
                            _SumDays++;
                            continue;
                        }
                        MessageToSplash("Enviando solicitud", "Esperando respuesta del SAT");
                        // SATWSSolicitudInfo is passed by ref and filled with IdSolicitud,
                        // CodEstatus and Mensaje. Any returned text is treated as an error and
                        // ends the whole loop through an exception, which closes the splash.
                        var _MessageWS = CLS_SATWSProcess.SendRequestWSSAT(ref SATWSSolicitudInfo, Requester.TipoDescargaMasivaTerceros.Metadata);
                        if (!string.IsNullOrEmpty(_MessageWS))
                            throw new Exception(_MessageWS);
                        string _Msg = string.Empty;
                        _Msg += string.Format("IdSolicitud: {0} {1}", SATWSSolicitudInfo.IdSolicitud, Environment.NewLine);
                        _Msg += string.Format("CodEstatus: {0} {1}", SATWSSolicitudInfo.CodEstatus, Environment.NewLine);
                        _Msg += string.Format("Mensaje: {0} {1}", SATWSSolicitudInfo.Mensaje, Environment.NewLine);
                        _Msg += string.Format("Tipo de Solicitud: {0} {1}", SATWSSolicitudInfo.TipoSolicitud, Environment.NewLine);
                        _Msg += string.Format(" {0}", Environment.NewLine);

                        bool _GuardarInformacion = true;
                        // Only this response code marks the request Aceptada and saves it. The
                        // local save runs first because its returned Id is stored on the request
                        // before the daily CFDI records are updated and the central copy is sent.
                        if (SATWSSolicitudInfo.CodEstatus == "5000")
                        {
                            SATWSSolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.Aceptada;
                            MessageToSplash("Enviando solicitud", "Guardando solicitud localmente");
                            SATWSSolicitudInfo.Id = BALTmp.Save(SATWSSolicitudInfo);
                            new CLS_SatCfdiDiario_BAL().ActualizarPorSolicitud(SATWSSolicitudInfo);
                            MessageToSplash("Enviando solicitud", "Guardando solicitud centralizadamente");
                            var _IdInServer = SaveRequestOnServer(SATWSSolicitudInfo);
                            // SaveRequestOnServer returns -1 on any exception, so this test covers
                            // both a failed call and a non-positive id; the local save is kept in
                            // either case.
                            if (_IdInServer <= 0)
                            {
                                _GuardarInformacion = false;
                                _Msg += string.Format("La información de la solicitud no se pudo guardar en el Servidor. Contacte soporte técnico para más información.{0}", Environment.NewLine);
                            }
                        }
                        else
                        {
                            // For any other response code nothing is stored, locally or centrally,
                            // for this day, and the loop goes on to the next day.
                            _GuardarInformacion = false;
                            _Msg += string.Format("Al no ser una solicitud aceptada, no se guardará el registro, ni continuará el proceso. Contacte soporte técnico para más información.{0}", Environment.NewLine);
                        }
                        // CloseSplash disposes the manager and clears the field, so the next
                        // MessageToSplash call creates a new instance.
                        CloseSplash();
                        // Overwritten on each sent request, so the final box shows only the last
                        // request's details.
                        Finalmsg = _Msg;
                        ExecMonitor++;
                        _SumDays++;
                        LoadData();
                    }
                    }
                    catch (Exception ex)
                    {
                        // Any exception, whether from the server check, the send or the local
                        // saves, abandons the remaining days and is shown regardless of IsAuto.
                        CloseSplash();
                        MessageBox.Show(ex.Message, "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                    }
                    
                }

                // Reached after the loop finishes or fails, and also when the query returned no
                // rows.
                if (!IsAuto && ExecMonitor != 0)
                    MessageBox.Show(Finalmsg, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
            }
            
            /// <summary>
            /// Order matters: CompanyInfo and GeneralConfigInfo must be set here before any click
            /// uses them, and LoadData fills the grid once at startup.
            /// </summary>
            private void xANC800010_Load(object sender, EventArgs e)
            {
                // Load this form

                CLS_GeneralConfig_BAL BALConfig = new CLS_GeneralConfig_BAL();
                GeneralConfigInfo = BALConfig.GetGeneralConfigInfo();
                IsAuto = true;
                CompanyInfo = CompanyBAL.GetCompaniaInfo();
                LoadData();
            }

            /// <summary>
            /// Sends the request's window, RFCs and type to the request service and returns true
            /// when the result Value is positive, filling Id, Estatus and IdSolicitudSAT from the
            /// returned entity. Dates use the pattern yyyy-MM-dd H:mm:ss, so midnight prints as
            /// 0:00:00. A non-empty Comments attribute is raised as an exception, and every
            /// exception reaches the caller.
            /// </summary>
            private bool ExistRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo, ref int Id, ref string Estatus, ref string IdSolicitudSAT)
            {
                try
                {
                    Dictionary<String, String> Data = new Dictionary<String, String>();
                    Data.Add("InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd H:mm:ss"));
                    Data.Add("FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd H:mm:ss"));
                    Data.Add("RFCRequest", SATWSSolicitudInfo.RFCSolicitante);
                    Data.Add("RFCSender", SATWSSolicitudInfo.RFCEmisor);
                    Data.Add("RFCReceiver", SATWSSolicitudInfo.RFCReceptor);
                    Data.Add("RequestType", SATWSSolicitudInfo.TipoSolicitud);

                    CLS_RequestService Request = new CLS_RequestService();
                    XDocument XmlCall = Request.CreateXML_Call("Solicitud", Data);
                    XDocument Response = Request.GetRequestSAT(XmlCall);
                    string Value = Request.GetValueAttrib(Response, "Response", "Answer", "Result", "Value");
                    string Msg = Request.GetValueAttrib(Response, "Response", "Answer", "Result", "Message");
                    string Comments = Request.GetValueAttrib(Response, "Response", "Answer", "Result", "Comments");
                    if (!string.IsNullOrEmpty(Comments))
                        throw new Exception(Comments);

                    // Convert.ToInt32 turns a null Value into 0, which means not found, but throws
                    // on non-numeric text.
                    if (Convert.ToInt32(Value) > 0)
                    {
                        Id = Convert.ToInt32(Value);
                        Estatus = Request.GetValueAttrib(Response, "Response", "Entities", "Entity", "StatusSAT");
                        IdSolicitudSAT = Request.GetValueAttrib(Response, "Response", "Entities", "Entity", "IdRequestSAT");
                        return true;
                    }

                    return false;
                }
                catch (Exception ErrorMessage)
                {
                    throw ErrorMessage;
                }
            }

            /// <summary>
            /// Posts the accepted request with its SAT id, a fixed StatusSAT of Aceptada and Id 0,
            /// and returns the server id from Value. Any failure, including a non-empty Comments or
            /// a non-numeric Value, is turned into -1.
            /// </summary>
            private int SaveRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo)
            {
                try
                {
                    Dictionary<String, String> Data = new Dictionary<String, String>();
                    Data.Add("InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd H:mm:ss"));
                    Data.Add("FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd H:mm:ss"));
                    Data.Add("RFCRequest", SATWSSolicitudInfo.RFCSolicitante);
                    Data.Add("RFCSender", SATWSSolicitudInfo.RFCEmisor);
                    Data.Add("RFCReceiver", SATWSSolicitudInfo.RFCReceptor);
                    Data.Add("RequestType", SATWSSolicitudInfo.TipoSolicitud);
                    Data.Add("IdRequestSAT", SATWSSolicitudInfo.IdSolicitud);
                    Data.Add("StatusSAT", "Aceptada");
                    Data.Add("Id", "0");

                    CLS_RequestService Request = new CLS_RequestService();
                    XDocument XmlCall = Request.CreateXML_Call("Solicitud", Data);
                    XDocument Response = Request.SaveRequestSAT(XmlCall);
                    string Value = Request.GetValueAttrib(Response, "Response", "Answer", "Result", "Value");
                    string Msg = Request.GetValueAttrib(Response, "Response", "Answer", "Result", "Message");
                    string Comments = Request.GetValueAttrib(Response, "Response", "Answer", "Result", "Comments");
                    if (!string.IsNullOrEmpty(Comments))
                        throw new Exception(Comments);

                    return Convert.ToInt32(Value);
                }
                catch (Exception)
                {
                    return -1;
                }
            }
            #endregion
        }
}
