/*
 * Compares, day by day for a chosen year and month, CFDI counts taken from metadata against counts
 * stored in the database, then launches the follow-up action each row recommends. Load fills the
 * year and month combos and checks company data and WS access, then builds the business object,
 * the background callback and the loading splash. A search runs Consultar on a worker thread,
 * which reports its steps through CallBack to CallBack_GralCallBack, and that handler binds the
 * result to the grid. The recommendation text of a row picks the action: starting AuditaNET.exe
 * with quoted arguments, or opening the metadata analysis form. Handlers share the inherited
 * bEnableEvents flag as a guard against running twice at once.
 */
using System;
using System.Windows.Forms;
using System.Diagnostics;
using System.Data;
using System.Data.SqlClient;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using DevExpress.Utils;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.ViewInfo;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.CoreFoundation;
using LORVAVEX.EVRERA.Classes;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using AuditaNET.Classes;
using AuditaNET.Forms.SATProcess;

namespace AuditaNET.Forms.SATWSProcess
{
    /// <summary>
    /// Form : xANC620010 :: Llamada de WebService
    /// Fecha Creacion: 04-09-2019
    /// Descripción: Formulario que permite comparar los conteos de metadatos contra las cantidades en base de datos, usando las herramientas de WebService.
    /// </summary>
    public partial class xANC620010 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Wait-form manager created lazily by MessageToSplash; it is separate from the designer's
        /// splashScreenManager1 and from LoadingSplash, which the background steps use.
        /// </summary>
        SplashScreenManager splash;
        DataTable detalles;

        #region [DELEGATES]

        /// <summary>
        /// Loaded in Load, which refuses to continue when it is null; its Rfc gates WS access and
        /// fills the company label.
        /// </summary>
        private CLS_CompaniaInfo CompanyInfo;
        /// <summary>
        /// Channel from Consultar to CallBack_GralCallBack. Load creates it and subscribes the
        /// handler, so no search can run before Load has finished.
        /// </summary>
        private CLS_BackgroundCallBack CallBack;

        #endregion

        #region [ATTRIBUTES]
        /// <summary>
        /// Shown on the BEGIN step and hidden on ERROR or FINISHED.
        /// </summary>
        private CTRL_LoadingSplash LoadingSplash;
        /// <summary>
        /// Business-layer object that returns the daily CFDI relation and looks up earlier
        /// requests; created in Load, so every query and prior-request check depends on Load having
        /// succeeded.
        /// </summary>
        private CLS_SatCfdiDiario_BAL CfdiDiario;
        #endregion

        #region [FORM — CONSTRUCTOR]
        public xANC620010()
        {
            // Only builds the controls; the data objects and combo contents are set up later in
            // Load.
            InitializeComponent();
        }

        /// <summary>
        /// Creates the manager on first use and shows the wait form only when it is hidden, so
        /// repeated calls just update the caption and description of the form already on screen.
        /// </summary>
        private void MessageToSplash(string _caption, string _description)
        {
            if (splash == null)
            {
                splash = new SplashScreenManager(this, typeof(WaitForm1), false, false);
            }
            if (!splash.IsSplashFormVisible)
            {
                splash.ShowWaitForm();
            }
            splash.SetWaitFormCaption(_caption);
            splash.SetWaitFormDescription(_description);
        }

        /// <summary>
        /// Closes the wait form if it is visible and then disposes the manager.
        /// </summary>
        private void CloseSplash()
        {
            if (splash != null)
            {
                if (splash.IsSplashFormVisible)
                {
                    splash.CloseWaitForm();
                }
                splash.Dispose();
            }
        }

