/*
 * A Windows Forms monitor that checks pending download requests against a remote service, then
 * queues, launches or runs their download. On load it reads the general configuration and fills
 * the grid with requests whose status code is 0, 2 or 1. Starting arms VerifyTimer, whose ticks
 * run ExecuteVerifyRequests; that method reloads the grid and calls VerifyRequests, which verifies
 * each row and writes its outcome into the row's Resultado cell. While a wait period is
 * configured, the two timers re-arm after every pass and WaitTimer shows a countdown. The
 * Processing flag blocks closing, and minimizing during a run hides the form to a tray icon.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Web.Services;
using System.Xml.Linq;
using System.Diagnostics;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

namespace AuditaNET.Forms.SATWSProcess
{
    public class xANC350011 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// General configuration read on Load; it supplies the wait period and the
        /// automatic-download mode that VerifyRequests switches on.
        /// </summary>
        private CLS_GeneralConfig_Info GralConfigInfo;
        /// <summary>
        /// Wait between passes in seconds, from the configured frequency in minutes. Zero or less
        /// means a single pass with no repeat.
        /// </summary>
        private int SecondsToWait;
        /// <summary>
        /// True from Start until the run stops or ends; while set, FormClosing cancels the close
        /// and Resize hides the form to the tray.
        /// </summary>
        private bool Processing;
        /// <summary>
        /// True while the form is hidden to the tray; ShowNotify only shows balloons when this and
        /// the icon's visibility are both set.
        /// </summary>
        private bool Hidding;

        /// <summary>
        /// Time at which the next pass is due; WaitTimer counts down to it.
        /// </summary>
        private DateTime ToProcessDate;

        private System.ComponentModel.IContainer components;
        private DevExpress.XtraBars.BarButtonItem StartBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage OptionesGibbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup GeneralRibbonPageGroup;
        private DevExpress.Utils.ImageCollection LargeImageCollection;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraGrid.GridControl SolicitudGridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView SolicitudesGridView;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn1;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn2;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn3;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn4;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn5;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn6;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn7;
        private DevExpress.XtraGrid.Columns.GridColumn DescEstatusGridColumn;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraGrid.Columns.GridColumn NumVerificacionesGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn8;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn9;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn10;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn11;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn12;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn13;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn14;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn15;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn16;
        private DevExpress.XtraGrid.Columns.GridColumn PrioridadGridColumn;
        internal System.Windows.Forms.NotifyIcon DisplayNotifyIcon;
        internal System.Windows.Forms.ContextMenuStrip DisplayContextMenuStrip;
        internal System.Windows.Forms.ToolStripMenuItem AbrirToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem CerrarToolStripMenuItem;
        /// <summary>
        /// Ticks every 1000 ms between passes to refresh the countdown message; it is stopped
        /// during each pass and when the user stops the run.
        /// </summary>
        private System.Windows.Forms.Timer WaitTimer;
        private DevExpress.XtraGrid.Columns.GridColumn VerReporteGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCSolicitanteGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn IdGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn CodEstatusGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn MensajeGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoSolicitudGridColumn;
        /// <summary>
        /// Bound to TipoSolicitud and used as the single group column, so grid rows are shown
        /// grouped and sorted by request type.
        /// </summary>
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn17;

        /// <summary>
        /// When false, ExecuteVerifyRequests clears Processing and closes the form after the first
        /// pass.
        /// </summary>
        public bool LoadByUser { get; set; }

        /// <summary>
        /// When true, Load triggers the Start button itself.
        /// </summary>
        public bool AutoStart { get; set; }

        public int NumDoc_Solicitud { get; set; }

        /// <summary>
        /// Passed unchanged as the last command-line argument by LaunchDownload.
        /// </summary>
        public int BusquedaCancelado { get; set; }

        private CLS_Solicitud_BAL SATSolicitudBAL = new CLS_Solicitud_BAL();
        private CLS_Verificacion_BAL SATVerificacionBAL = new CLS_Verificacion_BAL();
        private CLS_GeneralConfig_BAL GralConfigBAL = new CLS_GeneralConfig_BAL();

        /// <summary>
        /// Drives the passes: 100 ms for the first tick after Start, then SecondsToWait × 1000 ms.
        /// Its Tick handler is attached in Load, not in InitializeComponent.
        /// </summary>
        private Timer VerifyTimer = new Timer();

        public xANC350011()
        {
            InitializeComponent();
        }

        private void LoadData()
        {
            // The list returned for these status codes becomes the grid's data source, and
            // VerifyRequests later reads that same list back from the view.
            int[] Estatus = { 0, 2, 1 };
            List<CLS_SolicitudInfo> colSolicitudes = SATSolicitudBAL.GetEntityObjectByEstatus(Estatus);
            SolicitudGridControl.DataSource = colSolicitudes;
            SolicitudGridControl.RefreshDataSource();
        }

        private void ExecuteVerifyRequests()
        {
            // Both timers are stopped before the long synchronous pass. SetEstatusToRow calls
            // Application.DoEvents, which could otherwise let a tick start a second, overlapping
            // pass.
            WaitTimer.Stop();
            SetProgramMessage(string.Empty);
            VerifyTimer.Stop();
            LoadData();
            VerifyRequests();
            // Processing is cleared first so that FormClosing does not cancel this close.
            if(!LoadByUser)
            {
                Processing = false;
                Close();
            }
            // With a wait period, both timers are re-armed and the countdown target is set.
            // VerifyTimer keeps the long interval set on its first tick.
            if (SecondsToWait > 0)
            {
                VerifyTimer.Start();
                ToProcessDate = DateTime.Now.AddSeconds(SecondsToWait);
                WaitTimer.Start();
            }
            else 
            { 
                // With no wait period the pass is one-shot, so the button disabled at Start is
                // enabled again.
                StartBarButtonItem.Enabled = true;
                Processing = false;
            }
        }

        private void VerifyRequests() 
        {
            // The list set by LoadData. Row positions in it are data-source indexes, not display
            // order, because the view groups rows.
            List<CLS_SolicitudInfo> Solicitudes = SolicitudesGridView.DataSource as List<CLS_SolicitudInfo>;
            // Every outcome, failure or success, ends in the catch, which writes the exception
            // message into that row's Resultado cell. A failing row does not stop the loop.
            for (int contSolicitudesInfo = 0; contSolicitudesInfo < Solicitudes.Count; contSolicitudesInfo++)
            {
                try
                {
                    // The type is read before verification; only the exact text "CFDI" picks the
                    // external-process download branch below.
                    string TipoSolicitud = Solicitudes[contSolicitudesInfo].TipoSolicitud.ToString();
                    Cursor = Cursors.WaitCursor;
                    // A request unknown to the server stops here with a message, so it is neither
                    // verified nor counted.
                    if (!ExistRequestOnServer(Solicitudes[contSolicitudesInfo]))
                    {
                        throw new Exception("La solicitud aún no está guardada en el servidor, no se podrá verificar. Contacte soporte técnico para más información");
                    }
                    SetEstatusToRow(contSolicitudesInfo, "Verificando...");
                    CLS_SolicitudInfo SATWSSolicitudInfo = Solicitudes[contSolicitudesInfo];
                    // Passed by ref so the verification can update the request, whose
                    // EstatusAuditaNET then decides whether the download branches run.
                    CLS_VerificacionInfo SATWSVerificacionInfo = AuditaNET.Classes.CLS_SATWSProcess.VerifyRequestWSSAT(ref SATWSSolicitudInfo);
                    if (SATWSVerificacionInfo == null)
                    {
                        throw new Exception("No se pudo obtener respuesta");
                    }
                    if (SATWSSolicitudInfo.EstatusAuditaNET == SolicitudSAT.Status.Terminada)
                    {
                        SATVerificacionBAL.Save(SATWSVerificacionInfo);
                        new Classes.CLS_RequestService().UpdateStatusRequestOnServer(SATWSSolicitudInfo, "Terminada");                        
                        ShowNotify(string.Format("La solicitud {0} ha sido ACEPTADA por el SAT, está disponible para la descarga.", SATWSSolicitudInfo.IdSolicitud));
                        // A non-empty result for these status codes sends this request down the
                        // queueing branch, while an empty one lets it start right away.
                        int[] Estatus = { 7, 9, 8, 16 };
                        List<CLS_SolicitudInfo> colSolicitudes = SATSolicitudBAL.GetEntityObjectByEstatus(Estatus);
                        if (colSolicitudes != null && colSolicitudes.Count > 0)
                        {
                            // Only Preguntar and Automatica act; any other configured mode leaves
                            // the request as it is. Queueing sets EsperaDescarga and calls
                            // SetPriority.
                            switch ((CLS_GeneralConfig_Info.TipoDescarga)GralConfigInfo.descargaAutomatica)
                            {
                                case CLS_GeneralConfig_Info.TipoDescarga.Preguntar:
                                    if (MessageBox.Show(string.Format("Solicitud aprobada por el SAT, sin embargo ya hay un proceso de descarga e importación ejecutándose.{0}", Environment.NewLine) +
                                                        string.Format("¿Desea colocar esta solicitud seleccionada en la cola de espera?.{0}", Environment.NewLine) +
                                                        string.Format("Presione Si para iniciar el proceso después finalizar la descarga actual (En orden de espera).{0}", Environment.NewLine),
                                                                      "Pregunta",
                                                                      MessageBoxButtons.YesNo,
                                                                      MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
                                    {
                                        SATWSSolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.EsperaDescarga;
                                        SATSolicitudBAL.SetPriority(SATWSSolicitudInfo);
                                    }
                                    break;
                                case CLS_GeneralConfig_Info.TipoDescarga.Automatica:
                                    SATWSSolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.EsperaDescarga;
                                    SATSolicitudBAL.SetPriority(SATWSSolicitudInfo);
                                    break;
                            }
                        }
                        else if (TipoSolicitud == "CFDI")
                        {
                            // Same two modes as above, but here a Yes answer or Automatica starts
                            // the external download process at once.
                            switch ((CLS_GeneralConfig_Info.TipoDescarga)GralConfigInfo.descargaAutomatica)
                            {
                                case CLS_GeneralConfig_Info.TipoDescarga.Preguntar:
                                    if (MessageBox.Show(string.Format("Solicitud aprobada por el SAT.{0}", Environment.NewLine) +
                                                        string.Format("¿Desea iniciar la descarga e importación en este momento?{0}", Environment.NewLine) +
                                                        string.Format("Tipo de desca: {0} {1}", TipoSolicitud.ToLower(), Environment.NewLine),
                                                                      "Pregunta",
                                                                      MessageBoxButtons.YesNo,
                                                                      MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
                                    {
                                        LaunchDownload(SATWSSolicitudInfo.Id);
                                    }
                                    break;
                                case CLS_GeneralConfig_Info.TipoDescarga.Automatica:
                                    LaunchDownload(SATWSSolicitudInfo.Id);
                                    break;
                            }
                        }
                        else
                        {
                            // Requests of any type other than CFDI are downloaded in this process
                            // through the download form, using the verification result, and are
                            // then marked Descargada.
                            AuditaNET.Forms.SATProcess.xANC610011 frmDescargar = new AuditaNET.Forms.SATProcess.xANC610011();
                            frmDescargar.ExecDescargar(ref SATWSSolicitudInfo, SATWSVerificacionInfo);
                            SATWSSolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.Descargada;
                        }
                    }
                    // The status name, the incremented verification count and the save apply only
                    // to rows that reached this point. The throw then routes the status name
                    // through the catch into the row's Resultado cell.
                    SATWSSolicitudInfo.DescEstatusAuditaNET = Enum.GetName(typeof(SolicitudSAT.Status), (int)SATWSSolicitudInfo.EstatusAuditaNET);
                    SATWSSolicitudInfo.NumVerificaciones++;
                    SATSolicitudBAL.Save(SATWSSolicitudInfo);
                    throw new Exception(SATWSSolicitudInfo.DescEstatusAuditaNET);
                }
                catch (Exception ex)
                {
                    SetEstatusToRow(contSolicitudesInfo, ex.Message);
                }
                finally
                {
                    Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Asks the request service whether the request id is stored on the server. A non-empty
        /// Comments attribute in the reply is raised as an exception carrying that text. Otherwise
        /// the method returns true only when the Value attribute converts to an integer above zero.
        /// </summary>
        private bool ExistRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {
                Dictionary<string, string> Parameters = new Dictionary<string, string>();
                Parameters.Add("IdRequestSAT", SATWSSolicitudInfo.IdSolicitud);
                Classes.CLS_RequestService MyService = new Classes.CLS_RequestService();
                XDocument MyXMLCall = MyService.CreateXML_Call("Solicitud", Parameters);
                XDocument MyXMLResult  = MyService.GetRequestSAT(MyXMLCall);
                string Value = MyService.GetValueAttrib(MyXMLResult , new[] { "Response", "Answer", "Result", "Value" });
                string Message = MyService.GetValueAttrib(MyXMLResult , new[] { "Response", "Answer", "Result", "Message" });
                string Comments = MyService.GetValueAttrib(MyXMLResult , new[] { "Response", "Answer", "Result", "Comments" });
                if (!string.IsNullOrEmpty(Comments)) throw new Exception(Comments);
                return Convert.ToInt32(Value) > 0;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// idx is the index in the data-source list. GetRowHandle maps it to the grouped view's row
        /// handle, so the right row is focused and updated. DoEvents repaints the grid during the
        /// synchronous pass.
        /// </summary>
        private void SetEstatusToRow(int idx, string Mssg)
        {
            int rHandle = SolicitudesGridView.GetRowHandle(idx);
            SolicitudesGridView.FocusedRowHandle = rHandle;
            SolicitudesGridView.SetRowCellValue(rHandle, DescEstatusGridColumn, Mssg);
            Application.DoEvents();
        }

        /// <summary>
        /// Acts only when the form is minimized and not already in the tray. The balloon shows for
        /// 5000 ms.
        /// </summary>
        public void HideForm()
        {
            if (WindowState == FormWindowState.Minimized && !DisplayNotifyIcon.Visible)
            {
                Hidding = true;
                Hide();
                DisplayNotifyIcon.BalloonTipTitle = Text;
                DisplayNotifyIcon.BalloonTipText = "La aplicación seguirá ejecutandose en segundo plano.";
                DisplayNotifyIcon.Visible = true;
                DisplayNotifyIcon.ShowBalloonTip(5000);
            }
        }

        /// <summary>
        /// Acts only when the form is in the tray, so the Activated event does nothing during
        /// normal use.
        /// </summary>
        public void ShowForm()
        {
            if (DisplayNotifyIcon.Visible)
            {
                Hidding = false;
                Show();
                WindowState = FormWindowState.Normal;
                DisplayNotifyIcon.Visible = false;
            }
        }

        /// <summary>
        /// Balloons appear only while the form is hidden to the tray. Any error from the icon is
        /// swallowed so that a pass is not interrupted.
        /// </summary>
        public void ShowNotify(string mssg)
        {
            try
            {
                if (DisplayNotifyIcon.Visible && Hidding)
                {
                    DisplayNotifyIcon.BalloonTipTitle = Text;
                    DisplayNotifyIcon.BalloonTipText = mssg;
                    DisplayNotifyIcon.ShowBalloonTip(5000);
                }
            }
            catch { }
        }

        /// <summary>
        /// Starts AuditaNET.exe from the startup folder through cmd.exe /C, in a hidden window,
        /// without waiting for it to finish. The arguments are the current user's escaped login and
        /// password, then "ANCO", 0, 1, the request number and BusquedaCancelado, in that order.
        /// </summary>
        public void LaunchDownload(int NumDocSolicitud)
        {
                Process process = new Process();
                process.StartInfo.FileName = @"cmd.exe";
                string parameters = string.Format(@"/C ""{0}\{1}"" {2} {3} {4} {5} {6} {7} {8}",
                    Application.StartupPath,
                    "AuditaNET.exe",
                    xANC510110.EscapeCmdArg(gUsuario.Login),
                    xANC510110.EscapeCmdArg(gUsuario.Password),
                    "ANCO",
                    0,
                    1,
                    NumDocSolicitud,
                    BusquedaCancelado
                    );

                process.StartInfo.Arguments = parameters;
                process.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                process.StartInfo.WorkingDirectory = Environment.CurrentDirectory;
                process.Start();
        }

        /// <summary>
        /// The order matters: the configuration must be loaded before SecondsToWait and LoadData,
        /// and the Tick handler must be attached before AutoStart can start the timer. Any failure
        /// is shown in a message box, and the cursor is always restored.
        /// </summary>
        private void xANC350011_Load(object sender, EventArgs e)
        {
            try
            {
                FormNameBarStaticItem.Caption = Name;
                Cursor = Cursors.WaitCursor;
                GralConfigInfo = GralConfigBAL.GetGeneralConfigInfo();
                // For example, a frequency of 5 minutes gives 300 seconds.
                SecondsToWait = GralConfigInfo.frecuenciaDescarga * 60;
                LoadData();
                VerifyTimer.Tick += VerifyTimer_Tick;
                if (AutoStart) StartBarButtonItem.PerformClick();
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("xANC350011_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// The caption doubles as the run state. Start arms VerifyTimer at 100 ms so the first pass
        /// begins almost at once. With no wait period the button is disabled instead of becoming
        /// Detener, since the run ends after one pass.
        /// </summary>
        private void StartBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (StartBarButtonItem.Caption == "Iniciar")
            {
                if (SecondsToWait > 0)
                {
                    StartBarButtonItem.Caption = "Detener";
                    StartBarButtonItem.LargeImageIndex = 1;
                }
                else 
                {
                    StartBarButtonItem.Enabled = false;
                }
                Processing = true;
                VerifyTimer.Interval = 100;
                VerifyTimer.Start();
            }
            else
            {
                // Stopping clears the countdown, restores the Iniciar caption and image, and
                // clears Processing so the form can close.
                WaitTimer.Stop();
                SetProgramMessage(string.Empty);
                StartBarButtonItem.Caption = "Iniciar";
                StartBarButtonItem.LargeImageIndex = 0;
                Processing = false;
                VerifyTimer.Stop();
            }
        }

        private void VerifyTimer_Tick(object sender, EventArgs e)
        {
            try
            {
                SetProgramMessage(string.Empty);
                // The 100 ms interval marks the first tick and is switched to the full period
                // here. For example, 300 s gives 300000 ms. With no wait period, the timer is
                // simply stopped inside ExecuteVerifyRequests.
                if (VerifyTimer.Interval == 100 && SecondsToWait > 0) VerifyTimer.Interval = (SecondsToWait * 1000);
                ExecuteVerifyRequests();
            }
            catch (Exception ex)
            {
                MessageBox.Show("VerifyTimer_Tick: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// For example, with ToProcessDate 225 s ahead the message reads "00 hrs 03 min 45 s". Only
        /// the Hours component is shown, so whole days do not appear.
        /// </summary>
        private void WaitTimer_Tick(object sender, EventArgs e)
        {
            if (SecondsToWait > 0)
            {
                TimeSpan ts = (ToProcessDate - DateTime.Now);
                string mssg = string.Format("La verificación iniciará en {0} hrs {1} min {2} s", string.Format("{0:00}", ts.Hours), string.Format("{0:00}", ts.Minutes), string.Format("{0:00}", ts.Seconds));
                SetProgramMessage(mssg);
            }
        }

        /// <summary>
        /// While a run is active, every close is cancelled, including one from the tray menu.
        /// </summary>
        private void xANC350011_FormClosing(object sender, FormClosingEventArgs e)
        {
            if(Processing)
            {
                MessageBox.Show("El proceso de verificación está ejecutándose, para salir primero debe detenerlo.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                e.Cancel = true;
            }
        }

        private void xANC350011_Activated(object sender, EventArgs e)
        {
            ShowForm();
        }

        private void DisplayNotifyIcon_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            ShowForm();
        }

        /// <summary>
        /// Minimizing hides the form to the tray only while a run is active; otherwise it minimizes
        /// normally.
        /// </summary>
        private void xANC350011_Resize(object sender, EventArgs e)
        {
            if (WindowState == FormWindowState.Minimized && Processing)
                HideForm();
        }

        private void AbrirToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ShowForm();
        }

        private void CerrarToolStripMenuItem_Click(object sender, EventArgs e)
        {
            Close();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The grid is grouped and sorted ascending by the request-type column. Only the date, id,
        /// RFC, status, verification count, result and type columns are visible. WaitTimer ticks
        /// every 1000 ms. The tray icon's menu offers Abrir and Cerrar.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC350011));
            this.OptionesGibbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.GeneralRibbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.StartBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.LargeImageCollection = new DevExpress.Utils.ImageCollection(this.components);
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.SolicitudGridControl = new DevExpress.XtraGrid.GridControl();
            this.SolicitudesGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.gridColumn1 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn2 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn3 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn4 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn5 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn6 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn7 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.DescEstatusGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.NumVerificacionesGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn8 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn9 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn10 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn11 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn12 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn13 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn14 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn15 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn16 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PrioridadGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.VerReporteGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCSolicitanteGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.IdGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CodEstatusGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MensajeGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TipoSolicitudGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn17 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.DisplayNotifyIcon = new System.Windows.Forms.NotifyIcon(this.components);
            this.DisplayContextMenuStrip = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.AbrirToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.CerrarToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.WaitTimer = new System.Windows.Forms.Timer(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudesGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            this.DisplayContextMenuStrip.SuspendLayout();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.StartBarButtonItem});
            this.RibbonControl.LargeImages = this.LargeImageCollection;
            this.RibbonControl.MaxItemId = 10;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.OptionesGibbonPage});
            this.RibbonControl.Size = new System.Drawing.Size(825, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.layoutControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(825, 438);
            // 
            // GeneralSmallImageCollection
            // 
            this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
            this.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
            // 
            // OptionesGibbonPage
            // 
            this.OptionesGibbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.GeneralRibbonPageGroup});
            this.OptionesGibbonPage.Name = "OptionesGibbonPage";
            this.OptionesGibbonPage.Text = "Opciones";
            // 
            // GeneralRibbonPageGroup
            // 
            this.GeneralRibbonPageGroup.ItemLinks.Add(this.StartBarButtonItem);
            this.GeneralRibbonPageGroup.Name = "GeneralRibbonPageGroup";
            this.GeneralRibbonPageGroup.Text = "General";
            // 
            // StartBarButtonItem
            // 
            this.StartBarButtonItem.Caption = "Iniciar";
            this.StartBarButtonItem.Id = 9;
            this.StartBarButtonItem.ImageOptions.LargeImageIndex = 0;
            this.StartBarButtonItem.Name = "StartBarButtonItem";
            this.StartBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.StartBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.StartBarButtonItem_ItemClick);
            // 
            // LargeImageCollection
            // 
            this.LargeImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("LargeImageCollection.ImageStream")));
            this.LargeImageCollection.Images.SetKeyName(0, "StartProcess.png");
            this.LargeImageCollection.Images.SetKeyName(1, "StopProcess.png");
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.SolicitudGridControl);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl1.Root = this.layoutControlGroup1;
            this.layoutControl1.Size = new System.Drawing.Size(825, 438);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // SolicitudGridControl
            // 
            this.SolicitudGridControl.Location = new System.Drawing.Point(12, 12);
            this.SolicitudGridControl.MainView = this.SolicitudesGridView;
            this.SolicitudGridControl.Name = "SolicitudGridControl";
            this.SolicitudGridControl.Size = new System.Drawing.Size(801, 414);
            this.SolicitudGridControl.TabIndex = 10;
            this.SolicitudGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.SolicitudesGridView});
            // 
            // SolicitudesGridView
            // 
            this.SolicitudesGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.gridColumn1,
            this.gridColumn2,
            this.gridColumn3,
            this.gridColumn4,
            this.gridColumn5,
            this.gridColumn6,
            this.gridColumn7,
            this.DescEstatusGridColumn,
            this.NumVerificacionesGridColumn,
            this.gridColumn8,
            this.gridColumn9,
            this.gridColumn10,
            this.gridColumn11,
            this.gridColumn12,
            this.gridColumn13,
            this.gridColumn14,
            this.gridColumn15,
            this.gridColumn16,
            this.PrioridadGridColumn,
            this.VerReporteGridColumn,
            this.RFCSolicitanteGridColumn,
            this.IdGridColumn,
            this.CodEstatusGridColumn,
            this.MensajeGridColumn,
            this.TipoSolicitudGridColumn,
            this.gridColumn17});
            this.SolicitudesGridView.GridControl = this.SolicitudGridControl;
            this.SolicitudesGridView.GroupCount = 1;
            this.SolicitudesGridView.Name = "SolicitudesGridView";
            this.SolicitudesGridView.OptionsView.ShowViewCaption = true;
            this.SolicitudesGridView.SortInfo.AddRange(new DevExpress.XtraGrid.Columns.GridColumnSortInfo[] {
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.gridColumn17, DevExpress.Data.ColumnSortOrder.Ascending)});
            this.SolicitudesGridView.ViewCaption = "Solicitudes de Descarga Enviadas";
            // 
            // gridColumn1
            // 
            this.gridColumn1.Caption = "Fecha Solicitud";
            this.gridColumn1.FieldName = "FechaSolicitud";
            this.gridColumn1.Name = "gridColumn1";
            this.gridColumn1.OptionsColumn.AllowEdit = false;
            this.gridColumn1.OptionsColumn.ReadOnly = true;
            this.gridColumn1.Visible = true;
            this.gridColumn1.VisibleIndex = 0;
            // 
            // gridColumn2
            // 
            this.gridColumn2.Caption = "Id Solicitud";
            this.gridColumn2.FieldName = "IdSolicitud";
            this.gridColumn2.Name = "gridColumn2";
            this.gridColumn2.OptionsColumn.AllowEdit = false;
            this.gridColumn2.OptionsColumn.ReadOnly = true;
            this.gridColumn2.Visible = true;
            this.gridColumn2.VisibleIndex = 1;
            // 
            // gridColumn3
            // 
            this.gridColumn3.Caption = "Fecha Inicial";
            this.gridColumn3.FieldName = "FechaInicial";
            this.gridColumn3.Name = "gridColumn3";
            this.gridColumn3.OptionsColumn.AllowEdit = false;
            this.gridColumn3.OptionsColumn.ReadOnly = true;
            this.gridColumn3.Visible = true;
            this.gridColumn3.VisibleIndex = 2;
            // 
            // gridColumn4
            // 
            this.gridColumn4.Caption = "Fecha Final";
            this.gridColumn4.FieldName = "FechaFinal";
            this.gridColumn4.Name = "gridColumn4";
            this.gridColumn4.OptionsColumn.AllowEdit = false;
            this.gridColumn4.OptionsColumn.ReadOnly = true;
            this.gridColumn4.Visible = true;
            this.gridColumn4.VisibleIndex = 3;
            // 
            // gridColumn5
            // 
            this.gridColumn5.Caption = "RFC Emisor";
            this.gridColumn5.FieldName = "RFCEmisor";
            this.gridColumn5.Name = "gridColumn5";
            this.gridColumn5.OptionsColumn.AllowEdit = false;
            this.gridColumn5.OptionsColumn.ReadOnly = true;
            this.gridColumn5.Visible = true;
            this.gridColumn5.VisibleIndex = 4;
            // 
            // gridColumn6
            // 
            this.gridColumn6.Caption = "RFC Receptor";
            this.gridColumn6.FieldName = "RFCReceptor";
            this.gridColumn6.Name = "gridColumn6";
            this.gridColumn6.OptionsColumn.AllowEdit = false;
            this.gridColumn6.OptionsColumn.ReadOnly = true;
            this.gridColumn6.Visible = true;
            this.gridColumn6.VisibleIndex = 5;
            // 
            // gridColumn7
            // 
            this.gridColumn7.Caption = "Estatus";
            this.gridColumn7.FieldName = "EstatusAuditaNET";
            this.gridColumn7.Name = "gridColumn7";
            this.gridColumn7.OptionsColumn.AllowEdit = false;
            this.gridColumn7.OptionsColumn.ReadOnly = true;
            this.gridColumn7.Visible = true;
            this.gridColumn7.VisibleIndex = 6;
            // 
            // DescEstatusGridColumn
            // 
            this.DescEstatusGridColumn.Caption = "Resultado";
            this.DescEstatusGridColumn.FieldName = "DescEstatusAuditaNET";
            this.DescEstatusGridColumn.Name = "DescEstatusGridColumn";
            this.DescEstatusGridColumn.OptionsColumn.AllowEdit = false;
            this.DescEstatusGridColumn.OptionsColumn.ReadOnly = true;
            this.DescEstatusGridColumn.Visible = true;
            this.DescEstatusGridColumn.VisibleIndex = 8;
            // 
            // NumVerificacionesGridColumn
            // 
            this.NumVerificacionesGridColumn.Caption = "Verificaciones";
            this.NumVerificacionesGridColumn.FieldName = "NumVerificaciones";
            this.NumVerificacionesGridColumn.Name = "NumVerificacionesGridColumn";
            this.NumVerificacionesGridColumn.OptionsColumn.AllowEdit = false;
            this.NumVerificacionesGridColumn.OptionsColumn.ReadOnly = true;
            this.NumVerificacionesGridColumn.Visible = true;
            this.NumVerificacionesGridColumn.VisibleIndex = 7;
            // 
            // gridColumn8
            // 
            this.gridColumn8.Caption = "Import Clients";
            this.gridColumn8.FieldName = "ImportClients";
            this.gridColumn8.Name = "gridColumn8";
            this.gridColumn8.OptionsColumn.AllowEdit = false;
            this.gridColumn8.OptionsColumn.ReadOnly = true;
            // 
            // gridColumn9
            // 
            this.gridColumn9.Caption = "Import Suppliers";
            this.gridColumn9.FieldName = "ImportSuppliers";
            this.gridColumn9.Name = "gridColumn9";
            this.gridColumn9.OptionsColumn.AllowEdit = false;
            this.gridColumn9.OptionsColumn.ReadOnly = true;
            // 
            // gridColumn10
            // 
            this.gridColumn10.Caption = "Import Products";
            this.gridColumn10.FieldName = "ImportProducts";
            this.gridColumn10.Name = "gridColumn10";
            this.gridColumn10.OptionsColumn.AllowEdit = false;
            this.gridColumn10.OptionsColumn.ReadOnly = true;
            // 
            // gridColumn11
            // 
            this.gridColumn11.Caption = "Import Employes";
            this.gridColumn11.FieldName = "ImportEmployes";
            this.gridColumn11.Name = "gridColumn11";
            this.gridColumn11.OptionsColumn.AllowEdit = false;
            this.gridColumn11.OptionsColumn.ReadOnly = true;
            // 
            // gridColumn12
            // 
            this.gridColumn12.Caption = "Import Suplier Product";
            this.gridColumn12.FieldName = "ImportSuplierProduct";
            this.gridColumn12.Name = "gridColumn12";
            this.gridColumn12.OptionsColumn.AllowEdit = false;
            this.gridColumn12.OptionsColumn.ReadOnly = true;
            // 
            // gridColumn13
            // 
            this.gridColumn13.Caption = "Import Employes Product";
            this.gridColumn13.FieldName = "ImportEmployesProduct";
            this.gridColumn13.Name = "gridColumn13";
            this.gridColumn13.OptionsColumn.AllowEdit = false;
            this.gridColumn13.OptionsColumn.ReadOnly = true;
            // 
            // gridColumn14
            // 
            this.gridColumn14.Caption = "Overwrite";
            this.gridColumn14.FieldName = "Overwrite";
            this.gridColumn14.Name = "gridColumn14";
            this.gridColumn14.OptionsColumn.AllowEdit = false;
            this.gridColumn14.OptionsColumn.ReadOnly = true;
            // 
            // gridColumn15
            // 
            this.gridColumn15.Caption = "Keep Files";
            this.gridColumn15.FieldName = "KeepFiles";
            this.gridColumn15.Name = "gridColumn15";
            this.gridColumn15.OptionsColumn.AllowEdit = false;
            this.gridColumn15.OptionsColumn.ReadOnly = true;
            // 
            // gridColumn16
            // 
            this.gridColumn16.Caption = "Numero CFDIs";
            this.gridColumn16.FieldName = "NumeroCFDIs";
            this.gridColumn16.Name = "gridColumn16";
            this.gridColumn16.OptionsColumn.AllowEdit = false;
            this.gridColumn16.OptionsColumn.ReadOnly = true;
            // 
            // PrioridadGridColumn
            // 
            this.PrioridadGridColumn.Caption = "Prioridad";
            this.PrioridadGridColumn.FieldName = "PrioridadEnCola";
            this.PrioridadGridColumn.Name = "PrioridadGridColumn";
            this.PrioridadGridColumn.OptionsColumn.AllowEdit = false;
            this.PrioridadGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // VerReporteGridColumn
            // 
            this.VerReporteGridColumn.Caption = "Ver Reporte";
            this.VerReporteGridColumn.FieldName = "VerReporte";
            this.VerReporteGridColumn.Name = "VerReporteGridColumn";
            this.VerReporteGridColumn.OptionsColumn.AllowEdit = false;
            this.VerReporteGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // RFCSolicitanteGridColumn
            // 
            this.RFCSolicitanteGridColumn.Caption = "RFC Solicitante";
            this.RFCSolicitanteGridColumn.FieldName = "RFCSolicitante";
            this.RFCSolicitanteGridColumn.Name = "RFCSolicitanteGridColumn";
            this.RFCSolicitanteGridColumn.OptionsColumn.AllowEdit = false;
            this.RFCSolicitanteGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // IdGridColumn
            // 
            this.IdGridColumn.Caption = "Id";
            this.IdGridColumn.FieldName = "Id";
            this.IdGridColumn.Name = "IdGridColumn";
            this.IdGridColumn.OptionsColumn.AllowEdit = false;
            this.IdGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // CodEstatusGridColumn
            // 
            this.CodEstatusGridColumn.Caption = "CodEstatus";
            this.CodEstatusGridColumn.FieldName = "CodEstatus";
            this.CodEstatusGridColumn.Name = "CodEstatusGridColumn";
            this.CodEstatusGridColumn.OptionsColumn.AllowEdit = false;
            this.CodEstatusGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // MensajeGridColumn
            // 
            this.MensajeGridColumn.Caption = "Mensaje";
            this.MensajeGridColumn.FieldName = "Mensaje";
            this.MensajeGridColumn.Name = "MensajeGridColumn";
            this.MensajeGridColumn.OptionsColumn.AllowEdit = false;
            this.MensajeGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // TipoSolicitudGridColumn
            // 
            this.TipoSolicitudGridColumn.Caption = "Tipo Solicitud ";
            this.TipoSolicitudGridColumn.FieldName = "TipoSolicitud";
            this.TipoSolicitudGridColumn.Name = "TipoSolicitudGridColumn";
            this.TipoSolicitudGridColumn.OptionsColumn.AllowEdit = false;
            this.TipoSolicitudGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // gridColumn17
            // 
            this.gridColumn17.Caption = "Tipo de Solicitud";
            this.gridColumn17.FieldName = "TipoSolicitud";
            this.gridColumn17.Name = "gridColumn17";
            this.gridColumn17.Visible = true;
            this.gridColumn17.VisibleIndex = 9;
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem2});
            this.layoutControlGroup1.Name = "layoutControlGroup1";
            this.layoutControlGroup1.Size = new System.Drawing.Size(825, 438);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.SolicitudGridControl;
            this.layoutControlItem2.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(805, 418);
            this.layoutControlItem2.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem2.TextVisible = false;
            // 
            // DisplayNotifyIcon
            // 
            this.DisplayNotifyIcon.ContextMenuStrip = this.DisplayContextMenuStrip;
            this.DisplayNotifyIcon.Icon = ((System.Drawing.Icon)(resources.GetObject("DisplayNotifyIcon.Icon")));
            this.DisplayNotifyIcon.Text = "Monitor de Solicitudes [SWSAT]";
            this.DisplayNotifyIcon.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.DisplayNotifyIcon_MouseDoubleClick);
            // 
            // DisplayContextMenuStrip
            // 
            this.DisplayContextMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.AbrirToolStripMenuItem,
            this.CerrarToolStripMenuItem});
            this.DisplayContextMenuStrip.Name = "ContextMenuStrip1";
            this.DisplayContextMenuStrip.Size = new System.Drawing.Size(107, 48);
            // 
            // AbrirToolStripMenuItem
            // 
            this.AbrirToolStripMenuItem.Name = "AbrirToolStripMenuItem";
            this.AbrirToolStripMenuItem.Size = new System.Drawing.Size(106, 22);
            this.AbrirToolStripMenuItem.Text = "&Abrir";
            this.AbrirToolStripMenuItem.Click += new System.EventHandler(this.AbrirToolStripMenuItem_Click);
            // 
            // CerrarToolStripMenuItem
            // 
            this.CerrarToolStripMenuItem.Name = "CerrarToolStripMenuItem";
            this.CerrarToolStripMenuItem.Size = new System.Drawing.Size(106, 22);
            this.CerrarToolStripMenuItem.Text = "&Cerrar";
            this.CerrarToolStripMenuItem.Click += new System.EventHandler(this.CerrarToolStripMenuItem_Click);
            // 
            // WaitTimer
            // 
            this.WaitTimer.Interval = 1000;
            this.WaitTimer.Tick += new System.EventHandler(this.WaitTimer_Tick);
            // 
            // xANC350011
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(825, 599);
            this.Name = "xANC350011";
            this.Text = "Monitor de Solicitudes WS Meta [SWSAT]";
            this.Activated += new System.EventHandler(this.xANC350011_Activated);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.xANC350011_FormClosing);
            this.Load += new System.EventHandler(this.xANC350011_Load);
            this.Resize += new System.EventHandler(this.xANC350011_Resize);
            this.Controls.SetChildIndex(this.RibbonControl, 0);
            this.Controls.SetChildIndex(this.ClientPanel, 0);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudesGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            this.DisplayContextMenuStrip.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
