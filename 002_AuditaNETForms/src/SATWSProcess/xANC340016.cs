/*
 * Builds and sends one CFDI request per UUID through CLS_SATWS_Peticiones for the company's RFC
 * over a date range, then lists stored requests in a grid. Load must run first: it reads the
 * company and general configuration into fields that validation, the metadata query and the
 * request objects all dereference, and in auto mode it fills the filters from ParameterList and
 * clicks Submit itself. Submit validates the form, checks per-day counts, gets UUIDs from the
 * metadata table or a typed list, and sends each one. Accepted requests are saved locally and on
 * the server, and a separate monitor process may be started. Handlers share the inherited
 * bEnableEvents flag as a re-entry guard and share one lazily created splash wait form for
 * progress text.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml.Linq;
using ConnectorSATCore.BusinessLayer;
using DevExpress.XtraBars;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.MonitorSAT;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using DevExpress.XtraEditors.Controls;
using System.Data;


namespace AuditaNET.Forms.SATWSProcess
{
    /// <summary>
    /// Ribbon form whose client panel holds the date and type filters, the import options and the
    /// request grid; every step runs on the UI thread, and the splash wait form is the only
    /// progress feedback during long sends.
    /// </summary>
    public class xANC340016 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Loaded once in Load and required there; its Rfc fills the RFC edits, is compared in both
        /// validators and is escaped into the metadata query.
        /// </summary>
        private CLS_CompaniaInfo CompanyInfo;
        /// <summary>
        /// Loaded in Load and rejected there when null or when Id is not positive; supplies the
        /// default checkbox states, ForceAnalysis and the monitor mode.
        /// </summary>
        private CLS_GeneralConfig_Info GeneralConfigInfo;
        /// <summary>
        /// Set only in auto mode, from ParameterList[7] or to 0 when that entry is absent, and
        /// passed as the last command-line argument by LaunchVerifyForm.
        /// </summary>
        private int BusquedaCancelado;
        private DevExpress.XtraSplashScreen.SplashScreenManager splash;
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
        private DevExpress.XtraEditors.TextEdit UUIDTextEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem20;
        private DevExpress.XtraEditors.CheckEdit GlobalesCheckEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem19;

        /// <summary>
        /// Used only in Load to read the company record.
        /// </summary>
        private CLS_CompaniaBAL CompanyBAL = new CLS_CompaniaBAL();
        private System.ComponentModel.IContainer components = null;

        public xANC340016()
        {
            InitializeComponent();
        }


        /// <summary>
        /// Rebinds the grid to requests fetched by status; called from Load, from the finally block
        /// of Submit and from the Actualizar button.
        /// </summary>
        private void LoadData()
        {
            CLS_Solicitud_BAL satWSSolicitudBAL = new CLS_Solicitud_BAL();
            // Only requests whose status is one of these two values are listed; any other status
            // never appears in the grid.
            int[] items = { 1, 15 };
            var lst = satWSSolicitudBAL.GetEntityObjectByEstatus(items);
            SolicitudGridControl.DataSource = lst;
            SolicitudGridControl.RefreshDataSource();
        }

        /// <summary>
        /// Each check below overwrites msg, so when several fail only the message of the last
        /// failing check is shown, for example empty RFCs plus no type selected shows only the type
        /// message.
        /// </summary>
        private bool IsFormValid()
        {
            string msg = string.Empty;
            if (string.IsNullOrEmpty(Convert.ToString(InicialDateEdit.EditValue)))
                msg = "Falta capturar la fecha inicial";
            if (string.IsNullOrEmpty(Convert.ToString(FinalDateEdit.EditValue)))
                msg = "Falta capturar la fecha final";
            // DateTime.Compare returns a positive value only when the initial date is later, so
            // equal dates pass and allow a one-day request.
            if (DateTime.Compare(InicialDateEdit.DateTime, FinalDateEdit.DateTime) > 0)
                msg = "La fecha inicial debe ser menor a la final";
            // Exact string comparison with the company RFC; because the RFC edits are read-only
            // and filled only from CompanyInfo.Rfc, this normally fails only when no type has been
            // chosen.
            if (EmisorTextEdit.Text != CompanyInfo.Rfc && ReceptorTextEdit.Text != CompanyInfo.Rfc)
                msg = "Al menos un RFC especificado debe corresponder a la empresa";
            if (string.IsNullOrEmpty(EmisorTextEdit.Text) && string.IsNullOrEmpty(ReceptorTextEdit.Text))
                msg = "Falta capturar el RFC de Emisor o RFC Receptor (al menos debe especificar uno)";
            if (TypeRadioGroup.SelectedIndex == -1)
                msg = "Seleccione el tipo de comprobante";

            if (!string.IsNullOrEmpty(msg))
                MessageBox.Show(msg, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);

            // True only when every check passed, so the caller can chain IsRankValid after it with
            // short-circuit evaluation.
            return string.IsNullOrEmpty(msg);
        }

        /// <summary>
        /// Checks per-day analysis results for the selected range before sending; returns false
        /// when any day lacks a stored count, when the user declines the over-500 warning, or when
        /// the counted total exceeds 200000.
        /// </summary>
        private bool IsRankValid()
        {
            // With ForceAnalysis off the whole range check is skipped and sending is always
            // allowed.
            if (!GeneralConfigInfo.ForceAnalysis) return true;

            CLS_SatCfdiDiario_BAL satCfdiBAL = new CLS_SatCfdiDiario_BAL();
            // Static helper that supplies the list of days to walk; each entry is matched against
            // the stored records by its date alone.
            var fullDays = CLS_SatCfdiDiario_BAL.GetDaysFromRank(InicialDateEdit.DateTime, FinalDateEdit.DateTime);
            // Stored per-day records for the range, of both types; the loop picks the right type
            // per day.
            var days = satCfdiBAL.GetEntityObjectByRank(InicialDateEdit.DateTime, FinalDateEdit.DateTime);

            string diasSinAnalizar = string.Empty;
            string diaCon500PlusEnUnSegundo = string.Empty;
            int totalEnElRango = 0;

            // The emitted type is chosen when the Emisor edit holds the company RFC, otherwise the
            // received type is used.
            bool IsInvoice = (this.CompanyInfo.Rfc == this.EmisorTextEdit.Text);

            foreach (CLS_SatCfdiDiarioInfo iDay in fullDays)
            {
                // Dates are compared as yyyy-MM-dd strings so time-of-day parts never prevent a
                // match; if several records match, Find returns the first.
                CLS_SatCfdiDiarioInfo day =
                    days.Find(x => x.TipoComprobante == (IsInvoice ? CLS_SatCfdiDiarioInfo.Tipo.Emitidos : CLS_SatCfdiDiarioInfo.Tipo.Recibidos) && x.Fecha.ToString("yyyy-MM-dd") == iDay.Fecha.ToString("yyyy-MM-dd"));

                if (day != null)
                {
                    // Example: three matched days with 50000, 80000 and 90000 give 220000, which
                    // later fails the 200000 limit.
                    totalEnElRango += day.Cantidad;

                    // Days flagged this way are collected into a comma list for a Yes/No warning
                    // rather than a hard stop.
                    if (day.MasQuinientos)
                    {
                        diaCon500PlusEnUnSegundo +=
                            string.IsNullOrEmpty(diaCon500PlusEnUnSegundo)
                                  ? iDay.Fecha.ToString("yyyy-MM-dd")
                                  : string.Format(",{0}", iDay.Fecha.ToString("yyyy-MM-dd"));
                    }
                }
                else // No se tiene una cantidad en Metadatos
                {
                    // Builds a comma-separated list with no leading comma, since the first date is
                    // appended without the separator.
                    diasSinAnalizar +=
                        string.IsNullOrEmpty(diasSinAnalizar)
                              ? iDay.Fecha.ToString("yyyy-MM-dd")
                              : string.Format(",{0}", iDay.Fecha.ToString("yyyy-MM-dd"));
                }
            }

            // Any day without a stored record blocks the request outright, before the over-500
            // warning is considered.
            if (!string.IsNullOrEmpty(diasSinAnalizar))
            {
                MessageBox.Show("No puede continuar.\nLos siguientes días no han sido analizados previamente: \n" + diasSinAnalizar + "\nSe requiere ejecutar el proceso de análisis.",
                                    "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                return false;
            }

            // Only reached when every day had a record.
            if(!string.IsNullOrEmpty(diaCon500PlusEnUnSegundo))
            {
                var msg = $"ADVERTENCIA.{Environment.NewLine}Fechas encontradas con más de 500 en un segundo: {diaCon500PlusEnUnSegundo} {Environment.NewLine}No se pudo determinar con exactidud de la cantidad de comprobantes. {Environment.NewLine}¿Realmente desea continuar?";

                // Anything but Yes, including closing the box, cancels the send.
                if (MessageBox.Show(msg, "Advertencia", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) != System.Windows.Forms.DialogResult.Yes)
                    return false;
            }

            // Over the limit, the message is stored in diasSinAnalizar so the final return below
            // becomes false; at this point that variable was still empty.
            if (totalEnElRango > 200000)
            {
                diasSinAnalizar = "No puede continuar.\nNo se puede realizar esta solicitud con este rango, porque regresará más de 200,000 comprobantes. \nIntente buscar por rangos menores.";
                MessageBox.Show(diasSinAnalizar, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }


            // True only when no blocking message was set; the warning path has already returned if
            // the user declined.
            return string.IsNullOrEmpty(diasSinAnalizar);
        }

        /// <summary>
        /// Resets dates to today and clears both RFCs; setting the index to -1 fires
        /// TypeRadioGroup_SelectedIndexChanged, which changes nothing for -1, and the option
        /// checkboxes keep their state.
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
        /// Starts AuditaNET.exe hidden with the current login and a form code so request checks can
        /// continue outside this form; called only when at least one request was accepted.
        /// </summary>
        private void LaunchVerifyForm()
        {
            // Default form code, replaced below when the monitor configuration lists the current
            // project.
            string codForm = "ANFB";

            // When the configuration file is absent the default code is kept; int.Parse below
            // throws FormatException if CONFIG.ProjectCode is not numeric.
            if (System.IO.File.Exists(Properties.Resources.MonitorConfigFileName))
            {
                var monitor = MonitorSAT.LoadFromFile(Properties.Resources.MonitorConfigFileName);
                if (monitor.Proyectos.Exists(x => x.IdProyecto == int.Parse(CONFIG.ProjectCode)))
                    codForm = "ANCZ";
            }

            // Nothing is launched unless the general configuration sets the monitor to automatic.
            if (this.GeneralConfigInfo.MonitorAutomatico == CLS_GeneralConfig_Info.TipoMonitor.Automatico)
            {
                var BAL = new CLS_PermissionBAL();
                var permisos = BAL.GetUserPermissionsOverAuditaNet();
                // A null permission array ends the method silently.
                if (permisos == null) return;

                // The process is started only when this entry of the permission array is true.
                if (permisos[6])
                {
                    // Ejecutamos la ventana con los detalles
                    System.Diagnostics.Process process = new System.Diagnostics.Process();
                    process.StartInfo.FileName = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "AuditaNET.exe");
                    // Login and password are quoted so values with spaces stay single arguments;
                    // the remaining values are form code, 1, 1 and BusquedaCancelado, for example
                    // "user" "pw" ANFB 1 1 0.
                    var args = string.Format("\"{0}\" \"{1}\" {2} {3} {4} {5}",
                        LORVAVEX.EVRERA.GLOBAL.gUsuario.Login, LORVAVEX.EVRERA.GLOBAL.gUsuario.Password,
                        codForm, 1, 1, this.BusquedaCancelado);

                    process.StartInfo.Arguments = args;
                    // The child process is not awaited; Dispose on the next lines only releases
                    // this Process object's handle, and the started program keeps running.
                    process.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden;  // Hace la ventana invisible para el usuario.
                    process.StartInfo.WorkingDirectory = Environment.CurrentDirectory;
                    process.Start();
                    process.Dispose();
                }
            }
        }
        public bool dontOpenMonitor { get; set; }

        /// <summary>
        /// When true, Load fills the filters from ParameterList and clicks Submit, and Submit
        /// closes the form once it finishes.
        /// </summary>
        public bool IsAuto { get; set; }

        /// <summary>
        /// Creates the wait form on first use, shows it if hidden and only updates its texts on
        /// later calls, so it can be called repeatedly inside the send loop.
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
        /// Closes and disposes the wait form and clears the field, so a later MessageToSplash
        /// creates a new one and a second CloseSplash does nothing.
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
        /// Asks the server whether a request with the same dates, RFCs and type exists; returns
        /// true and fills Id, Estatus and IdSolicitudSAT when the returned Value is positive, false
        /// for zero or negative.
        /// </summary>
        private bool ExistRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo,
            ref int Id, ref string Estatus, ref string IdSolicitudSAT)
        {
            try
            {
                Dictionary<string, string> param = new Dictionary<string, string>();
                // The H specifier writes the hour without a leading zero, so nine o'clock appears
                // as 9:00:00.
                param.Add("InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd H:mm:ss"));
                param.Add("FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd H:mm:ss"));
                param.Add("RFCRequest", SATWSSolicitudInfo.RFCSolicitante);
                param.Add("RFCSender", SATWSSolicitudInfo.RFCEmisor);
                param.Add("RFCReceiver", SATWSSolicitudInfo.RFCReceptor);
                param.Add("RequestType", SATWSSolicitudInfo.TipoSolicitud);

                AuditaNET.Classes.CLS_RequestService clsRS = new AuditaNET.Classes.CLS_RequestService();

                XDocument xdoc = clsRS.CreateXML_Call("Solicitud", param);

                XDocument respDoc = clsRS.GetRequestSAT(xdoc);

                // All three values come from the Result element under Response/Answer; Message is
                // read but not used in the decision.
                var value = clsRS.GetValueAttrib(respDoc, "Response", "Answer", "Result", "Value");
                var message = clsRS.GetValueAttrib(respDoc, "Response", "Answer", "Result", "Message");
                var comment = clsRS.GetValueAttrib(respDoc, "Response", "Answer", "Result", "Comments");

                // A non-empty Comments value is treated as a server error and thrown to the
                // caller.
                if (!string.IsNullOrEmpty(comment))
                    throw new Exception(comment);
                else
                {
                    // Convert.ToInt32 returns 0 for a null Value, which yields false, and throws
                    // for non-numeric text.
                    if (Convert.ToInt32(value) > 0)
                    {
                        Id = Convert.ToInt32(value);
                        Estatus = clsRS.GetValueAttrib(respDoc, "Response", "Entities", "Entity", "StatusSAT");
                        IdSolicitudSAT = clsRS.GetValueAttrib(respDoc, "Response", "Entities", "Entity", "IdRequestSAT");
                        return true;
                    }
                    else
                        return false;
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Sends the accepted request to the server and returns the integer Value of the reply; any
        /// failure, including a non-empty Comments value, is reported as -1.
        /// </summary>
        private int SaveRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {
                Dictionary<string, string> param = new Dictionary<string, string>();
                param.Add("InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd H:mm:ss"));
                param.Add("FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd H:mm:ss"));
                param.Add("RFCRequest", SATWSSolicitudInfo.RFCSolicitante);
                param.Add("RFCSender", SATWSSolicitudInfo.RFCEmisor);
                param.Add("RFCReceiver", SATWSSolicitudInfo.RFCReceptor);
                param.Add("RequestType", SATWSSolicitudInfo.TipoSolicitud);
                // Unlike the existence query, the save call also carries the request id set on the
                // request object after the send.
                param.Add("IdRequestSAT", SATWSSolicitudInfo.IdSolicitud);
                // The server record is always written with this fixed status text, because the
                // caller saves only requests whose CodEstatus was "5000".
                param.Add("StatusSAT", "Aceptada");
                // Id 0 is sent with every save.
                param.Add("Id", "0");

                AuditaNET.Classes.CLS_RequestService clsRS = new AuditaNET.Classes.CLS_RequestService();

                XDocument xdoc = clsRS.CreateXML_Call("Solicitud", param);

                XDocument respDoc = clsRS.SaveRequestSAT(xdoc);
                var value = clsRS.GetValueAttrib(respDoc, "Response", "Answer", "Result", "Value");
                var message = clsRS.GetValueAttrib(respDoc, "Response", "Answer", "Result", "Message");
                var comment = clsRS.GetValueAttrib(respDoc, "Response", "Answer", "Result", "Comments");

                // The exception thrown here is caught below, so a server comment becomes the same
                // -1 as a network failure.
                if (!string.IsNullOrEmpty(comment))
                    throw new Exception(comment);
                else
                    return Convert.ToInt32(value);
            }
            catch (Exception)
            {
                // The caller treats a negative result as a save error but still counts the request
                // as accepted.
                return -1;
            }
        }

        /// <summary>
        /// Positional auto-mode arguments: 0 and 1 dates, 2 type ("0" emitted, "1" received), 3
        /// overwrite, 4 keep XML, 5 day offset, 6 range end mode, 7 optional BusquedaCancelado.
        /// </summary>
        public List<string> ParameterList { get; set; }
        /// <summary>
        /// Any exception here, including missing company or configuration, shows its message and
        /// closes the form; the finally block restores the cursor either way.
        /// </summary>
        private void xANC340016_Load(object sender, EventArgs e)
        {
            try
            {
                this.FormNameBarStaticItem.Caption = this.Name;
                this.Cursor = Cursors.WaitCursor;
                InicialDateEdit.DateTime = DateTime.Today;
                FinalDateEdit.DateTime = DateTime.Today;

                // Must come before LoadData and the configuration read, because the label and
                // every later RFC comparison dereference CompanyInfo.
                CompanyInfo = CompanyBAL.GetCompaniaInfo();
                if (CompanyInfo == null)
                    throw new Exception("Falta configurar los datos de la empresa");

                SolicitanteLabelControl.Text = string.Format("{0} - {1}", CompanyInfo.Rfc, CompanyInfo.RazonSocial);
                // The grid is filled before the configuration is validated, so it shows data even
                // if the form then closes.
                LoadData(); //Cargar info desde la BD

                var BAL = new CLS_GeneralConfig_BAL();
                GeneralConfigInfo = BAL.GetGeneralConfigInfo();

                // A configuration record that exists but has a non-positive Id counts as not
                // saved.
                bool isValid = true;
                if (GeneralConfigInfo == null) isValid = false;
                else if (GeneralConfigInfo.Id <= 0) isValid = false;
                if (!isValid) throw new Exception("Falta guardar la configuración general");

                // Defaults for the import options come from the general configuration; the user
                // can change them before sending.
                ClientescheckEdit.Checked = GeneralConfigInfo.AutoImmportClient;
                ProovedorescheckEdit.Checked = GeneralConfigInfo.AutoImmportSupplier;
                TrabajadorescheckEdit.Checked = GeneralConfigInfo.AutoImmportTrabajador;
                ProductoscheckEdit.Checked = GeneralConfigInfo.AutoImmportProduct;
                ProvProdcheckEdit.Checked = GeneralConfigInfo.AutoImportSupplierProduct;
                TrabProcheckEdit.Checked = GeneralConfigInfo.AutoImportTrabajadorProduct;
                VisualizarcheckEdit.Checked = GeneralConfigInfo.VisualizarInmediatamente;

                // Auto mode sets the same fields a user would, then clicks Submit, so the same
                // validation applies.
                if (this.IsAuto)
                {
                    // Convert.ToDateTime throws for unparsable text, which lands in the catch and
                    // closes the form.
                    InicialDateEdit.DateTime = Convert.ToDateTime(ParameterList[0]);
                    FinalDateEdit.DateTime = Convert.ToDateTime(ParameterList[1]);
                    // Setting SelectedIndex also fires TypeRadioGroup_SelectedIndexChanged, which
                    // writes the same RFC and clears the other edit; any value other than "0" or
                    // "1" leaves the type unselected, so IsFormValid will reject it.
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
                    // Only the exact string "1" checks the box; anything else leaves it unchecked.
                    SobrescribirCompcheckEdit.Checked = ParameterList[3] == "1";
                    MantenerXMLcheckEdit.Checked = ParameterList[4] == "1";

                    // A positive offset replaces the initial date from entry 0 with today minus
                    // that many days; zero or negative keeps the dates from entries 0 and 1.
                    if (Convert.ToInt32(ParameterList[5]) > 0)
                    {
                        InicialDateEdit.DateTime = DateTime.Today.AddDays(Convert.ToInt32(ParameterList[5]) * -1);
                        // Example with offset 3: "1" gives a single day three days ago, "0" gives
                        // three days ago through yesterday, and any other value keeps the final
                        // date from entry 1.
                        if (ParameterList[6] == "1")
                            FinalDateEdit.DateTime = InicialDateEdit.DateTime;
                        else if (ParameterList[6] == "0")
                            FinalDateEdit.DateTime = DateTime.Today.AddDays(-1);
                    }
                    // Entry 7 is optional, so older seven-entry parameter lists still work.
                    if (ParameterList.Count > 7)
                        this.BusquedaCancelado = Convert.ToInt32(ParameterList[7]);
                    else
                        this.BusquedaCancelado = 0;

                    // Runs SubmitBarButtonItem_ItemClick synchronously; that handler closes the
                    // form in its finally block because IsAuto is true.
                    SubmitBarButtonItem.PerformClick();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("xANC340016_Load: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                this.Close();
            }
            finally
            {
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Sends one request per UUID and keeps counts: cntOk for accepted requests and cntErrores
        /// for send or server-save failures, with the messages collected in errores.
        /// </summary>
        private void SubmitBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            int cntOk = 0;
            int cntErrores = 0;
            List<string> errores = new List<string>();
            // Inicia proceso de solicitud.
            try
            {
                this.Cursor = Cursors.WaitCursor;
                MessageToSplash("Enviando solicitud", string.Empty);

                // Re-entry guard shared with the other ribbon handlers; if it is already false
                // nothing is sent, yet the finally block still clears the form and re-enables
                // events.
                if (bEnableEvents)
                {
                    bEnableEvents = false;

                    MessageToSplash("Enviando solicitud", "Validando datos ingresados");
                    // IsRankValid runs only when IsFormValid passed, so the rank messages never
                    // appear alongside form errors.
                    if (IsFormValid() && IsRankValid())
                    {
                        //Solicitamos cada uno de los registros de las fechas seleccionadas sólo del RFC solicitado, de todos los registros sean emitidos, recibidos o globales
                        int idx = 0;

                        // Si el TextBox está vacío, se buscara por fechas
                        DataTable dt = string.IsNullOrEmpty(UUIDTextEdit.Text) ? GetRfcAndFhaEmision(InicialDateEdit.DateTime, FinalDateEdit.DateTime) : GetListUUIDs(UUIDTextEdit.Text);

                        // Null means the metadata query found no UUIDs; a typed UUID list always
                        // yields at least one row.
                        if (dt != null)
                        {
                            foreach (DataRow Row in dt.Rows)
                            {
                                // One-based position used only in the progress text.
                                idx++;

                                CLS_Solicitud_BAL satWSSolicitudBAL = new CLS_Solicitud_BAL();

                                // Progress reads total first, then position, for example "Enviando
                                // 10/ 3" on the third of ten rows.
                                MessageToSplash(string.Format("Enviando {0}/ {1}", dt.Rows.Count, idx), string.Format("Error {0}", cntErrores));

                                //Crear objeto con los datos para la petición
                                CLS_SolicitudInfo SATWSSolicitudInfo = new CLS_SolicitudInfo
                                {
                                    FechaSolicitud = DateTime.Now,
                                    FechaInicial = InicialDateEdit.DateTime,
                                    FechaFinal = Convert.ToDateTime(FinalDateEdit.DateTime.AddDays(1)).AddSeconds(-1),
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

                                var BAL = new CLS_SatCfdiDiario_BAL();
                                var analyticLst = BAL.GetEntityObjectByRankStatus(SATWSSolicitudInfo.FechaInicial, SATWSSolicitudInfo.FechaFinal, this.TypeRadioGroup.SelectedIndex);

                                MessageToSplash(string.Format("Enviando {0}/ {1}", dt.Rows.Count, idx), string.Format("Error {0}", cntErrores));

                                MessageToSplash(string.Format("Enviando {0}/ {1}", dt.Rows.Count, idx), string.Format("Error {0}", cntErrores));

                                // A non-empty return is an error text; an empty return means the
                                // request object now carries the send result in CodEstatus.
                                string result = ExecEnviarSolicitud(ref SATWSSolicitudInfo, Row["UUID"].ToString());

                                if (!string.IsNullOrEmpty(result))
                                {
                                    cntErrores++;
                                    errores.Add(string.Format("{0}: {1}", Row["UUID"], result));
                                    // More than 300 errors aborts the loop by throwing, so the
                                    // catch shows only this last error and the collected list is
                                    // not shown.
                                    if (cntErrores > 300)
                                    {
                                        throw new Exception(result);
                                    }
                                }
                                else
                                {
                                    // Only requests with CodEstatus "5000" are saved; any other
                                    // status is skipped without being counted as ok or as an
                                    // error.
                                    if (SATWSSolicitudInfo.CodEstatus == "5000")
                                    {
                                        SATWSSolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.Aceptada;

                                        MessageToSplash(string.Format("Enviando {0}/ {1}", dt.Rows.Count, idx), string.Format("Error {0}", cntErrores));

                                        // The local save must come first because its returned Id
                                        // is stored on the object before the daily counts and the
                                        // server copy are updated.
                                        SATWSSolicitudInfo.Id = satWSSolicitudBAL.Save(SATWSSolicitudInfo);

                                        var satcfdidiarioBAL = new CLS_SatCfdiDiario_BAL();
                                        satcfdidiarioBAL.ActualizarPorSolicitud(SATWSSolicitudInfo);

                                        MessageToSplash(string.Format("Enviando {0}/ {1}", dt.Rows.Count, idx), string.Format("Error {0}", cntErrores));

                                        // A server save failure is listed as an error, but the
                                        // request is still counted in cntOk since it was saved
                                        // locally.
                                        if (SaveRequestOnServer(SATWSSolicitudInfo) < 0)
                                        {
                                            cntErrores++;
                                            errores.Add(string.Format("{0}: No se pudo guardar la solicitud en el servidor", Row["UUID"]));
                                        }

                                        cntOk++;
                                    }
                                    else
                                        continue;
                                }
                            }

                            // The error list is shown only after the whole loop, and the splash is
                            // closed first so the message box is not hidden behind it.
                            if (errores.Count > 0)
                            {
                                CloseSplash();
                                MessageBox.Show(string.Format("Solicitudes con error: {0}{1}{2}", cntErrores, Environment.NewLine, string.Join(Environment.NewLine, errores)), "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                            }
                        }
                        else
                        {
                            MessageBox.Show("No se encontraron Registros para las Solicitudes");
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Exceptions from validation, the query, the send or the 300-error limit all end
                // here.
                CloseSplash();
                MessageBox.Show("SubmitBarButtonItem_ItemClick: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            finally
            {
                CloseSplash();

                // The finally block runs in every case, even when validation failed, so the
                // filters are reset after any Submit click.
                this.ClearControls();
                //Abre la ventana de monitor para que comiencen las verificaciones en automático
                if (cntOk > 0) LaunchVerifyForm();

                // The grid is reloaded so newly saved requests appear.
                LoadData(); //Cargar info desde la BD
                this.Cursor = Cursors.Default;
                // Re-enabled unconditionally, which also releases the guard if an exception
                // interrupted the loop.
                bEnableEvents = true;

                CloseSplash();

                // Auto mode closes the form once the single automatic run is done.
                if (this.IsAuto)
                    this.Close();
            }
        }

        /// <summary>
        /// Builds the certificate from the generated or existing PFX and sends one request limited
        /// to the given UUID; errors are rethrown with the method name prefixed.
        /// </summary>
        private string ExecEnviarSolicitud(ref CLS_SolicitudInfo SATWSSolicitudInfo, string UUID)
        {
            try
            {
                Certificado cert = new Certificado();
                // The path from GetOrCreatePFX and the class-level PasswordPfx are the only inputs
                // for the certificate.
                var path = AuditaNET.Classes.CLS_SATWSProcess.GetOrCreatePFX();
                cert.FullNamePFX = path;
                cert.PasswordPfx = AuditaNET.Classes.CLS_SATWSProcess.PasswordPfx;

                CLS_SATWS_Peticiones satWS = new CLS_SATWS_Peticiones(cert.FullNamePFX, cert.PasswordPfx, "");

                // The caller reads CodEstatus from this same SATWSSolicitudInfo after the call and
                // saves the request only when it equals "5000".
                return satWS.SendRequestWSSATNew(
                    SATWSSolicitudInfo,
                    ConnectorSATCore.Requester.TipoDescargaMasivaTerceros.CFDI,
                    CLS_SATWS_Peticiones.Estado_Comprobante.Vigente,
                    CLS_SATWS_Peticiones.Complemento.Todos,
                    UUID);
            }
            catch (Exception ex)
            {
                // Rewraps the message only; the stack of the inner exception is not kept in the
                // new exception.
                throw new Exception(string.Format("ExecEnviarSolicitud: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Returns the distinct UUIDs from DBMetadatos in the date range for the company's side of
        /// the exchange that have no row in gMaestraSAT yet, or null when none match.
        /// </summary>
        private DataTable GetRfcAndFhaEmision(DateTime FhaIni, DateTime FhaFin)
        {
            try
            {
                // Single quotes are doubled because the RFC is placed inside quoted SQL literals
                // below.
                string rfc = (CompanyInfo.Rfc ?? string.Empty).Replace("'", "''");
                string cadena_cfdobjects = "";
                // The emitted side is chosen when the Emisor edit holds the company RFC, matching
                // how IsRankValid picks the type.
                if (EmisorTextEdit.Text == CompanyInfo.Rfc)
                {
                    // When GlobalesCheckEdit (captioned Agregar Globales) is unchecked, rows with
                    // this fixed receptor RFC are excluded; checking it includes them.
                    if (!GlobalesCheckEdit.Checked)
                        cadena_cfdobjects = " and RFCReceptor <> 'XAXX010101000' ";
                    cadena_cfdobjects += " AND M.RfcEmisor = '" + rfc + "' ";
                }
                else
                {
                    // On the received side only status 1 rows are kept, and documents the company
                    // issued to itself are excluded by requiring a different emitter.
                    cadena_cfdobjects += " and M.Estatus =1 "
                                      + " AND M.RfcReceptor = '" + rfc + "' "
                                     + " AND M.RfcEmisor <> '" + rfc + "' AND ISNULL(Estatus, 1) = 1 ";
                }

                string cadena = "select  ltrim(rtrim(UUID)) as 'UUID'   " + Environment.NewLine;
                cadena += " FROM DBMetadatos M ";
                // The left join combined with the IS NULL test below keeps only UUIDs that are not
                // yet in gMaestraSAT.
                cadena += " LEFT OUTER JOIN "; cadena += " gMaestraSAT GM ON GM.UUIDSAT = M.UUID ";

                cadena += " WHERE ";
                cadena += " M.ID_NUM_DOC > 0 ";

                cadena += " " + cadena_cfdobjects + " ";
                // Only the date parts are used and BETWEEN is inclusive, so a one-day range covers
                // that whole day.
                cadena += " AND CAST(M.FechaEmision AS DATE) BETWEEN CAST('" + FhaIni.ToString("yyyy-MM-dd") + "' AS DATE) AND CAST('" + FhaFin.ToString("yyyy-MM-dd") + "' AS DATE) ";
                cadena += " AND GM.UUIDSAT IS NULL  " + Environment.NewLine;
                // Grouping collapses repeated UUIDs, so each one is requested once.
                cadena += " group by UUID " + Environment.NewLine;

                DataTable tblInfo = SqlHelper.ExecuteDatatable(cadena, CONFIG.SystemConnectionString, 999);

                // An empty result returns null so the caller shows its no-records message instead
                // of looping over nothing.
                if (tblInfo.Rows.Count > 0)
                {
                    return tblInfo;
                }
                return null;
            }
            catch (Exception)
            {
                throw;
            }

        }

        /// <summary>
        /// Turns the comma-separated UUID text into a one-column table shaped like the metadata
        /// query result, so the send loop handles both sources the same way.
        /// </summary>
        private DataTable GetListUUIDs(string listUUIDs)
        {
            try
            {
                DataTable tblInfo = new DataTable();

                tblInfo.Columns.Add("UUID");
                // Split keeps empty entries, so "a, b," gives the rows "a", "b" and an empty UUID.
                var UUIDList = listUUIDs.Split(',');

                foreach (string UUId in UUIDList)
                {
                    DataRow row = tblInfo.NewRow();
                    // Trimming removes the spaces users leave after commas.
                    row["UUID"] = UUId.Trim();
                    tblInfo.Rows.Add(row);
                }

                if (tblInfo.Rows.Count > 0)
                {
                    return tblInfo;
                }
                else
                    return null;
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Refreshes only the grid; the filter fields are left as they are.
        /// </summary>
        private void ActualizarbarButtonItem1_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                LoadData();//Cargar info desde la BD
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("ActualizarbarButtonItem1_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        /// <summary>
        /// Keeps the read-only, hidden RFC edits in step with the type: Emitidos puts the company
        /// RFC in Emisor, Recibidos puts it in Receptor, and the other edit is cleared.
        /// </summary>
        private void TypeRadioGroup_SelectedIndexChanged(object sender, EventArgs e)
        {
            DevExpress.XtraEditors.RadioGroup rdoGrp = sender as DevExpress.XtraEditors.RadioGroup;

            // Index -1, set by ClearControls, matches neither branch and leaves both edits
            // unchanged.
            if (rdoGrp.SelectedIndex == 0)
            {
                //Es emisor
                this.EmisorTextEdit.Text = CompanyInfo.Rfc;
                this.ReceptorTextEdit.Text = string.Empty;
            }
            else if (rdoGrp.SelectedIndex == 1)
            {
                //Es recibo
                this.EmisorTextEdit.Text = string.Empty;
                this.ReceptorTextEdit.Text = CompanyInfo.Rfc;
            }
        }

        /// <summary>
        /// Opens xANC440010 modally with Tipo 0 under the same re-entry guard used by Submit.
        /// </summary>
        private void ConsultadasEbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // While a modal form is open the guard stays false; the finally block restores it
                // after the dialog closes or an error occurs.
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;

                    xANC440010 form10 = new xANC440010();
                    // Tipo 0 and the title suffix are the only differences from the Recibidos
                    // handler, which sets 1.
                    form10.Tipo = 0;
                    form10.Text += " [Emitidos]";
                    form10.ShowDialog();
                }

            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("ConsultadasbarButtonItem_ItemClick: {0}", ex.Message));
            }
            finally
            {
                bEnableEvents = true;
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Handler for the Analizadas menu entry; opens xANC420010 modally under the shared
        /// re-entry guard.
        /// </summary>
        private void CantidadesbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;
                    xANC420010 form10 = new xANC420010();
                    form10.ShowDialog();

                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("CantidadesbarButtonItem_ItemClick: {0}", ex.Message));
            }
            finally
            {
                bEnableEvents = true;
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Same as the Emitidos handler but sets Tipo 1 and the Recibidos title suffix.
        /// </summary>
        private void ConsultadasRbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;

                    xANC440010 form10 = new xANC440010();
                    form10.Tipo = 1;
                    form10.Text += " [Recibidos]";
                    form10.ShowDialog();
                }

            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("ConsultadasRbarButtonItem_ItemClick: {0}", ex.Message));
            }
            finally
            {
                bEnableEvents = true;
                this.Cursor = Cursors.Default;
            }
        }

        // Cuando se activa el CheckBox de la metadata, activa o desactiva el TextBox de los UUID's (Desacoplados)
        private void XMetadatosCheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            // Disabling the edit does not clear its text, and Submit checks only whether the text
            // is empty, so a UUID list typed before checking the box is still used.
            if (XMetadatosCheckEdit.Checked)
            {
                UUIDTextEdit.Enabled = false;
            }
            else
            {
                UUIDTextEdit.Enabled = true;
            }
        }

        /// <summary>
        /// Releases the designer components container when one exists, then lets the base form
        /// dispose its own controls.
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
        /// Builds the ribbon (Enviar, Actualizar and the Fechas menu with Analizadas and the two
        /// Consultadas entries), the layout with the filters and option groups, and the request
        /// grid bound to FechaSolicitud, IdSolicitud, dates, RFCs and status description; the RFC
        /// edits are read-only with their layout items hidden, and all event handlers, including
        /// Load, are wired here.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC340016));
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
            this.OptionsRibbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.GeneralRibbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.SubmitBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ActualizarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.CantidadesbarSubItem = new DevExpress.XtraBars.BarSubItem();
            this.barButtonItem2 = new DevExpress.XtraBars.BarButtonItem();
            this.ConsultadasEbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ConsultadasRbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.GlobalesCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.UUIDTextEdit = new DevExpress.XtraEditors.TextEdit();
            this.TypeRadioGroup = new DevExpress.XtraEditors.RadioGroup();
            this.VisualizarcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.ProovedorescheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.SolicitudGridControl = new DevExpress.XtraGrid.GridControl();
            this.SolicitudGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.FechaGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.IdSolicitudGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaInicialGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaFinalGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCEmisorGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCReceptorGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.EstatusGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.DescEstatusGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ReceptorTextEdit = new DevExpress.XtraEditors.TextEdit();
            this.EmisorTextEdit = new DevExpress.XtraEditors.TextEdit();
            this.FinalDateEdit = new DevExpress.XtraEditors.DateEdit();
            this.InicialDateEdit = new DevExpress.XtraEditors.DateEdit();
            this.SolicitanteLabelControl = new DevExpress.XtraEditors.LabelControl();
            this.ClientescheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.ProductoscheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.TrabajadorescheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.ProvProdcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.TrabProcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.SobrescribirCompcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.MantenerXMLcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.XMetadatosCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem6 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlGroup2 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem7 = new DevExpress.XtraLayout.LayoutControlItem();
            this.simpleSeparator1 = new DevExpress.XtraLayout.SimpleSeparator();
            this.layoutControlItem13 = new DevExpress.XtraLayout.LayoutControlItem();
            this.simpleLabelItem1 = new DevExpress.XtraLayout.SimpleLabelItem();
            this.layoutControlItem8 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem9 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem10 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem11 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem12 = new DevExpress.XtraLayout.LayoutControlItem();
            this.simpleLabelItem2 = new DevExpress.XtraLayout.SimpleLabelItem();
            this.layoutControlItem14 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem15 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem5 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem17 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem18 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem20 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem19 = new DevExpress.XtraLayout.LayoutControlItem();
            this.checkButton1 = new DevExpress.XtraEditors.CheckButton();
            this.layoutControlItem16 = new DevExpress.XtraLayout.LayoutControlItem();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GlobalesCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.UUIDTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TypeRadioGroup.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.VisualizarcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProovedorescheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReceptorTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EmisorTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FinalDateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FinalDateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.InicialDateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.InicialDateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientescheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProductoscheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TrabajadorescheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProvProdcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TrabProcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SobrescribirCompcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MantenerXMLcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.XMetadatosCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem7)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleSeparator1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem13)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleLabelItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem8)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem9)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem10)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem11)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem12)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleLabelItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem14)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem15)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem17)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem18)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem20)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem19)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem16)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ApplicationButtonImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image")));
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.SubmitBarButtonItem,
            this.ActualizarbarButtonItem,
            this.CantidadesbarSubItem,
            this.ConsultadasEbarButtonItem,
            this.barButtonItem2,
            this.ConsultadasRbarButtonItem});
            this.RibbonControl.MaxItemId = 15;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.OptionsRibbonPage});
            this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Left;
            this.RibbonControl.SearchEditItem.EditWidth = 150;
            this.RibbonControl.SearchEditItem.Id = -5000;
            this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.RibbonControl.Size = new System.Drawing.Size(790, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.layoutControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(790, 438);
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
            // OptionsRibbonPage
            // 
            this.OptionsRibbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.GeneralRibbonPageGroup});
            this.OptionsRibbonPage.Name = "OptionsRibbonPage";
            this.OptionsRibbonPage.Text = "Opciones";
            // 
            // GeneralRibbonPageGroup
            // 
            this.GeneralRibbonPageGroup.ItemLinks.Add(this.SubmitBarButtonItem);
            this.GeneralRibbonPageGroup.ItemLinks.Add(this.ActualizarbarButtonItem);
            this.GeneralRibbonPageGroup.ItemLinks.Add(this.CantidadesbarSubItem);
            this.GeneralRibbonPageGroup.Name = "GeneralRibbonPageGroup";
            this.GeneralRibbonPageGroup.Text = "General";
            // 
            // SubmitBarButtonItem
            // 
            this.SubmitBarButtonItem.Caption = "Enviar";
            this.SubmitBarButtonItem.Id = 9;
            this.SubmitBarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.if_application_get_35652;
            this.SubmitBarButtonItem.Name = "SubmitBarButtonItem";
            this.SubmitBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            toolTipTitleItem1.Text = "Enviar";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Inicia el proceso, en base a los atributos definidos en los campos inferiores.";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "RalleNia";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipSeparatorItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.SubmitBarButtonItem.SuperTip = superToolTip1;
            this.SubmitBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.SubmitBarButtonItem_ItemClick);
            // 
            // ActualizarbarButtonItem
            // 
            this.ActualizarbarButtonItem.Caption = "Actualizar";
            this.ActualizarbarButtonItem.Id = 10;
            this.ActualizarbarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.update;
            this.ActualizarbarButtonItem.Name = "ActualizarbarButtonItem";
            toolTipTitleItem3.Text = "Actualizar";
            toolTipItem2.LeftIndent = 6;
            toolTipItem2.Text = "Recarga la tabla inferior así como los valores para ver el estado actual de las solicitudes.";
            toolTipTitleItem4.LeftIndent = 6;
            toolTipTitleItem4.Text = "RalleNia";
            superToolTip2.Items.Add(toolTipTitleItem3);
            superToolTip2.Items.Add(toolTipItem2);
            superToolTip2.Items.Add(toolTipSeparatorItem2);
            superToolTip2.Items.Add(toolTipTitleItem4);
            this.ActualizarbarButtonItem.SuperTip = superToolTip2;
            this.ActualizarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ActualizarbarButtonItem1_ItemClick);
            // 
            // CantidadesbarSubItem
            // 
            this.CantidadesbarSubItem.Caption = "Fechas";
            this.CantidadesbarSubItem.Id = 11;
            this.CantidadesbarSubItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.Tablita;
            this.CantidadesbarSubItem.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.barButtonItem2),
            new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, this.ConsultadasEbarButtonItem, DevExpress.XtraBars.BarItemPaintStyle.Standard),
            new DevExpress.XtraBars.LinkPersistInfo(this.ConsultadasRbarButtonItem)});
            this.CantidadesbarSubItem.Name = "CantidadesbarSubItem";
            toolTipTitleItem5.Text = "Fechas";
            toolTipItem3.LeftIndent = 6;
            toolTipItem3.Text = "Herramientas que ayudan a decir el rango de fechas a consultar.";
            toolTipTitleItem6.LeftIndent = 6;
            toolTipTitleItem6.Text = "RalleNia";
            superToolTip3.Items.Add(toolTipTitleItem5);
            superToolTip3.Items.Add(toolTipItem3);
            superToolTip3.Items.Add(toolTipSeparatorItem3);
            superToolTip3.Items.Add(toolTipTitleItem6);
            this.CantidadesbarSubItem.SuperTip = superToolTip3;
            // 
            // barButtonItem2
            // 
            this.barButtonItem2.Caption = "Analizadas";
            this.barButtonItem2.Id = 13;
            this.barButtonItem2.Name = "barButtonItem2";
            this.barButtonItem2.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.CantidadesbarButtonItem_ItemClick);
            // 
            // ConsultadasEbarButtonItem
            // 
            this.ConsultadasEbarButtonItem.Caption = "Consultadas [Emitidos]";
            this.ConsultadasEbarButtonItem.Id = 12;
            this.ConsultadasEbarButtonItem.Name = "ConsultadasEbarButtonItem";
            this.ConsultadasEbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ConsultadasEbarButtonItem_ItemClick);
            // 
            // ConsultadasRbarButtonItem
            // 
            this.ConsultadasRbarButtonItem.Caption = "Consultadas [Recibidos]";
            this.ConsultadasRbarButtonItem.Id = 14;
            this.ConsultadasRbarButtonItem.Name = "ConsultadasRbarButtonItem";
            this.ConsultadasRbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ConsultadasRbarButtonItem_ItemClick);
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.GlobalesCheckEdit);
            this.layoutControl1.Controls.Add(this.UUIDTextEdit);
            this.layoutControl1.Controls.Add(this.TypeRadioGroup);
            this.layoutControl1.Controls.Add(this.VisualizarcheckEdit);
            this.layoutControl1.Controls.Add(this.ProovedorescheckEdit);
            this.layoutControl1.Controls.Add(this.SolicitudGridControl);
            this.layoutControl1.Controls.Add(this.ReceptorTextEdit);
            this.layoutControl1.Controls.Add(this.EmisorTextEdit);
            this.layoutControl1.Controls.Add(this.FinalDateEdit);
            this.layoutControl1.Controls.Add(this.InicialDateEdit);
            this.layoutControl1.Controls.Add(this.SolicitanteLabelControl);
            this.layoutControl1.Controls.Add(this.ClientescheckEdit);
            this.layoutControl1.Controls.Add(this.ProductoscheckEdit);
            this.layoutControl1.Controls.Add(this.TrabajadorescheckEdit);
            this.layoutControl1.Controls.Add(this.ProvProdcheckEdit);
            this.layoutControl1.Controls.Add(this.TrabProcheckEdit);
            this.layoutControl1.Controls.Add(this.SobrescribirCompcheckEdit);
            this.layoutControl1.Controls.Add(this.MantenerXMLcheckEdit);
            this.layoutControl1.Controls.Add(this.XMetadatosCheckEdit);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(574, 162, 650, 400);
            this.layoutControl1.OptionsFocus.EnableAutoTabOrder = false;
            this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl1.Root = this.layoutControlGroup1;
            this.layoutControl1.Size = new System.Drawing.Size(790, 438);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // GlobalesCheckEdit
            // 
            this.GlobalesCheckEdit.Location = new System.Drawing.Point(568, 59);
            this.GlobalesCheckEdit.MenuManager = this.RibbonControl;
            this.GlobalesCheckEdit.Name = "GlobalesCheckEdit";
            this.GlobalesCheckEdit.Properties.Caption = "Agregar Globales";
            this.GlobalesCheckEdit.Size = new System.Drawing.Size(210, 19);
            this.GlobalesCheckEdit.StyleController = this.layoutControl1;
            this.GlobalesCheckEdit.TabIndex = 17;
            // 
            // UUIDTextEdit
            // 
            this.UUIDTextEdit.Location = new System.Drawing.Point(123, 88);
            this.UUIDTextEdit.MenuManager = this.RibbonControl;
            this.UUIDTextEdit.Name = "UUIDTextEdit";
            this.UUIDTextEdit.Size = new System.Drawing.Size(655, 20);
            this.UUIDTextEdit.StyleController = this.layoutControl1;
            this.UUIDTextEdit.TabIndex = 16;
            // 
            // TypeRadioGroup
            // 
            this.TypeRadioGroup.EditValue = -1;
            this.TypeRadioGroup.Location = new System.Drawing.Point(123, 59);
            this.TypeRadioGroup.MenuManager = this.RibbonControl;
            this.TypeRadioGroup.Name = "TypeRadioGroup";
            this.TypeRadioGroup.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(0, "Emitidos", true, 0),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(1, "Recibidos", true, 1)});
            this.TypeRadioGroup.Size = new System.Drawing.Size(270, 25);
            this.TypeRadioGroup.StyleController = this.layoutControl1;
            toolTipTitleItem7.Text = "Tipo de Comprobante";
            toolTipItem4.LeftIndent = 6;
            toolTipItem4.Text = "Seleccione el tipo de comprobante para enviar la solicitud.";
            toolTipTitleItem8.LeftIndent = 6;
            toolTipTitleItem8.Text = "RalleNia";
            superToolTip4.Items.Add(toolTipTitleItem7);
            superToolTip4.Items.Add(toolTipItem4);
            superToolTip4.Items.Add(toolTipTitleItem8);
            this.TypeRadioGroup.SuperTip = superToolTip4;
            this.TypeRadioGroup.TabIndex = 2;
            this.TypeRadioGroup.SelectedIndexChanged += new System.EventHandler(this.TypeRadioGroup_SelectedIndexChanged);
            // 
            // VisualizarcheckEdit
            // 
            this.VisualizarcheckEdit.Location = new System.Drawing.Point(521, 225);
            this.VisualizarcheckEdit.MenuManager = this.RibbonControl;
            this.VisualizarcheckEdit.Name = "VisualizarcheckEdit";
            this.VisualizarcheckEdit.Properties.Caption = "Ver Reporte";
            this.VisualizarcheckEdit.Size = new System.Drawing.Size(245, 19);
            this.VisualizarcheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem9.Text = "Ver Reporte";
            toolTipItem5.LeftIndent = 6;
            toolTipItem5.Text = "Al estar marcada esta casilla se visualizarán los comprobantes apenas termine de descargarse.\r\nNota: Tome en cuenta el número de comprobantes de la solicitud ya que se abrirán todos ellos.";
            toolTipTitleItem10.LeftIndent = 6;
            toolTipTitleItem10.Text = "RalleNia";
            superToolTip5.Items.Add(toolTipTitleItem9);
            superToolTip5.Items.Add(toolTipItem5);
            superToolTip5.Items.Add(toolTipSeparatorItem4);
            superToolTip5.Items.Add(toolTipTitleItem10);
            this.VisualizarcheckEdit.SuperTip = superToolTip5;
            this.VisualizarcheckEdit.TabIndex = 13;
            // 
            // ProovedorescheckEdit
            // 
            this.ProovedorescheckEdit.Location = new System.Drawing.Point(148, 183);
            this.ProovedorescheckEdit.MenuManager = this.RibbonControl;
            this.ProovedorescheckEdit.Name = "ProovedorescheckEdit";
            this.ProovedorescheckEdit.Properties.Caption = "Proveedores";
            this.ProovedorescheckEdit.Size = new System.Drawing.Size(120, 19);
            this.ProovedorescheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem11.Text = "Proveedores";
            toolTipItem6.LeftIndent = 6;
            toolTipItem6.Text = "Atributo que al estar marcado da de alta automáticamente a los proveedores que no existieran en la BD.";
            toolTipTitleItem12.LeftIndent = 6;
            toolTipTitleItem12.Text = "RalleNia";
            superToolTip6.Items.Add(toolTipTitleItem11);
            superToolTip6.Items.Add(toolTipItem6);
            superToolTip6.Items.Add(toolTipSeparatorItem5);
            superToolTip6.Items.Add(toolTipTitleItem12);
            this.ProovedorescheckEdit.SuperTip = superToolTip6;
            this.ProovedorescheckEdit.TabIndex = 6;
            // 
            // SolicitudGridControl
            // 
            this.SolicitudGridControl.Location = new System.Drawing.Point(12, 260);
            this.SolicitudGridControl.MainView = this.SolicitudGridView;
            this.SolicitudGridControl.MenuManager = this.RibbonControl;
            this.SolicitudGridControl.Name = "SolicitudGridControl";
            this.SolicitudGridControl.Size = new System.Drawing.Size(766, 166);
            this.SolicitudGridControl.TabIndex = 14;
            this.SolicitudGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.SolicitudGridView});
            // 
            // SolicitudGridView
            // 
            this.SolicitudGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.FechaGridColumn,
            this.IdSolicitudGridColumn,
            this.FechaInicialGridColumn,
            this.FechaFinalGridColumn,
            this.RFCEmisorGridColumn,
            this.RFCReceptorGridColumn,
            this.EstatusGridColumn,
            this.DescEstatusGridColumn});
            this.SolicitudGridView.GridControl = this.SolicitudGridControl;
            this.SolicitudGridView.Name = "SolicitudGridView";
            this.SolicitudGridView.OptionsView.ShowGroupPanel = false;
            this.SolicitudGridView.OptionsView.ShowViewCaption = true;
            this.SolicitudGridView.ViewCaption = "Solicitudes de Descarga Enviadas";
            // 
            // FechaGridColumn
            // 
            this.FechaGridColumn.Caption = "Fecha Solicitud";
            this.FechaGridColumn.FieldName = "FechaSolicitud";
            this.FechaGridColumn.Name = "FechaGridColumn";
            this.FechaGridColumn.OptionsColumn.AllowEdit = false;
            this.FechaGridColumn.OptionsColumn.ReadOnly = true;
            this.FechaGridColumn.Visible = true;
            this.FechaGridColumn.VisibleIndex = 0;
            // 
            // IdSolicitudGridColumn
            // 
            this.IdSolicitudGridColumn.Caption = "Id Solicitud";
            this.IdSolicitudGridColumn.FieldName = "IdSolicitud";
            this.IdSolicitudGridColumn.Name = "IdSolicitudGridColumn";
            this.IdSolicitudGridColumn.OptionsColumn.AllowEdit = false;
            this.IdSolicitudGridColumn.OptionsColumn.ReadOnly = true;
            this.IdSolicitudGridColumn.Visible = true;
            this.IdSolicitudGridColumn.VisibleIndex = 1;
            // 
            // FechaInicialGridColumn
            // 
            this.FechaInicialGridColumn.Caption = "Fecha Inicial";
            this.FechaInicialGridColumn.FieldName = "FechaInicial";
            this.FechaInicialGridColumn.Name = "FechaInicialGridColumn";
            this.FechaInicialGridColumn.OptionsColumn.AllowEdit = false;
            this.FechaInicialGridColumn.OptionsColumn.ReadOnly = true;
            this.FechaInicialGridColumn.Visible = true;
            this.FechaInicialGridColumn.VisibleIndex = 2;
            // 
            // FechaFinalGridColumn
            // 
            this.FechaFinalGridColumn.Caption = "Fecha Final";
            this.FechaFinalGridColumn.FieldName = "FechaFinal";
            this.FechaFinalGridColumn.Name = "FechaFinalGridColumn";
            this.FechaFinalGridColumn.OptionsColumn.AllowEdit = false;
            this.FechaFinalGridColumn.OptionsColumn.ReadOnly = true;
            this.FechaFinalGridColumn.Visible = true;
            this.FechaFinalGridColumn.VisibleIndex = 3;
            // 
            // RFCEmisorGridColumn
            // 
            this.RFCEmisorGridColumn.Caption = "RFC Emisor";
            this.RFCEmisorGridColumn.FieldName = "RFCEmisor";
            this.RFCEmisorGridColumn.Name = "RFCEmisorGridColumn";
            this.RFCEmisorGridColumn.OptionsColumn.AllowEdit = false;
            this.RFCEmisorGridColumn.OptionsColumn.ReadOnly = true;
            this.RFCEmisorGridColumn.Visible = true;
            this.RFCEmisorGridColumn.VisibleIndex = 4;
            // 
            // RFCReceptorGridColumn
            // 
            this.RFCReceptorGridColumn.Caption = "RFC Receptor";
            this.RFCReceptorGridColumn.FieldName = "RFCReceptor";
            this.RFCReceptorGridColumn.Name = "RFCReceptorGridColumn";
            this.RFCReceptorGridColumn.OptionsColumn.AllowEdit = false;
            this.RFCReceptorGridColumn.OptionsColumn.ReadOnly = true;
            this.RFCReceptorGridColumn.Visible = true;
            this.RFCReceptorGridColumn.VisibleIndex = 5;
            // 
            // EstatusGridColumn
            // 
            this.EstatusGridColumn.Caption = "Valor Estatus ";
            this.EstatusGridColumn.FieldName = "EstatusAuditaNET";
            this.EstatusGridColumn.Name = "EstatusGridColumn";
            this.EstatusGridColumn.OptionsColumn.AllowEdit = false;
            this.EstatusGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // DescEstatusGridColumn
            // 
            this.DescEstatusGridColumn.Caption = "Estatus";
            this.DescEstatusGridColumn.FieldName = "DescEstatusAuditaNET";
            this.DescEstatusGridColumn.Name = "DescEstatusGridColumn";
            this.DescEstatusGridColumn.OptionsColumn.AllowEdit = false;
            this.DescEstatusGridColumn.OptionsColumn.ReadOnly = true;
            this.DescEstatusGridColumn.Visible = true;
            this.DescEstatusGridColumn.VisibleIndex = 6;
            // 
            // ReceptorTextEdit
            // 
            this.ReceptorTextEdit.Location = new System.Drawing.Point(508, 112);
            this.ReceptorTextEdit.MenuManager = this.RibbonControl;
            this.ReceptorTextEdit.Name = "ReceptorTextEdit";
            this.ReceptorTextEdit.Properties.Mask.EditMask = "([A-ZÑ\\x26]{3,4}([0-9]{2})(0[1-9]|1[0-2])(0[1-9]|1[0-9]|2[0-9]|3[0-1])([A-Z]|[0-9]){2}([A]|[0-9]){1})?";
            this.ReceptorTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx;
            this.ReceptorTextEdit.Properties.Mask.ShowPlaceHolders = false;
            this.ReceptorTextEdit.Properties.ReadOnly = true;
            this.ReceptorTextEdit.Size = new System.Drawing.Size(270, 20);
            this.ReceptorTextEdit.StyleController = this.layoutControl1;
            toolTipTitleItem13.Text = "RFC Receptor";
            toolTipItem7.LeftIndent = 6;
            toolTipItem7.Text = "Atributo que define el RFC de quien recibe el comprobante (Persona moral o física).";
            toolTipTitleItem14.LeftIndent = 6;
            toolTipTitleItem14.Text = "RalleNia";
            superToolTip7.Items.Add(toolTipTitleItem13);
            superToolTip7.Items.Add(toolTipItem7);
            superToolTip7.Items.Add(toolTipSeparatorItem6);
            superToolTip7.Items.Add(toolTipTitleItem14);
            this.ReceptorTextEdit.SuperTip = superToolTip7;
            this.ReceptorTextEdit.TabIndex = 4;
            // 
            // EmisorTextEdit
            // 
            this.EmisorTextEdit.Location = new System.Drawing.Point(123, 112);
            this.EmisorTextEdit.MenuManager = this.RibbonControl;
            this.EmisorTextEdit.Name = "EmisorTextEdit";
            this.EmisorTextEdit.Properties.Mask.BeepOnError = true;
            this.EmisorTextEdit.Properties.Mask.EditMask = "([A-ZÑ\\x26]{3,4}([0-9]{2})(0[1-9]|1[0-2])(0[1-9]|1[0-9]|2[0-9]|3[0-1])([A-Z]|[0-9]){2}([A]|[0-9]){1})?";
            this.EmisorTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx;
            this.EmisorTextEdit.Properties.Mask.ShowPlaceHolders = false;
            this.EmisorTextEdit.Properties.ReadOnly = true;
            this.EmisorTextEdit.Size = new System.Drawing.Size(270, 20);
            this.EmisorTextEdit.StyleController = this.layoutControl1;
            toolTipTitleItem15.Text = "RFC Emisor";
            toolTipItem8.LeftIndent = 6;
            toolTipItem8.Text = "Atributo que define el RFC de quien emite el comprobante (Persona moral o física).";
            toolTipTitleItem16.LeftIndent = 6;
            toolTipTitleItem16.Text = "RalleNia";
            superToolTip8.Items.Add(toolTipTitleItem15);
            superToolTip8.Items.Add(toolTipItem8);
            superToolTip8.Items.Add(toolTipSeparatorItem7);
            superToolTip8.Items.Add(toolTipTitleItem16);
            this.EmisorTextEdit.SuperTip = superToolTip8;
            this.EmisorTextEdit.TabIndex = 3;
            // 
            // FinalDateEdit
            // 
            this.FinalDateEdit.EditValue = null;
            this.FinalDateEdit.Location = new System.Drawing.Point(508, 35);
            this.FinalDateEdit.MenuManager = this.RibbonControl;
            this.FinalDateEdit.Name = "FinalDateEdit";
            this.FinalDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FinalDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FinalDateEdit.Size = new System.Drawing.Size(270, 20);
            this.FinalDateEdit.StyleController = this.layoutControl1;
            toolTipTitleItem17.Text = "Fecha Final";
            toolTipItem9.LeftIndent = 6;
            toolTipItem9.Text = "Atributo que define la fecha final de la solicitud.";
            toolTipTitleItem18.LeftIndent = 6;
            toolTipTitleItem18.Text = "RalleNia";
            superToolTip9.Items.Add(toolTipTitleItem17);
            superToolTip9.Items.Add(toolTipItem9);
            superToolTip9.Items.Add(toolTipSeparatorItem8);
            superToolTip9.Items.Add(toolTipTitleItem18);
            this.FinalDateEdit.SuperTip = superToolTip9;
            this.FinalDateEdit.TabIndex = 1;
            // 
            // InicialDateEdit
            // 
            this.InicialDateEdit.EditValue = null;
            this.InicialDateEdit.Location = new System.Drawing.Point(123, 35);
            this.InicialDateEdit.MenuManager = this.RibbonControl;
            this.InicialDateEdit.Name = "InicialDateEdit";
            this.InicialDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.InicialDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.InicialDateEdit.Size = new System.Drawing.Size(270, 20);
            this.InicialDateEdit.StyleController = this.layoutControl1;
            toolTipTitleItem19.Text = "Fecha Inicial";
            toolTipItem10.LeftIndent = 6;
            toolTipItem10.Text = "Atributo que define la fecha inicial de la solicitud.";
            toolTipTitleItem20.LeftIndent = 6;
            toolTipTitleItem20.Text = "RalleNia";
            superToolTip10.Items.Add(toolTipTitleItem19);
            superToolTip10.Items.Add(toolTipItem10);
            superToolTip10.Items.Add(toolTipSeparatorItem9);
            superToolTip10.Items.Add(toolTipTitleItem20);
            this.InicialDateEdit.SuperTip = superToolTip10;
            this.InicialDateEdit.TabIndex = 0;
            // 
            // SolicitanteLabelControl
            // 
            this.SolicitanteLabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.SolicitanteLabelControl.Appearance.Options.UseFont = true;
            this.SolicitanteLabelControl.Location = new System.Drawing.Point(12, 12);
            this.SolicitanteLabelControl.Name = "SolicitanteLabelControl";
            this.SolicitanteLabelControl.Size = new System.Drawing.Size(100, 19);
            this.SolicitanteLabelControl.StyleController = this.layoutControl1;
            this.SolicitanteLabelControl.TabIndex = 0;
            this.SolicitanteLabelControl.Text = "RFCSolicitante";
            // 
            // ClientescheckEdit
            // 
            this.ClientescheckEdit.Location = new System.Drawing.Point(24, 183);
            this.ClientescheckEdit.MenuManager = this.RibbonControl;
            this.ClientescheckEdit.Name = "ClientescheckEdit";
            this.ClientescheckEdit.Properties.Caption = "Clientes";
            this.ClientescheckEdit.Size = new System.Drawing.Size(120, 19);
            this.ClientescheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem21.Text = "Clientes";
            toolTipItem11.LeftIndent = 6;
            toolTipItem11.Text = "Atributo que al estar marcado da de alta automáticamente a los clientes que no existieran en la BD.";
            toolTipTitleItem22.LeftIndent = 6;
            toolTipTitleItem22.Text = "RalleNia";
            superToolTip11.Items.Add(toolTipTitleItem21);
            superToolTip11.Items.Add(toolTipItem11);
            superToolTip11.Items.Add(toolTipSeparatorItem10);
            superToolTip11.Items.Add(toolTipTitleItem22);
            this.ClientescheckEdit.SuperTip = superToolTip11;
            this.ClientescheckEdit.TabIndex = 5;
            // 
            // ProductoscheckEdit
            // 
            this.ProductoscheckEdit.Location = new System.Drawing.Point(272, 183);
            this.ProductoscheckEdit.MenuManager = this.RibbonControl;
            this.ProductoscheckEdit.Name = "ProductoscheckEdit";
            this.ProductoscheckEdit.Properties.Caption = "Productos";
            this.ProductoscheckEdit.Size = new System.Drawing.Size(120, 19);
            this.ProductoscheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem23.Text = "Productos";
            toolTipItem12.LeftIndent = 6;
            toolTipItem12.Text = "Atributo que al estar marcado da de alta automáticamente a los productos que no existieran en la BD.";
            toolTipTitleItem24.LeftIndent = 6;
            toolTipTitleItem24.Text = "RalleNia";
            superToolTip12.Items.Add(toolTipTitleItem23);
            superToolTip12.Items.Add(toolTipItem12);
            superToolTip12.Items.Add(toolTipSeparatorItem11);
            superToolTip12.Items.Add(toolTipTitleItem24);
            this.ProductoscheckEdit.SuperTip = superToolTip12;
            this.ProductoscheckEdit.TabIndex = 7;
            // 
            // TrabajadorescheckEdit
            // 
            this.TrabajadorescheckEdit.Location = new System.Drawing.Point(396, 183);
            this.TrabajadorescheckEdit.MenuManager = this.RibbonControl;
            this.TrabajadorescheckEdit.Name = "TrabajadorescheckEdit";
            this.TrabajadorescheckEdit.Properties.Caption = "Trabajadores";
            this.TrabajadorescheckEdit.Size = new System.Drawing.Size(109, 19);
            this.TrabajadorescheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem25.Text = "Trabajadores";
            toolTipItem13.LeftIndent = 6;
            toolTipItem13.Text = "Atributo que al estar marcado da de alta automáticamente a los trabajadores que no existieran en la BD.";
            toolTipTitleItem26.LeftIndent = 6;
            toolTipTitleItem26.Text = "RalleNia";
            superToolTip13.Items.Add(toolTipTitleItem25);
            superToolTip13.Items.Add(toolTipItem13);
            superToolTip13.Items.Add(toolTipSeparatorItem12);
            superToolTip13.Items.Add(toolTipTitleItem26);
            this.TrabajadorescheckEdit.SuperTip = superToolTip13;
            this.TrabajadorescheckEdit.TabIndex = 8;
            // 
            // ProvProdcheckEdit
            // 
            this.ProvProdcheckEdit.Location = new System.Drawing.Point(509, 183);
            this.ProvProdcheckEdit.MenuManager = this.RibbonControl;
            this.ProvProdcheckEdit.Name = "ProvProdcheckEdit";
            this.ProvProdcheckEdit.Properties.Caption = "Proveedor - Producto";
            this.ProvProdcheckEdit.Size = new System.Drawing.Size(125, 19);
            this.ProvProdcheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem27.Text = "Proveedor - Producto";
            toolTipItem14.LeftIndent = 6;
            toolTipItem14.Text = "Atributo que al estar marcado da de alta automáticamente la relacion del proveedor con el producto que no existieran en la BD.";
            toolTipTitleItem28.LeftIndent = 6;
            toolTipTitleItem28.Text = "RalleNia";
            superToolTip14.Items.Add(toolTipTitleItem27);
            superToolTip14.Items.Add(toolTipItem14);
            superToolTip14.Items.Add(toolTipSeparatorItem13);
            superToolTip14.Items.Add(toolTipTitleItem28);
            this.ProvProdcheckEdit.SuperTip = superToolTip14;
            this.ProvProdcheckEdit.TabIndex = 9;
            // 
            // TrabProcheckEdit
            // 
            this.TrabProcheckEdit.Location = new System.Drawing.Point(638, 183);
            this.TrabProcheckEdit.MenuManager = this.RibbonControl;
            this.TrabProcheckEdit.Name = "TrabProcheckEdit";
            this.TrabProcheckEdit.Properties.Caption = "Trabajador - Producto";
            this.TrabProcheckEdit.Size = new System.Drawing.Size(128, 19);
            this.TrabProcheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem29.Text = "Trabajador - Producto";
            toolTipItem15.LeftIndent = 6;
            toolTipItem15.Text = "Atributo que al estar marcado da de alta automáticamente la relacion del proveedor con el producto que no existieran en la BD.";
            toolTipTitleItem30.LeftIndent = 6;
            toolTipTitleItem30.Text = "RalleNia";
            superToolTip15.Items.Add(toolTipTitleItem29);
            superToolTip15.Items.Add(toolTipItem15);
            superToolTip15.Items.Add(toolTipSeparatorItem14);
            superToolTip15.Items.Add(toolTipTitleItem30);
            this.TrabProcheckEdit.SuperTip = superToolTip15;
            this.TrabProcheckEdit.TabIndex = 10;
            // 
            // SobrescribirCompcheckEdit
            // 
            this.SobrescribirCompcheckEdit.Location = new System.Drawing.Point(273, 225);
            this.SobrescribirCompcheckEdit.MenuManager = this.RibbonControl;
            this.SobrescribirCompcheckEdit.Name = "SobrescribirCompcheckEdit";
            this.SobrescribirCompcheckEdit.Properties.Caption = "Sobrescribir Comprobantes Existentes";
            this.SobrescribirCompcheckEdit.Size = new System.Drawing.Size(244, 19);
            this.SobrescribirCompcheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem31.Text = "Sobrescribir Comprobantes Existentes";
            toolTipItem16.LeftIndent = 6;
            toolTipItem16.Text = "Al marcar esta casilla se actualizarán los comprobantes que existan en el sistema, mediante el proceso de sobrescribirlos.";
            toolTipTitleItem32.LeftIndent = 6;
            toolTipTitleItem32.Text = "RalleNia";
            superToolTip16.Items.Add(toolTipTitleItem31);
            superToolTip16.Items.Add(toolTipItem16);
            superToolTip16.Items.Add(toolTipSeparatorItem15);
            superToolTip16.Items.Add(toolTipTitleItem32);
            this.SobrescribirCompcheckEdit.SuperTip = superToolTip16;
            this.SobrescribirCompcheckEdit.TabIndex = 12;
            // 
            // MantenerXMLcheckEdit
            // 
            this.MantenerXMLcheckEdit.Location = new System.Drawing.Point(24, 225);
            this.MantenerXMLcheckEdit.MenuManager = this.RibbonControl;
            this.MantenerXMLcheckEdit.Name = "MantenerXMLcheckEdit";
            this.MantenerXMLcheckEdit.Properties.Caption = "Mantener XML's descargados";
            this.MantenerXMLcheckEdit.Size = new System.Drawing.Size(245, 19);
            this.MantenerXMLcheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem33.Text = "Mantener XML's descargados";
            toolTipItem17.LeftIndent = 6;
            toolTipItem17.Text = "Al marcar esta casilla se mantendrá una copia de los XML que se descarguen en el equipo.";
            toolTipTitleItem34.LeftIndent = 6;
            toolTipTitleItem34.Text = "RalleNia";
            superToolTip17.Items.Add(toolTipTitleItem33);
            superToolTip17.Items.Add(toolTipItem17);
            superToolTip17.Items.Add(toolTipSeparatorItem16);
            superToolTip17.Items.Add(toolTipTitleItem34);
            this.MantenerXMLcheckEdit.SuperTip = superToolTip17;
            this.MantenerXMLcheckEdit.TabIndex = 11;
            // 
            // XMetadatosCheckEdit
            // 
            this.XMetadatosCheckEdit.Location = new System.Drawing.Point(397, 59);
            this.XMetadatosCheckEdit.MenuManager = this.RibbonControl;
            this.XMetadatosCheckEdit.Name = "XMetadatosCheckEdit";
            this.XMetadatosCheckEdit.Properties.Caption = "Descargar UUIDs X Metadatos";
            this.XMetadatosCheckEdit.Size = new System.Drawing.Size(167, 19);
            this.XMetadatosCheckEdit.StyleController = this.layoutControl1;
            this.XMetadatosCheckEdit.TabIndex = 15;
            this.XMetadatosCheckEdit.CheckedChanged += new System.EventHandler(this.XMetadatosCheckEdit_CheckedChanged);
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1,
            this.layoutControlItem4,
            this.layoutControlItem6,
            this.layoutControlGroup2,
            this.layoutControlItem5,
            this.layoutControlItem3,
            this.layoutControlItem17,
            this.layoutControlItem2,
            this.layoutControlItem18,
            this.layoutControlItem20,
            this.layoutControlItem19});
            this.layoutControlGroup1.Name = "Root";
            this.layoutControlGroup1.Size = new System.Drawing.Size(790, 438);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.SolicitanteLabelControl;
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(770, 23);
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // layoutControlItem4
            // 
            this.layoutControlItem4.Control = this.EmisorTextEdit;
            this.layoutControlItem4.Location = new System.Drawing.Point(0, 100);
            this.layoutControlItem4.Name = "layoutControlItem4";
            this.layoutControlItem4.Size = new System.Drawing.Size(385, 24);
            this.layoutControlItem4.Text = "RFC Emisor:";
            this.layoutControlItem4.TextSize = new System.Drawing.Size(108, 13);
            this.layoutControlItem4.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // layoutControlItem6
            // 
            this.layoutControlItem6.Control = this.SolicitudGridControl;
            this.layoutControlItem6.Location = new System.Drawing.Point(0, 248);
            this.layoutControlItem6.Name = "layoutControlItem6";
            this.layoutControlItem6.Size = new System.Drawing.Size(770, 170);
            this.layoutControlItem6.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem6.TextVisible = false;
            // 
            // layoutControlGroup2
            // 
            this.layoutControlGroup2.CustomizationFormText = "Configuraciones";
            this.layoutControlGroup2.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem7,
            this.simpleSeparator1,
            this.layoutControlItem13,
            this.simpleLabelItem1,
            this.layoutControlItem8,
            this.layoutControlItem9,
            this.layoutControlItem10,
            this.layoutControlItem11,
            this.layoutControlItem12,
            this.simpleLabelItem2,
            this.layoutControlItem14,
            this.layoutControlItem15});
            this.layoutControlGroup2.Location = new System.Drawing.Point(0, 124);
            this.layoutControlGroup2.Name = "layoutControlGroup2";
            this.layoutControlGroup2.Size = new System.Drawing.Size(770, 124);
            this.layoutControlGroup2.Text = "Configuraciones";
            // 
            // layoutControlItem7
            // 
            this.layoutControlItem7.Control = this.ClientescheckEdit;
            this.layoutControlItem7.Location = new System.Drawing.Point(0, 17);
            this.layoutControlItem7.Name = "layoutControlItem7";
            this.layoutControlItem7.Size = new System.Drawing.Size(124, 23);
            this.layoutControlItem7.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem7.TextVisible = false;
            // 
            // simpleSeparator1
            // 
            this.simpleSeparator1.AllowHotTrack = false;
            this.simpleSeparator1.Location = new System.Drawing.Point(0, 40);
            this.simpleSeparator1.Name = "simpleSeparator1";
            this.simpleSeparator1.Size = new System.Drawing.Size(746, 2);
            // 
            // layoutControlItem13
            // 
            this.layoutControlItem13.Control = this.SobrescribirCompcheckEdit;
            this.layoutControlItem13.Location = new System.Drawing.Point(249, 59);
            this.layoutControlItem13.Name = "layoutControlItem13";
            this.layoutControlItem13.Size = new System.Drawing.Size(248, 23);
            this.layoutControlItem13.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem13.TextVisible = false;
            // 
            // simpleLabelItem1
            // 
            this.simpleLabelItem1.AllowHotTrack = false;
            this.simpleLabelItem1.Location = new System.Drawing.Point(0, 0);
            this.simpleLabelItem1.Name = "simpleLabelItem1";
            this.simpleLabelItem1.Size = new System.Drawing.Size(746, 17);
            this.simpleLabelItem1.Text = "Alta Automática";
            this.simpleLabelItem1.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem8
            // 
            this.layoutControlItem8.Control = this.ProovedorescheckEdit;
            this.layoutControlItem8.Location = new System.Drawing.Point(124, 17);
            this.layoutControlItem8.Name = "layoutControlItem8";
            this.layoutControlItem8.Size = new System.Drawing.Size(124, 23);
            this.layoutControlItem8.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem8.TextVisible = false;
            // 
            // layoutControlItem9
            // 
            this.layoutControlItem9.Control = this.ProductoscheckEdit;
            this.layoutControlItem9.Location = new System.Drawing.Point(248, 17);
            this.layoutControlItem9.Name = "layoutControlItem9";
            this.layoutControlItem9.Size = new System.Drawing.Size(124, 23);
            this.layoutControlItem9.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem9.TextVisible = false;
            // 
            // layoutControlItem10
            // 
            this.layoutControlItem10.Control = this.TrabajadorescheckEdit;
            this.layoutControlItem10.Location = new System.Drawing.Point(372, 17);
            this.layoutControlItem10.Name = "layoutControlItem10";
            this.layoutControlItem10.Size = new System.Drawing.Size(113, 23);
            this.layoutControlItem10.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem10.TextVisible = false;
            // 
            // layoutControlItem11
            // 
            this.layoutControlItem11.Control = this.ProvProdcheckEdit;
            this.layoutControlItem11.Location = new System.Drawing.Point(485, 17);
            this.layoutControlItem11.Name = "layoutControlItem11";
            this.layoutControlItem11.Size = new System.Drawing.Size(129, 23);
            this.layoutControlItem11.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem11.TextVisible = false;
            // 
            // layoutControlItem12
            // 
            this.layoutControlItem12.Control = this.TrabProcheckEdit;
            this.layoutControlItem12.Location = new System.Drawing.Point(614, 17);
            this.layoutControlItem12.Name = "layoutControlItem12";
            this.layoutControlItem12.Size = new System.Drawing.Size(132, 23);
            this.layoutControlItem12.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem12.TextVisible = false;
            // 
            // simpleLabelItem2
            // 
            this.simpleLabelItem2.AllowHotTrack = false;
            this.simpleLabelItem2.CustomizationFormText = "XML y Comprobantes";
            this.simpleLabelItem2.Location = new System.Drawing.Point(0, 42);
            this.simpleLabelItem2.Name = "simpleLabelItem2";
            this.simpleLabelItem2.Size = new System.Drawing.Size(746, 17);
            this.simpleLabelItem2.Text = "XML's y Comprobantes";
            this.simpleLabelItem2.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem14
            // 
            this.layoutControlItem14.Control = this.MantenerXMLcheckEdit;
            this.layoutControlItem14.Location = new System.Drawing.Point(0, 59);
            this.layoutControlItem14.Name = "layoutControlItem14";
            this.layoutControlItem14.Size = new System.Drawing.Size(249, 23);
            this.layoutControlItem14.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem14.TextVisible = false;
            // 
            // layoutControlItem15
            // 
            this.layoutControlItem15.Control = this.VisualizarcheckEdit;
            this.layoutControlItem15.Location = new System.Drawing.Point(497, 59);
            this.layoutControlItem15.Name = "layoutControlItem15";
            this.layoutControlItem15.Size = new System.Drawing.Size(249, 23);
            this.layoutControlItem15.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem15.TextVisible = false;
            // 
            // layoutControlItem5
            // 
            this.layoutControlItem5.Control = this.ReceptorTextEdit;
            this.layoutControlItem5.Location = new System.Drawing.Point(385, 100);
            this.layoutControlItem5.Name = "layoutControlItem5";
            this.layoutControlItem5.Size = new System.Drawing.Size(385, 24);
            this.layoutControlItem5.Text = "RFC Receptor:";
            this.layoutControlItem5.TextSize = new System.Drawing.Size(108, 13);
            this.layoutControlItem5.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.FinalDateEdit;
            this.layoutControlItem3.Location = new System.Drawing.Point(385, 23);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(385, 24);
            this.layoutControlItem3.Text = "Fecha Final:";
            this.layoutControlItem3.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem17
            // 
            this.layoutControlItem17.Control = this.TypeRadioGroup;
            this.layoutControlItem17.Location = new System.Drawing.Point(0, 47);
            this.layoutControlItem17.Name = "layoutControlItem17";
            this.layoutControlItem17.Size = new System.Drawing.Size(385, 29);
            this.layoutControlItem17.Text = "Tipo de Comprobante";
            this.layoutControlItem17.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.InicialDateEdit;
            this.layoutControlItem2.Location = new System.Drawing.Point(0, 23);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(385, 24);
            this.layoutControlItem2.Text = "Fecha Inicial:";
            this.layoutControlItem2.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem18
            // 
            this.layoutControlItem18.Control = this.XMetadatosCheckEdit;
            this.layoutControlItem18.Location = new System.Drawing.Point(385, 47);
            this.layoutControlItem18.Name = "layoutControlItem18";
            this.layoutControlItem18.Size = new System.Drawing.Size(171, 29);
            this.layoutControlItem18.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem18.TextVisible = false;
            // 
            // layoutControlItem20
            // 
            this.layoutControlItem20.Control = this.UUIDTextEdit;
            this.layoutControlItem20.Location = new System.Drawing.Point(0, 76);
            this.layoutControlItem20.Name = "layoutControlItem20";
            this.layoutControlItem20.Size = new System.Drawing.Size(770, 24);
            this.layoutControlItem20.Text = "UUIDs";
            this.layoutControlItem20.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem19
            // 
            this.layoutControlItem19.Control = this.GlobalesCheckEdit;
            this.layoutControlItem19.Location = new System.Drawing.Point(556, 47);
            this.layoutControlItem19.Name = "layoutControlItem19";
            this.layoutControlItem19.Size = new System.Drawing.Size(214, 29);
            this.layoutControlItem19.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem19.TextVisible = false;
            // 
            // checkButton1
            // 
            this.checkButton1.Location = new System.Drawing.Point(0, 0);
            this.checkButton1.Name = "checkButton1";
            this.checkButton1.Size = new System.Drawing.Size(75, 23);
            this.checkButton1.TabIndex = 0;
            // 
            // layoutControlItem16
            // 
            this.layoutControlItem16.Control = this.checkButton1;
            this.layoutControlItem16.Location = new System.Drawing.Point(384, 60);
            this.layoutControlItem16.Name = "layoutControlItem16";
            this.layoutControlItem16.Size = new System.Drawing.Size(1, 24);
            this.layoutControlItem16.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem16.TextVisible = false;
            // 
            // xANC340016
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(790, 599);
            this.DescripcionFormulario = "Formulario que permite realizar las solicitud de una descarga al WebService del SAT";
            this.FechaCreacionFormulario = new System.DateTime(2018, 6, 1, 0, 0, 0, 0);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANC340016.IconOptions.Icon")));
            this.KeyPreview = true;
            this.Name = "xANC340016";
            this.ProgramadorAutor = "Ing. Juan Pérez";
            this.Text = "Solicitud";
            this.Load += new System.EventHandler(this.xANC340016_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GlobalesCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.UUIDTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TypeRadioGroup.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.VisualizarcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProovedorescheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReceptorTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EmisorTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FinalDateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FinalDateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.InicialDateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.InicialDateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientescheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProductoscheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TrabajadorescheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProvProdcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TrabProcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SobrescribirCompcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MantenerXMLcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.XMetadatosCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem7)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleSeparator1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem13)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleLabelItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem8)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem9)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem10)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem11)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem12)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleLabelItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem14)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem15)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem17)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem18)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem20)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem19)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem16)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