        /// <summary>
        /// Runs on the worker thread started by the search button or by the batch reload. It talks
        /// to the form only through CallBack, firing BEGIN and SHOWSPLASH, then SHOWFORM with the
        /// first table or ERROR with the message. FINISHED always comes last.
        /// </summary>
        private void Consultar()
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "BEGIN" });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Cargando", MssgDet = "Por favor espere..." });

                // Obtener mes y anio actual seleccionado
                int anioExe = Convert.ToInt32(AniocomboBoxEdit.SelectedItem);
                // Index 0 of the month combo is the blank entry, so the index equals the calendar
                // month; for example, "Marzo" sits at index 3 and sends 3. The blank entry sends
                // 0.
                int mesExe = MescomboBoxEdit.SelectedIndex;

                // Only the first table of the returned DataSet reaches the grid.
                DataSet ds = CfdiDiario.GetRelacionCFDIWS(mesExe, anioExe, CallBack);
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWFORM", Obj = ds.Tables[0] });
            }
            catch (Exception e)
            {
                // After the error is reported, the finally block still fires FINISHED, which
                // restores the cursor.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgGral = String.Format("Consultar: {0}", e.Message) });
            }
            finally
            {
                // The finally block makes sure FINISHED reaches the handler on every path, so
                // bEnableEvents is set back to true even when the query fails.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
            }
        }

        /// <summary>
        /// Se ejecuta "AuditaNET.exe" con los argumentos indicados
        /// </summary>
        /// <param name="args">Argumentos para "AuditaNET.exe"</param>
        private void ExecProcess(string args, bool blockForm)
        {
            // Starts AuditaNET.exe from the application folder, with the current directory as its
            // working directory. When blockForm is true the calling thread waits for the child to
            // exit; otherwise the call returns right after the start. Disposing the Process object
            // leaves a running child untouched.
            try
            {
                using (var proc = new Process())
                {
                    proc.StartInfo.FileName = Path.Combine(Application.StartupPath, "AuditaNET.exe");
                    proc.StartInfo.Arguments = args;
                    proc.StartInfo.WorkingDirectory = Environment.CurrentDirectory;
                    proc.Start();
                    if (blockForm)
                    {
                        proc.WaitForExit();
                    }
                }
            }
            catch (Exception ex)
            {
                // The message gets the method name as a prefix, so the dialogs shown by callers
                // point to where the failure happened.
                throw new Exception(string.Format("ExecProcess: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Converts each value with the invariant culture, quotes it where needed and joins the
        /// results with single spaces. For example, ("user", "p w", "ANBL", 1) gives user "p w"
        /// ANBL 1. A null value turns into an empty string, which is sent as "".
        /// </summary>
        private static string BuildArguments(params object[] values)
        {
            return string.Join(" ", values.Select(v => QuoteArgument(Convert.ToString(v, CultureInfo.InvariantCulture))));
        }

        /// <summary>
        /// Quotes one argument the way Windows command-line parsing splits arguments back apart.
        /// Backslashes are changed only where they come before a quote or before the closing quote.
        /// </summary>
        private static string QuoteArgument(string value)
        {
            if (value == null)
            {
                value = string.Empty;
            }
            // A non-empty value with no whitespace or quote is passed through as it is. An empty
            // value falls through and becomes "", so it still counts as one argument.
            if (value.Length > 0 && value.IndexOfAny(new[] { ' ', '\t', '\n', '\v', '"' }) < 0)
            {
                return value;
            }
            var sb = new StringBuilder("\"");
            // Counts the run of backslashes seen so far; how many are written out depends on the
            // character that ends the run.
            int backslashes = 0;
            foreach (char c in value)
            {
                if (c == '\\')
                {
                    backslashes++;
                    continue;
                }
                if (c == '"')
                {
                    // A quote after n backslashes becomes 2n+1 backslashes and then the quote, so
                    // the parser reads back n backslashes and a literal quote. For example, a\"b
                    // becomes "a\\\"b".
                    sb.Append('\\', backslashes * 2 + 1);
                }
                else
                {
                    // Backslashes that are not followed by a quote are taken literally, so the run
                    // is written unchanged.
                    sb.Append('\\', backslashes);
                }
                backslashes = 0;
                sb.Append(c);
            }
            // Trailing backslashes are doubled so that the closing quote is not escaped. For
            // example, C:\dir x\ becomes "C:\dir x\\".
            sb.Append('\\', backslashes * 2);
            sb.Append('"');
            return sb.ToString();
        }

        /// <summary>
        /// Abre el análisis de metadatos por WS para el día y tipo indicados
        /// </summary>
        /// <param name="dia">Día a analizar</param>
        /// <param name="tipo">0 = Emitidos, 1 = Recibidos</param>
        /// <param name="wait">Indica si se omiten los mensajes del análisis</param>
        private void ExecMetadataWS(DateTime dia, int tipo, bool wait)
        {
            // Opens xANC610010 as a modal dialog, set to analyse metadata automatically for the
            // given day and type. The wait flag only decides whether that form shows its messages;
            // in both cases ShowDialog blocks until the form closes.
            try
            {
                using (xANC610010 f = new xANC610010())
                {
                    f.IsAuto = true;
                    f.Fecha = dia;
                    f.Tipo = tipo;
                    f.IsMetadato = true;
                    if (wait)
                    {
                        f.showMessages = false;
                        f.ShowDialog();
                    }
                    else
                    {
                        f.showMessages = true;
                        f.ShowDialog();
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ExecMetadataWS: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Batch counterpart of the row button, without confirmation. It takes the date from column
        /// 0 and dispatches on the text of column 5. The order of the tests matters: "+500" first,
        /// then "WS" without "Metadatos", then "UUID", then "Metadatos" with "WS". Text that
        /// matches none of them does nothing.
        /// </summary>
        private void ExecProcessByRow(DataRow fila)
        {
            try
            {
                string parameters = string.Empty;
                DateTime fecha = (DateTime)fila[0];
                if (fila.ItemArray[5].ToString().Contains("+500"))
                {
                    // "[E]" gives 0, "[R]" gives 1, anything else gives 2, and 2 sets both flags.
                    // For example, "+500 [R]" gives Tipo 1, so the flags are 0 and 1. Both date
                    // arguments are the same day, and the call waits for the process to exit.
                    int Tipo = fila.ItemArray[5].ToString().Contains("[E]") ? 0 : (fila.ItemArray[5].ToString().Contains("[R]") ? 1 : 2);
                    parameters = BuildArguments(gUsuario.Login, gUsuario.Password, "ANBL", fecha.ToString("yyyy-MM-dd"), fecha.ToString("yyyy-MM-dd"),
                        (Tipo == 0 || Tipo == 2) ? 1 : 0,
                        (Tipo == 1 || Tipo == 2) ? 1 : 0,
                        1,
                        0);
                    ExecProcess(parameters, true);
                }
                else if (fila.ItemArray[5].ToString().Contains("WS") && !fila.ItemArray[5].ToString().Contains("Metadatos"))
                {
                    //Verificar si ya existe una solicitud del dia solicitado.
                    CLS_SolicitudInfo fileRequestCFDI = ExisteSolicitudPrevia(fecha, (fila.ItemArray[5].ToString().Contains("[E]") ? 0 : 1));
                    // When a request already exists for that day and type, the row is skipped
                    // without a message, so the batch loop carries on.
                    if (fileRequestCFDI == null)
                    {
                        parameters = BuildArguments(gUsuario.Login, gUsuario.Password, "ANCM", fecha.ToString("yyyy-MM-dd"), fecha.ToString("yyyy-MM-dd"), (fila.ItemArray[5].ToString().Contains("[E]") ? 0 : 1), 0, 0, 0);
                        // This launch does not wait, unlike the +500 and UUID branches.
                        ExecProcess(parameters, false);
                    }
                }
                else if (fila.ItemArray[5].ToString().Contains("UUID"))
                {
                    // Same type decoding as the +500 branch; the call waits so that batch rows run
                    // one after another.
                    int Tipo = fila.ItemArray[5].ToString().Contains("[E]") ? 0 : (fila.ItemArray[5].ToString().Contains("[R]") ? 1 : 2);
                    // This call passes 0 as the last argument, while the single-row button passes
                    // 1.
                    parameters = BuildArguments(
                        gUsuario.Login,
                        gUsuario.Password,
                        "ANEH",
                        fecha.ToString("yyyy-MM-dd"),
                        fecha.ToString("yyyy-MM-dd"),
                        (Tipo == 0 || Tipo == 2) ? 1 : 0,
                        (Tipo == 1 || Tipo == 2) ? 1 : 0,
                        0);
                    ExecProcess(parameters, true);
                }
                else if (fila.ItemArray[5].ToString().Contains("Metadatos") && fila.ItemArray[5].ToString().Contains("WS"))
                {
                    // Any text without "[E]" counts as type 1; this branch has no option for both
                    // types.
                    int vTipo = fila.ItemArray[5].ToString().Contains("[E]") ? 0 : 1;
                    ExecMetadataWS(fecha, vTipo, true);
                }
            }
            catch (Exception e)
            {
                throw new Exception(string.Format("getParametersByRow: {0}", e.Message));
            }
        }

        /// <summary>
        /// Passes the call to CfdiDiario. A null result means no earlier request exists for that
        /// date and type, and callers launch a new one only in that case.
        /// </summary>
        private CLS_SolicitudInfo ExisteSolicitudPrevia(DateTime fecha, int Tipo)
        {
            try
            {
                return CfdiDiario.ExisteSolicitudPrevia(fecha, Tipo);
            }
            catch (Exception se)
            {
                throw new Exception(String.Format("ExisteSolicitudPrevia: {0}", se.Message));
            }
        }
        #endregion

        #region [FORM — METHODS]

        #endregion

        #region [FORM — EVENTS]


        /// <summary>
        /// Runs the setup in order. Missing company data throws, and the catch shows the message
        /// and closes the form. Next come the WS access check, the year and month combos, the
        /// company label, and last the business object, the callback and the splash that later
        /// handlers need.
        /// </summary>
        private void xANC620010_Load(object sender, EventArgs e)
        {
            try
            {
                //INICIA FORMULARIO EN MODO INICIAR
                FormNameBarStaticItem.Caption = this.Name;

                //Obtener Los datos de la Empresa
                CLS_CompaniaBAL oCompaniaBAL = new CLS_CompaniaBAL();
                CompanyInfo = oCompaniaBAL.GetCompaniaInfo();
                if (CompanyInfo == null)
                {
                    throw new Exception("Falta configurar los datos de la empresa");
                }
                //Verificacion de servicio activo de acceso por WS
                if (!CLS_RequestService.CanUseAnalysisByWS(CompanyInfo.Rfc))
                {
                    MessageBox.Show("No tiene acceso a las opciones de análisis de metadatos por WS\nContacte con soporte técnico.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    this.Close();
                }
                //Fin

                ProgramMessageBarStaticItem.Caption = CONFIG.ProjectName;

                #region Cargar anios en combobox

                int anioActual = DateTime.Now.Year;
                // Years run from 2014 through the current year inclusive. In 2025, for example,
                // anioResta is 11, so there are 12 items and index 11 holds 2025.
                int anioResta = anioActual - 2014;

                for (int i = 0; i <= anioResta; i++)
                {
                    AniocomboBoxEdit.Properties.Items.Add(2014 + i);
                }

                #endregion

                #region Cargar meses en combobox

                int mesActual = DateTime.Now.Month;
                // The leading blank entry makes each month's index equal to its month number,
                // which Consultar relies on.
                string[] meses = new string[] { "", "Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre" };
                MescomboBoxEdit.Properties.Items.AddRange(meses);

                #endregion

                #region Preselección de combos

                // Selects the current year, the last item, and the current month by its index.
                AniocomboBoxEdit.SelectedIndex = anioResta;
                MescomboBoxEdit.SelectedIndex = mesActual;

                #endregion

                #region Descripción de los datos de la empresa
                // Always true here, because a null CompanyInfo has already thrown.
                if (CompanyInfo != null)
                {
                    RFClabelControl.Text = String.Format("Datos de la empresa:  {0} - {1}", CompanyInfo.Rfc, CompanyInfo.RazonSocial);
                }
                #endregion

                CfdiDiario = new CLS_SatCfdiDiario_BAL();

                #region BackGround

                CallBack = new CLS_BackgroundCallBack();
                // The handler must be subscribed before any search starts; otherwise the
                // background steps would reach no one.
                CallBack.GralCallBack += CallBack_GralCallBack;

                #endregion

                #region Splash

                LoadingSplash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.InferiorLabelImportStructure, HorzAlignment.Default);

                #endregion
            }
            catch (Exception ex)
            {
                // Any setup failure shows its message and closes the form.
                MessageBox.Show(string.Format("xANC500010_Load: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                this.Close();
            }
        }

        /// <summary>
        /// bEnableEvents keeps a second query from starting while one is running. It and the cursor
        /// are restored by the FINISHED step, not here.
        /// </summary>
        private void SearchsimpleButton_Click(object sender, EventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    CallBack.RunMethod(new Thread(() => { this.Consultar(); }));
                }
            }
            catch (Exception)
            {
                // This runs only when the query could not be started; otherwise the end state is
                // set by the FINISHED callback.
                bEnableEvents = true;
                Cursor = Cursors.Default;
                this.CloseSplash();
            }
        }

        /// <summary>
        /// Handles the button in the recommendation cell. The button text is the recommendation,
        /// and the date comes from the focused row. It first builds a confirmation message using
        /// the same test order as ExecProcessByRow and returns without asking when nothing matches.
        /// Unlike the batch path, it never waits for the launched process, it reports an existing
        /// request, and it shows the analysis messages.
        /// </summary>
        private void repositoryItemButtonEdit1_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            try
            {
                ButtonEdit btn = (ButtonEdit)sender;
                DataRow selectedRow = gridView1.GetFocusedDataRow();
                String msj = String.Empty;
                // Column 0 of the focused row holds the day. If no row is focused the cast fails,
                // and the catch reports it.
                DateTime fecha = (DateTime)selectedRow.ItemArray[0];

                if (btn.Text.Contains("+500"))
                {
                    msj = String.Format("Está a punto de lanzar la descarga +500 para el {0}\n¿Desea continuar?",
                        fecha.ToString("dd/MM/yyyy"));
                }
                else if (btn.Text.Contains("WS") && !btn.Text.Contains("Metadatos"))
                {
                    // "[E]" is reported as Emitidos and anything else as Recibidos, matching the
                    // type code passed to the process.
                    msj = String.Format("Está a punto de lanzar la descarga WS de {1} para el {0}\n¿Desea continuar?",
                         fecha.ToString("dd/MM/yyyy"), btn.Text.Contains("[E]") ? "Emitidos" : "Recibidos");
                }
                else if (btn.Text.Contains("UUID"))
                {
                    msj = String.Format("Está a punto de lanzar la descarga por UUID para el {0}\n¿Desea continuar?",
                        fecha.ToString("dd/MM/yyyy"));
                }
                else if (btn.Text.Contains("Metadatos") && btn.Text.Contains("WS"))
                {
                    msj = String.Format("Está a punto de lanzar el analisis de metadatos por WS para el {0}\n¿Desea continuar?",
                        fecha.ToString("dd/MM/yyyy"));
                }
                else return;

                string parameters = string.Empty;
                if (MessageBox.Show(msj, "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                {
                    if (btn.Text.Contains("+500"))
                    {
                        // Same decoding as in ExecProcessByRow: 0 emitted, 1 received, 2 both.
                        int Tipo = btn.Text.Contains("[E]") ? 0 : (btn.Text.Contains("[R]") ? 1 : 2);
                        parameters = BuildArguments(gUsuario.Login, gUsuario.Password, "ANBL", fecha.ToString("yyyy-MM-dd"), fecha.ToString("yyyy-MM-dd"),
                            (Tipo == 0 || Tipo == 2) ? 1 : 0,
                            (Tipo == 1 || Tipo == 2) ? 1 : 0,
                            1,
                            0);
                        ExecProcess(parameters, false);
                    }
                    else if (btn.Text.Contains("WS") && !btn.Text.Contains("Metadatos"))
                    {
                        //Verificar si ya existe una solicitud del dia solicitado.
                        CLS_SolicitudInfo fileRequestCFDI = ExisteSolicitudPrevia(fecha, (btn.Text.Contains("[E]") ? 0 : 1));
                        if (fileRequestCFDI == null)
                        {
                            parameters = BuildArguments(gUsuario.Login, gUsuario.Password, "ANCM", fecha.ToString("yyyy-MM-dd"), fecha.ToString("yyyy-MM-dd"), (btn.Text.Contains("[E]") ? 0 : 1), 0, 0, 0);
                            ExecProcess(parameters, false);
                        }
                        else
                        {
                            // The existing request's status number is shown by its name in
                            // SolicitudSAT.Status.
                            MessageBox.Show(
                                String.Format(
                                    "Este día ya se encuentra procesando en la solicitud [{0}] con estatus [{1}], por lo cual no se procedera con el envió de solicitud.",
                                    fileRequestCFDI.IdSolicitud,
                                    Enum.GetName(typeof(SolicitudSAT.Status), fileRequestCFDI.EstatusAuditaNET)),
                                    "Informacion",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Information);
                        }
                    }
                    else if (btn.Text.Contains("UUID"))
                    {
                        int Tipo = btn.Text.Contains("[E]") ? 0 : (btn.Text.Contains("[R]") ? 1 : 2);
                        parameters = BuildArguments(
                            gUsuario.Login,
                            gUsuario.Password,
                            "ANEH",
                            fecha.ToString("yyyy-MM-dd"),
                            fecha.ToString("yyyy-MM-dd"),
                            (Tipo == 0 || Tipo == 2) ? 1 : 0,
                            (Tipo == 1 || Tipo == 2) ? 1 : 0,
                            1);
                        ExecProcess(parameters, false);
                    }
                    else if (btn.Text.Contains("Metadatos") && btn.Text.Contains("WS"))
                    {
                        int vTipo = btn.Text.Contains("[E]") ? 0 : 1;
                        ExecMetadataWS(fecha, vTipo, false);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("repositoryItemButtonEdit1_ButtonClick: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Launches AuditaNET.exe with the credentials and mode only, without dates, and does not
        /// wait. The finally block therefore re-enables events as soon as the launch returns.
        /// </summary>
        private void MasQuinientosbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;

                    string parameters = string.Empty;
                    parameters = BuildArguments(gUsuario.Login, gUsuario.Password, "ANBL");
                    ExecProcess(parameters, false);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("MasQuinientosbarButtonItem_ItemClick: {0}", ex.Message));
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Same pattern as the +500 button, but with the ANCM mode argument.
        /// </summary>
        private void WebServicebarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    string parameters = string.Empty;

                    parameters = BuildArguments(gUsuario.Login, gUsuario.Password, "ANCM");
                    ExecProcess(parameters, false);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("WebServicebarButtonItem_ItemClick: {0}", ex.Message));
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Runs every pending recommendation in the grid. It needs a DataSource from an earlier
        /// query and asks for confirmation. It disables its own button, processes each row whose
        /// recommendation is not exactly "OK", then starts a reload. The finally block restores the
        /// flag, the cursor and the button on every path.
        /// </summary>
        private void CorrerRecomendacionesbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;

                    if (ResumengridControl.DataSource != null)
                    {
                        if (MessageBox.Show(
                                "Está a punto de iniciar la ejecución de las recomendaciones de los datos actuales. Este proceso puede tomar su tiempo, según la cantidad de análisis y descargas a realizar.\n¿Desea continuar?",
                                "Informacion",
                                MessageBoxButtons.YesNo,
                                MessageBoxIcon.Information) == DialogResult.No)
                        {
                            // Returning here still runs the finally block, which undoes the guard
                            // and re-enables the button.
                            return;
                        }

                        CorrerRecomendacionesbarButtonItem.Enabled = false;

                        // Copies the rows the view currently holds, in the view's order, so later
                        // grid changes do not affect the loop.
                        DataTable dtCorrer = ((DataView)gridView1.DataSource).ToTable();
                        gridView1.ExpandAllGroups();
                        gridView1.MoveFirst();
                        foreach (DataRow row in dtCorrer.Rows)
                        {
                            // The focused row follows the loop. With groups expanded, each month
                            // starts with a group row, so an extra MoveNext on day 1 steps past
                            // it, assuming each month's rows begin on day 1.
                            if (Convert.ToDateTime(row.ItemArray[0]).Day == 1)
                            {
                                gridView1.MoveNext();
                            }
                            // Only the exact text "OK" is skipped. Any other text goes to
                            // ExecProcessByRow, which ignores text it does not recognise.
                            if (!row.ItemArray[5].ToString().Equals("OK"))
                            {
                                // An exception from any row stops the rest of the loop and the
                                // reload; the catch below shows it.
                                ExecProcessByRow(row);
                            }
                            gridView1.MoveNext();
                        }

                        #region Recarga

                        // Queries the same year and month again so that the grid reflects the
                        // actions just run.
                        CallBack.RunMethod(new Thread(() => { this.Consultar(); }));

                        #endregion

                        MessageBox.Show("Proceso Finalizado", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    else
                    {
                        MessageBox.Show("Tabla Vacia\nFavor de consultar primero una fecha.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }


            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("CorrerRecomendacionesbarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
                CorrerRecomendacionesbarButtonItem.Enabled = true;
            }
        }

        /// <summary>
        /// All rows share one repository button, so its caption is set to the cell value just
        /// before each recommendation cell is drawn, and each row shows its own text. Errors such
        /// as a null value are swallowed so that drawing continues.
        /// </summary>
        private void gridView1_CustomDrawCell(object sender, DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs e)
        {
            try
            {
                if (e.Column == RecomendaciongridColumn)
                {
                    repositoryItemButtonEdit1.Buttons[0].Caption = e.CellValue.ToString();
                }
            }
            catch (Exception) { }

        }

        /// <summary>
        /// Detail-view painter. The detail row's "+500" value marks the count cells: 1 flags the
        /// emitted cell, 2 the received cell, and 3 both. A flagged cell gets the warning image
        /// stored at index 5 of GeneralSmallImageCollection. A null value converts to 0 and gets no
        /// icon.
        /// </summary>
        private void gridView2_CustomDrawCell(object sender, DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs e)
        {
            try
            {
                GridView view = sender as GridView;

                if (e.Column.FieldName == "EmitidoSAT")
                {
                    int comparativo = Convert.ToInt16(view.GetRowCellValue(e.RowHandle, "+500"));

                    if (comparativo == 1 ||
                        comparativo == 3)
                    {
                        // The context image must be set on the cell's own view info, and
                        // CalcViewInfo recomputes the layout so that the image is taken into
                        // account when the cell is drawn.
                        var editor = (TextEditViewInfo)((GridCellInfo)e.Cell).ViewInfo;
                        if (editor != null)
                        {
                            editor.ContextImage = GeneralSmallImageCollection.Images[5];
                            editor.CalcViewInfo();
                        }
                    }
                }

                if (e.Column.FieldName == "RecibidoSAT")
                {
                    int comparativo = Convert.ToInt16(view.GetRowCellValue(e.RowHandle, "+500"));

                    if (comparativo == 2 ||
                        comparativo == 3)
                    {
                        var editor = (TextEditViewInfo)((GridCellInfo)e.Cell).ViewInfo;
                        if (editor != null)
                        {
                            editor.ContextImage = GeneralSmallImageCollection.Images[5];
                            editor.CalcViewInfo();
                        }
                    }
                }
            }
            catch (Exception)
            {
                // Do nothing
            }
        }

        #endregion

        #region [FORM — AUXILIAR METHODS]

        #endregion

        #region [BACKGROUND-EVENTS]

        /// <summary>
        /// Applies the steps fired by Consultar. Step names it does not know are ignored.
        /// </summary>
        void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                switch (e.Response.StepCustom)
                {
                    case "BEGIN":
                        // BEGIN repeats the guard and cursor set by the search button, so the
                        // batch reload, which bypasses that button, also blocks new actions.
                        bEnableEvents = false;
                        Cursor = Cursors.WaitCursor;
                        LoadingSplash.Show();
                        break;
                    case "SHOWSPLASH":
                        LoadingSplash.SetCaption(e.Response.MssgGral);
                        LoadingSplash.SetDescription(e.Response.MssgDet);
                        break;
                    case "SHOWFORM":
                        // Replaces any earlier result with the new first table.
                        ResumengridControl.DataSource = (DataTable)e.Response.Obj;
                        ResumengridControl.Refresh();
                        break;
                    case "ERROR":
                        // ERROR leaves the cursor alone, because FINISHED always follows and
                        // resets it.
                        bEnableEvents = true;
                        LoadingSplash.Hide();
                        MessageBox.Show(e.Response.MssgGral, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                    case "FINISHED":
                        bEnableEvents = true;
                        Cursor = Cursors.Default;
                        LoadingSplash.Hide();
                        break;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("CallBack_GralCallBack: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        #endregion
    }
}
