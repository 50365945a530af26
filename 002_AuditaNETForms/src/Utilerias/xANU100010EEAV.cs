/*
 * Windows form that exports SAT master records to .xls files with SpreadsheetGear, one day at a
 * time, over a whole month or a day range inside it. Callers set anio and mes, and optionally
 * frmOrigen, frmTipoComprobante and day4File, before the form loads, because the Load handler
 * turns them into editor values and the default whole-month range. The Exportar button validates
 * the filters, copies them off the controls and starts BeginProcessdaybysheet (one workbook, a
 * sheet per day) or BeginProcessdaybyFile (a file per day) on a background thread through
 * callback. The worker reports each step as a tagged response, and CallBack_GralCallBack switches
 * on that tag to drive the splashes, the status text, the log memo and the inherited bEnableEvents
 * guard.
 */
#pragma warning disable 1591
using System;
using System.Windows.Forms;


using LORVAVEX.MINETRA.CoreFoundation;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA.BackgroundTask;
using System.Data;

using LORVAVEX.EVRERA.Controls;
using System.Threading;
using System.Collections.Generic;
using System.Linq;
using DevExpress.XtraEditors;


namespace AuditaNET.Forms.Utilerias
{
    public partial class xANU100010EEAV : eBookGeneralRibbonForm
    {

        /// <summary>
        /// Year the form opens on. Load copies it into AniospinEdit and builds the date range from
        /// it, so it must be a valid year. A value of 0 makes the DateTime constructor throw, and
        /// the form then shows the error and closes.
        /// </summary>
        public int anio { get; set; }
        /// <summary>
        /// Month name. Load assigns it as MescomboBoxEdit.SelectedItem, so it must equal one of the
        /// combo's Spanish names exactly. Otherwise SelectedIndex stays -1, the month becomes 0 and
        /// the date range cannot be built.
        /// </summary>
        public string mes { get; set; }
        /// <summary>
        /// Preset origin. When it is non-empty it is shown and the origin editor is disabled. When
        /// it is null or empty the user picks the origin through the help lookup.
        /// </summary>
        public string frmOrigen { get; set; }
        /// <summary>
        /// Preset document type, handled the same way as frmOrigen but for TipoDocumentobuttonEdit.
        /// </summary>
        public string frmTipoComprobante { get; set; }

        /// <summary>
        /// Runs the export thread and carries its progress responses back to CallBack_GralCallBack.
        /// It is created and subscribed in Load, so an export can only start after the form has
        /// loaded.
        /// </summary>
        CLS_BackgroundCallBack callback;
        /// <summary>
        /// Generic "processing" splash, driven by the SHOWLOADING, HIDELOADING and PROGRESSLOADING
        /// steps.
        /// </summary>
        CTRL_LoadingSplash LoadingSplash;
        /// <summary>
        /// Percentage splash, driven by the SHOWPROGRESS, PROGRESSEXPORT and HIDEPROGRESS steps.
        /// </summary>
        CTRL_LoadingSplash ProgressSplash;

        /// <summary>
        /// Maximum rows per sheet or per file; a day with more rows is split into parts of this
        /// size. It stays under the 65,536-row cap of the .xls format that both exports write with
        /// Excel8.
        /// </summary>
        private int limite = 50000;
        /// <summary>
        /// Set true at the end of Load, so the year and month change handlers ignore the values
        /// that Load itself assigns.
        /// </summary>
        private bool isloadcomplete = false;
        /// <summary>
        /// Root output folder, filled in Load as Auditanet_XLSDet under the application folder.
        /// Both exports write below it, in &lt;root&gt;\&lt;Anio&gt;\&lt;Mes&gt;.
        /// </summary>
        private string outXLSPath = string.Empty;

        /// <summary>
        /// Initial state of day4FilecheckEdit, applied in Load. The designer hides that checkbox's
        /// layout item, so this field is what chooses the per-file export.
        /// </summary>
        public bool day4File = false;

        //------------------------------------------------------------------------------------------------------------
        //-----------------------------------------------------------------------------------------------------------

        public xANU100010EEAV()
        {
            // Builds the controls only; the editors get their values later, in the Load handler.
            InitializeComponent();
        }


        public void LoadDataSource()
        {
            try
            {
                // Shows the form's Name in the status bar; any failure is reported in a message
                // box instead of being passed on.
                FormNameBarStaticItem.Caption = Name;
            }
            catch (Exception ex)
            {
                MessageBox.Show("LoadDataSource: " + ex.Message);
            }
        }

        /// <summary>
        /// Opens the named help lookup for the given editor. It resolves the help name to an id,
        /// loads that help's definition, then hands both the control and the definition to
        /// CLS_PERFORMHELP. An id of zero or less, or a null definition, throws with the help name
        /// in the message; the button handlers show that message.
        /// </summary>
        private void CargaAyuda(object ControlTextBox, string HelpName)
        {
            CLS_HELP BALHelp = new CLS_HELP();

            int iHelpId = BALHelp.GetHelpId(HelpName);

            if (iHelpId <= 0)
                throw new Exception(string.Format("No existe la ayuda [{0}] en el proyecto.", HelpName));

            // The id found above is what selects the definition; a definition that cannot be found
            // stops the lookup before anything is shown.
            CLS_TabEstInfo HelpTBL = BALHelp.GetHelp(iHelpId);//Obtenemos la informacion de la Ayuda sobre el Grid.

            if (HelpTBL == null)
                throw new Exception(string.Format("No fue posible encontrar la ayuda [{0}].", HelpName));

            CLS_PERFORMHELP PerformHelp = new CLS_PERFORMHELP(ControlTextBox, HelpTBL, false, "", 0);
            PerformHelp.PerformHelp();
        }

        /// <summary>
        /// Runs with bEnableEvents false so that no handler reacts during setup. It copies the
        /// caller's properties into the editors and derives the default full-month range. For mes
        /// "Febrero" in a leap year, SelectedIndex is 1, so the range runs from day 1 to day 29 of
        /// month 2. Any exception shows a message and closes the form, for example an unknown month
        /// name giving month 0. The finally block re-enables events and restores the cursor in
        /// every case.
        /// </summary>
        private void xANU100010EEAV_Load(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                try
                {
                    FormNameBarStaticItem.Caption = Name;
                    bEnableEvents = false;
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;

                    // The subscription has to exist before any export starts, because the workers
                    // report only through this object.
                    callback = new CLS_BackgroundCallBack();
                    callback.GralCallBack += new EventHandler<CLS_BackgroundResponse>(CallBack_GralCallBack);
                    // Every export writes below this folder; the workers add the year and month
                    // subfolders.
                    outXLSPath = System.IO.Path.Combine(Application.StartupPath, "Auditanet_XLSDet");

                    LoadingSplash = new  CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.Common, DevExpress.Utils.HorzAlignment.Center);
                    ProgressSplash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.SplashProgress, DevExpress.Utils.HorzAlignment.Center);

                    // Year and month come only from the caller; both editors are disabled in the
                    // designer.
                    AniospinEdit.EditValue = this.anio;

                    MescomboBoxEdit.SelectedItem = this.mes;

                    OrigenbuttonEdit.Text = this.frmOrigen;

                    TipoDocumentobuttonEdit.Text = this.frmTipoComprobante;

                    // Origin and document type stay editable only when the caller passed nothing,
                    // so a preset filter cannot be changed from the form.
                    OrigenbuttonEdit.Enabled = string.IsNullOrEmpty(this.frmOrigen);

                    TipoDocumentobuttonEdit.Enabled = string.IsNullOrEmpty(this.frmTipoComprobante);


                    // First and last day of the selected month. This matches the designer default,
                    // where FullMonthcheckEdit is checked and the date editors are hidden.
                    FInicialdateEdit.DateTime = new DateTime(Convert.ToInt32(AniospinEdit.EditValue), MescomboBoxEdit.SelectedIndex + 1, 1);
                    FFinaldateEdit.DateTime = new DateTime(Convert.ToInt32(AniospinEdit.EditValue), MescomboBoxEdit.SelectedIndex + 1, DateTime.DaysInMonth(Convert.ToInt32(AniospinEdit.EditValue), MescomboBoxEdit.SelectedIndex + 1));

                    // Only sets the checkbox; the export mode is read from it when Exportar is
                    // clicked.
                    day4FilecheckEdit.Checked = day4File;

                    // From here on, the year and month change handlers recompute the range.
                    isloadcomplete = true;
                }
                catch(Exception ex)
                {
                    MessageBox.Show(string.Format("xANU100010EEAV_Load:{0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    // Closing on any load error keeps the form from being used without callback,
                    // the splashes or a valid range.
                    this.Close();
                }
                finally
                {
                    bEnableEvents = true;
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Validates the filters, then starts one export thread. The checks run in order: the year
        /// must be at least 2011, a month must be set, then FormIsValid runs. FormIsValid throws
        /// its own messages into this catch instead of returning false.
        /// </summary>
        private void BuildBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            
            if (bEnableEvents)
            {
                try
                {
                    if (Convert.ToInt32(AniospinEdit.EditValue) < 2011)
                    {
                        MessageBox.Show("Debe establecer un año superior al 2010.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        bEnableEvents = true;
                        return;
                    }
                    // Reads SelectedItem directly, so this check depends on Load having placed a
                    // month in the combo.
                    if (string.IsNullOrEmpty(MescomboBoxEdit.SelectedItem.ToString()))
                    {
                        MessageBox.Show("Debe establecer un mes.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        bEnableEvents = true;
                        return;
                    }
                    if(!FormIsValid())
                    {
                        return;
                    }
                    // Clears the log memo, so the MESSAGEMEM lines of this run start fresh.
                    InformacionmemoEdit.Text = string.Empty;
                    // A new thread starts only when none exists or the previous one has ended; a
                    // click during a running export does nothing.
                    if (callback.ThreadToRun == null || !callback.ThreadToRun.IsAlive)
                    {
                        SetProgramMessage("Intentando exportar información a Excel...");
                        // Lets the status message paint before the worker thread is created.
                        Application.DoEvents();

                        // Filter values are copied into locals on the UI thread, so the lambdas
                        // hand plain values to the worker. The RFC texts and the full-month flag
                        // are read by the worker itself through Invoke.
                        string mesCon = MescomboBoxEdit.SelectedItem.ToString();
                        int anioCon = Convert.ToInt32(AniospinEdit.EditValue);
                        string origenCon = OrigenbuttonEdit.Text;
                        DateTime FIniCon = FInicialdateEdit.DateTime;
                        DateTime FFinCon = FFinaldateEdit.DateTime;
                        string tipoComprobante = TipoDocumentobuttonEdit.Text;

                        // Checked means a file per day and per part; unchecked means one workbook
                        // with a sheet per day and per part.
                        if (day4FilecheckEdit.Checked)
                            callback.RunMethod(new Thread(() => BeginProcessdaybyFile(mesCon, anioCon, origenCon, FIniCon, FFinCon, tipoComprobante)));
                        else
                            callback.RunMethod(new Thread(() => BeginProcessdaybysheet(mesCon, anioCon, origenCon, FIniCon, FFinCon, tipoComprobante)));
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
        }

        private void DropBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                try
                {

                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
        }

        /// <summary>
        /// Applies each step tag fired by the export workers; tags not listed are ignored.
        /// SHOWLOADING and SHOWPROGRESS set bEnableEvents to false. HIDELOADING and FINALLY set it
        /// back, while HIDEPROGRESS only hides the splash, so the form's handlers stay blocked
        /// until FINALLY arrives. If applying a step throws, the catch shows the error and restores
        /// the loading splash, the status text, the events flag and the cursor.
        /// </summary>
        private void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                switch (e.Response.StepCustom)
                {
                    #region Cases

                    // Hides both splashes and restores events and the cursor before the warning is
                    // shown, so the form is usable again once the box closes. The worker fires
                    // FINALLY afterwards, which repeats the reset.
                    case "ERROR":
                        SetProgramMessage(string.Empty);
                        LoadingSplash.Hide();
                        ProgressSplash.Hide();
                        bEnableEvents = true;
                        this.Cursor = System.Windows.Forms.Cursors.Default;
                        MessageBox.Show(string.Format("El proceso terminó con error: {0}", e.Response.MssgError), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        break;

                    // Only shows the notice; the splashes and the events flag are restored by the
                    // FINALLY step that follows.
                    case "CANCELLED":
                        MessageBox.Show("Proceso cancelado por el usuario.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;

                    // Blocks the form's handlers while the generic splash is up.
                    case "SHOWLOADING":
                        bEnableEvents = false;
                        LoadingSplash.Show("Procesando", "Espere un momento...");
                        break;

                    // Resets the bar to zero before showing it, so a second export does not start
                    // at the previous run's value.
                    case "SHOWPROGRESS":
                        bEnableEvents = false;
                        ProgressSplash.SetProgressValue(0);
                        ProgressSplash.Show("Exportando Informacion", "Espere un momento...");
                        break;

                    // Hiding the generic splash is also what re-enables events for that splash.
                    case "HIDELOADING":
                        LoadingSplash.Hide();
                        bEnableEvents = true;
                        break;

                    case "HIDEPROGRESS":
                        ProgressSplash.Hide();
                        break;

                    case "PROGRESSEXPORT":
                        ProgressSplash.SetDescription(string.Format("{0}", e.Response.StrValue));
                        // Entry 0 is the progress count and entry 1 the total, and the result is
                        // an integer percentage. For example, day index 14 of a 31-day range gives
                        // 1400 / 31 = 45. The workers send the day count plus one as the total, so
                        // it is at least 1 whenever the start date is not after the end date.
                        ProgressSplash.SetProgressValue((Convert.ToInt32(e.Response.DictionaryList[0].Value) * 100) / Convert.ToInt32(e.Response.DictionaryList[1].Value));
                        break;

                    // Replaces the generic splash caption with the worker's text.
                    case "PROGRESSLOADING":
                        LoadingSplash.SetCaption(string.Format(e.Response.StrValue));
                        break;

                    case "FINISHED":
                        // Adds "Resultados:" and the worker's text only when there is any; the
                        // workers put the no-data notice there.
                        MessageBox.Show("Proceso finalizado" + ((!string.IsNullOrWhiteSpace(e.Response.StrValue) ? string.Format("{0}Resultados:{0}{1}", Environment.NewLine, e.Response.StrValue) : string.Empty)), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;

                    // Status bar text; the workers send the current day and stage here.
                    case "MESSAGE":
                        SetProgramMessage(e.Response.StrValue);
                        break;

                    case "MESSAGEMEM":
                        // Appends each line to the read-only memo, separated by newlines, so the
                        // memo builds up a per-day log of the run.
                        if (string.IsNullOrEmpty(InformacionmemoEdit.Text))
                        {
                            InformacionmemoEdit.Text =  e.Response.StrValue;
                        }
                        else
                        {
                            InformacionmemoEdit.Text = string.Format("{0}{1}{2}", InformacionmemoEdit.Text, Environment.NewLine ,e.Response.StrValue);
                        }
                        break;

                    // The worker's finally block fires this on every outcome, so it is the one
                    // step sure to undo SHOWPROGRESS and restore the form.
                    case "FINALLY":
                        LoadingSplash.Hide();
                        ProgressSplash.Hide();
                        SetProgramMessage(string.Empty);
                        bEnableEvents = true;
                        this.Cursor = System.Windows.Forms.Cursors.Default;
                        break;

                    #endregion Cases
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("Callback_GralCallBack: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                LoadingSplash.Hide();
                SetProgramMessage(string.Empty);
                bEnableEvents = true;
                this.Cursor = System.Windows.Forms.Cursors.Default;
            }
        }

        /// <summary>
        /// Reruns LoadDataSource under a wait cursor and clears the status text afterwards.
        /// </summary>
        private void LoadDatasimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                try
                {
                    this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                    LoadDataSource();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                    SetProgramMessage(string.Empty);
                }
            }
        }

        /// <summary>
        /// Opens the year help lookup on the editor that was clicked. bEnableEvents stays false
        /// during the lookup, so no other handler reacts to the value it sets.
        /// </summary>
        private void AniobuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {                    
                    CargaAyuda(sender, "AYUDA-Anios-");
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Month help lookup, run only while the month combo is enabled, with the same events guard
        /// as the year lookup.
        /// </summary>
        private void MesbuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            if (bEnableEvents && MescomboBoxEdit.Enabled)
            {
                bEnableEvents = false;
                try
                {                    
                    CargaAyuda(sender, "AYUDA-Meses-");
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Origin help lookup; it does nothing when a preset frmOrigen has disabled the origin
        /// editor.
        /// </summary>
        private void OrigenbuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            if (bEnableEvents && OrigenbuttonEdit.Enabled)
            {
                bEnableEvents = false;
                try
                {                    
                    CargaAyuda(sender, "AYUDA-OrigenComprobante");
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        

        private void Progresstimer_Tick(object sender, EventArgs e)
        {
        }
        //--------------------------------------------------------------
        //--------------------------------------------------------------
        private void BeginProcessdaybysheet(string Mes, int Anio, string Origen, DateTime FechaInicial, DateTime FechaFinal, string TipoComprobante)
        {
            
            // Worker for the one-workbook export. It runs off the UI thread, so it reads controls
            // only through Invoke and reports everything else through callback. It walks the days
            // from FechaInicial to FechaFinal, queries each day, writes that day's rows to new
            // sheets, and saves the workbook once at the end. The inner catch hides the progress
            // splash and rethrows. The outer catch reports CANCELLED when callback has a
            // cancellation pending and ERROR otherwise; FINALLY is fired in every case.
            try
            {
                string sHayErrores = string.Empty;
                string strMessError = string.Empty;

                try
                {
                    #region Declaracion de Variables

                    string outXLSFile = string.Empty;
                    string outXLSFileAll = string.Empty;
                    string finalpath = string.Empty;
                    string ccEmisor = string.Empty;

                    // Invoke runs these reads on the UI thread, because the worker must not touch
                    // control properties directly.
                    string rfcEmisor = (string)Invoke(new Func<string>(() => RFCEmisortextEdit.Text));
                    string rfcReceptor = (string)Invoke(new Func<string>(() => RFCReceptortextEdit.Text));
                    bool fullMonth = (bool)Invoke(new Func<bool>(() => FullMonthcheckEdit.Checked));

                    #endregion Declaracion de Variables

                    
                    // The output folder <root>\<Anio>\<Mes> is created when it is missing; a
                    // creation failure ends the export through the ERROR path.
                    finalpath = System.IO.Path.Combine(outXLSPath, Anio.ToString());
                    finalpath = System.IO.Path.Combine(finalpath, Mes);

                    //Comprueba Directorio de salida.
                    if (!System.IO.Directory.Exists(finalpath))
                    {
                        try
                        {
                            System.IO.Directory.CreateDirectory(finalpath);
                        }
                        catch (Exception ex)
                        {
                            throw ex;
                        }
                    }

                    // The file name gets an RFC tag only when exactly one RFC filter is filled:
                    // "_[RFCCliente-X]" for the client or "_[RFCProveedor-X]" for the supplier.
                    // With both empty the tag is empty, and FormIsValid rejects both being filled.
                    if (string.IsNullOrWhiteSpace(rfcEmisor) && !string.IsNullOrWhiteSpace(rfcReceptor))
                    {
                        ccEmisor = "_[RFCCliente-" + (rfcReceptor) + "]";
                    }
                    if (!string.IsNullOrWhiteSpace(rfcEmisor) && string.IsNullOrWhiteSpace(rfcReceptor))
                    {
                        ccEmisor = "_[RFCProveedor-" + (rfcEmisor) + "]"; 
                    }

                    // Example with Origen O, TipoComprobante T, Mes Marzo and no RFC: the full
                    // month gives "O_T_Marzo_<Anio>.xls", and a range from day 5 to day 12 gives
                    // "O_T_Marzo[5-12]_<Anio>.xls".
                    if (fullMonth)
                    {
                        outXLSFileAll = string.Format(@"{0}\{1}_{2}{5}_{3}_{4}.xls", finalpath, Origen, TipoComprobante, Mes, Anio, ccEmisor);
                    }
                    else
                    {
                        outXLSFileAll = string.Format(@"{0}\{1}_{2}{7}_{3}[{5}-{6}]_{4}.xls", finalpath, Origen, TipoComprobante, Mes, Anio, FechaInicial.Day, FechaFinal.Day, ccEmisor);
                    }

                    // -----------------------------------------------------------
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWPROGRESS" });

                    // One workbook is filled across all days. The first sheet written goes into
                    // the sheet at index 0 that the new workbook already has, and each later one
                    // gets an added sheet.
                    SpreadsheetGear.IWorkbook workbook = SpreadsheetGear.Factory.GetWorkbook();
                    // contadorHojas counts the sheets written and is the index of the next one; k
                    // counts the days processed and drives the progress percentage.
                    int contadorHojas = 0;
                    int k = 0;

                    DateTime dtFI = FechaInicial;
                    DateTime dtFF = FechaFinal;

                    string message = string.Empty;

                    var dif = dtFF - dtFI;
                    // The progress total is this value plus one, since both ends are included: day
                    // 5 to day 12 is 7 days apart but 8 iterations.
                    var diferenciaEnDias = dif.Days;

                    for (DateTime fecha = dtFI; fecha <= dtFF; fecha = fecha.AddDays(1))
                    {
                        // Day label made of the day, the Spanish month name and the year joined by
                        // hyphens; it is used in the status, progress and memo texts.
                        message = string.Format("{0}-{1}-{2}",fecha.Day, GetMonthName(fecha.Month), fecha.Year);
                        callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGE", StrValue = string.Format("Consultando información {0}", message) });
                        callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESSEXPORT",
                            DictionaryList = new List<System.Collections.DictionaryEntry>() { new System.Collections.DictionaryEntry("Progreso", k), new System.Collections.DictionaryEntry("Total", diferenciaEnDias + 1) }, 
                            StrValue = string.Format("Consultando información {0}", message) });


                        DataTable Info2ExcelDT = new DataTable();
                        CLS_gMaestraSAT_BAL bal = new CLS_gMaestraSAT_BAL();
                        CLS_gMaestraSATFieldNames fieldNames = new CLS_gMaestraSATFieldNames();

                        // One query per day with the same filters. A null or empty result counts
                        // as a day with no records and adds no sheet.
                        Info2ExcelDT = bal.GetEntityObjectsbyMesAñoExportExcelDaybyDay(Mes, Anio, false, fieldNames, Origen, fecha, TipoComprobante, rfcEmisor, rfcReceptor);

                        if ((Info2ExcelDT != null) && (Info2ExcelDT.Rows.Count > 0))
                        {
                            callback.FireEvent(new CLS_BackgroundResponseInfo
                            {
                                StepCustom = "PROGRESSEXPORT",
                                DictionaryList = new List<System.Collections.DictionaryEntry>() { new System.Collections.DictionaryEntry("Progreso", k), new System.Collections.DictionaryEntry("Total", diferenciaEnDias + 1) },
                                StrValue = string.Format("Procesando información {0}", message)
                            });
                            callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGE", StrValue = string.Format("Exportando información {0}", message) });
                            // Records each day's row count in the memo log.
                            callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGEMEM", StrValue = string.Format("Procesando información {0} - {1} Registros",message, Info2ExcelDT.Rows.Count) });


                            #region
                            // Number of parts the day needs, rounded up: 120,000 rows / 50,000 =
                            // 2.4, which becomes 3.
                            double t = (double)Info2ExcelDT.Rows.Count;
                            double d = Convert.ToDouble(limite);
                            double division = t / d;
                            int shetcount = (int)Math.Ceiling(division);

                            if (shetcount == 0) { shetcount = 1; }

                            // Days above limite are split. Rows are copied into auxDt, and auxDt
                            // is flushed to a sheet when it holds limite rows or when the last row
                            // is reached. For 120,000 rows the flushes happen at rows 50,000,
                            // 100,000 and 120,000, giving parts of 50,000, 50,000 and 20,000. A
                            // day with exactly limite rows takes the single-sheet branch instead.
                            if (Info2ExcelDT.Rows.Count > limite)
                            {
                                int contador = 0;
                                int parte = 1;
                                int filaReco = 1;
                                // Clone copies only the columns, so each part starts empty with
                                // the same schema.
                                DataTable auxDt = Info2ExcelDT.Clone();

                                Info2ExcelDT.AsEnumerable().ToList<DataRow>().ForEach(dtrow =>
                                {
                                    auxDt.ImportRow(dtrow);
                                    contador++;

                                    // filaReco is the 1-based position of the current row, so
                                    // equality with Rows.Count marks the last row. When both
                                    // conditions hold at once, as at row 100,000 of a 100,000-row
                                    // day, the part is flushed only once.
                                    if (contador == limite || filaReco == Info2ExcelDT.Rows.Count)
                                    {

                                        // The workbook's first sheet is reused; every later part
                                        // gets a newly added sheet.
                                        if (contadorHojas != 0)
                                        {
                                            workbook.Worksheets.Add();
                                        }

                                        SpreadsheetGear.IWorksheet worksheet = workbook.Worksheets[contadorHojas];
                                        SpreadsheetGear.IRange range = worksheet.Cells["A1"];
                                        // Writes the part starting at A1; AllText writes every
                                        // value as text.
                                        range.CopyFromDataTable(auxDt, SpreadsheetGear.Data.SetDataFlags.AllText);
                                        worksheet.UsedRange.Columns.AutoFit();

                                        // Names a sheet like "5-Marzo_Parte2". parte restarts at 1
                                        // for each day, and the day prefix keeps the names apart
                                        // within the workbook.
                                        worksheet.Name = string.Format("{0}-{1}_Parte{2}",fecha.Day, GetMonthName(fecha.Month), parte);

                                        auxDt = new DataTable();
                                        // A fresh empty copy of the schema for the next part, with
                                        // the row counter reset.
                                        auxDt = Info2ExcelDT.Clone();
                                        contador = 0;

                                        parte++;
                                        contadorHojas++;
                                    }
                                    filaReco++;
                                });
                            }
                            else
                            {
                                if (contadorHojas != 0)
                                {
                                    workbook.Worksheets.Add();
                                }

                                SpreadsheetGear.IWorksheet worksheet = workbook.Worksheets[contadorHojas];
                                SpreadsheetGear.IRange range = worksheet.Cells["A1"];
                                range.CopyFromDataTable(Info2ExcelDT, SpreadsheetGear.Data.SetDataFlags.AllText);
                                worksheet.UsedRange.Columns.AutoFit();

                                // A day that fits on one sheet is named like "5-Marzo".
                                worksheet.Name = string.Format("{0}-{1}",fecha.Day, GetMonthName(fecha.Month));
                                contadorHojas++;
                            }
                            #endregion
                        }
                        else
                        {
                            // Days without rows still advance k, so the progress bar moves through
                            // empty days too.
                            callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGE", StrValue = string.Format("{0} - Sin Registros", message) });
                            callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGEMEM", StrValue = string.Format("Procesando información {0} - 0 Registros", message ,0) });
                        }

                        k++;
                    }

                    // No sheet written means no day had data; this notice travels with FINISHED as
                    // the result text.
                    if (contadorHojas == 0)
                    {
                        strMessError = "No se encontró información en el periodo seleccionado.";
                    }

                    // At this point k equals the number of days, so k - 1 sends the last day's
                    // progress, and the final step below sends k for 100 percent.
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESSEXPORT", 
                        DictionaryList = new List<System.Collections.DictionaryEntry>() { new System.Collections.DictionaryEntry("Progreso", k - 1), new System.Collections.DictionaryEntry("Total", diferenciaEnDias + 1) }, 
                        StrValue = string.Format("Guardando información") });

                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGEMEM", StrValue = string.Format("Guardando información") });
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGE", StrValue = string.Format("Guardando información") });

                    // An existing file with the same name is deleted first; a failed delete is
                    // ignored and SaveAs runs anyway.
                    if (System.IO.File.Exists(outXLSFileAll))
                    {
                        try
                        {
                            System.IO.File.Delete(outXLSFileAll);
                        }
                        catch (Exception)
                        {
                        }
                    }

                    // Excel8 writes the .xls format, which matches the extension in the name.
                    workbook.SaveAs(outXLSFileAll, SpreadsheetGear.FileFormat.Excel8);
                    workbook.Close();
                    

                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESSEXPORT",
                        DictionaryList = new List<System.Collections.DictionaryEntry>() { new System.Collections.DictionaryEntry("Progreso", k), new System.Collections.DictionaryEntry("Total", diferenciaEnDias + 1) }, 
                        StrValue = string.Format("Proceso Finalizado") });

                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGEMEM", StrValue = string.Format("Proceso Finalizado") });
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGE", StrValue = string.Format("Proceso Finalizado") });

                    #region Comprobar Libro

                    // When no day had data, the empty workbook saved above is removed again, which
                    // also skips the open prompt below.
                    if (contadorHojas == 0)
                    {
                        if (System.IO.File.Exists(outXLSFileAll))
                        {
                            try
                            {
                                System.IO.File.Delete(outXLSFileAll);
                            }
                            catch (Exception)
                            {
                            }
                        }
                    }
                    #endregion Comprobar Libro

                    #region Abrir Archivo
                    if (System.IO.File.Exists(outXLSFileAll))
                    {
                        // The prompt goes through Invoke so the message box runs on the UI thread
                        // and belongs to the form. A failure to open the file is ignored.
                        if ((DialogResult)Invoke(new Func<DialogResult>(() => MessageBox.Show(this, string.Format("Información exportada, ¿Desea abrir el archivo Excel?\n"), "Seleccione una opción", MessageBoxButtons.YesNo))) == DialogResult.Yes)
                        {
                            try
                            {
                                CLS_Excel.OpenExcelFile(outXLSFileAll);
                            }
                            catch (Exception)
                            {
                            }
                        }
                    }

                    #endregion Abrir Archivo
                }
                catch (Exception ex)
                {
                    // Hides the percentage splash before rethrowing; the outer catch then chooses
                    // between CANCELLED and ERROR.
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "HIDEPROGRESS" });
                    throw ex;
                }

                //If all went well...
                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED", StrValue = strMessError });
            }
            catch (Exception ex)
            {
                // Cancellation is read from callback, so any exception raised while a cancel is
                // pending is reported as a user cancel.
                if (callback.CancellationPending)
                {
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "CANCELLED" });
                }
                else
                {
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = string.Format("BeginProcess: {0}", ex.Message) });
                }
            }
            finally
            {
                // Always fired last, so CallBack_GralCallBack can restore the splashes, the events
                // flag and the cursor on success, error or cancel.
                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINALLY" });
            }
        }
        //------------------------------------------------------------------------------------------------------------
        //------------------------------------------------------------------------------------------------------------
        private void BeginProcessdaybyFile(string Mes, int Anio, string Origen, DateTime FechaInicial, DateTime FechaFinal, string TipoComprobante)
        {
            
            // Worker for the per-file export. It follows the same folder, filter, progress and
            // error flow as BeginProcessdaybysheet. The difference is that each day, or each part
            // of a day above limite, is saved at once to its own workbook, and no file is offered
            // for opening at the end.
            try
            {
                string sHayErrores = string.Empty;
                string strMessError = string.Empty;

                try
                {
                    string outXLSFile = string.Empty;
                    string FinalFileName = string.Empty;
                    string rfcEmisor = (string)Invoke(new Func<string>(() => RFCEmisortextEdit.Text));
                    string rfcReceptor = (string)Invoke(new Func<string>(() => RFCReceptortextEdit.Text));
                    bool fullMonth = (bool)Invoke(new Func<bool>(() => FullMonthcheckEdit.Checked));
                    string finalpath = string.Empty;
                    string ccEmisor = string.Empty;

                    

                    finalpath = System.IO.Path.Combine(outXLSPath, Anio.ToString());
                    finalpath = System.IO.Path.Combine(finalpath, Mes);

                    //Comprueba Directorio de salida.
                    if (!System.IO.Directory.Exists(finalpath))
                    {
                        try
                        {
                            System.IO.Directory.CreateDirectory(finalpath);
                        }
                        catch (Exception ex)
                        {
                            throw ex;
                        }
                    }

                    if (string.IsNullOrWhiteSpace(rfcEmisor) && !string.IsNullOrWhiteSpace(rfcReceptor))
                    {
                        ccEmisor = "_[RFCCliente-" + (rfcReceptor) + "]";
                    }
                    if (!string.IsNullOrWhiteSpace(rfcEmisor) && string.IsNullOrWhiteSpace(rfcReceptor))
                    {
                        ccEmisor = "_[RFCProveedor-" + (rfcEmisor) + "]";
                    }

                    if (fullMonth)
                    {
                        // Template with two markers that are replaced for each file: "@Day"
                        // becomes the day number plus a hyphen, and "@Parte" becomes "_parteN" for
                        // split days and nothing otherwise. For the full month with Origen O, type
                        // T and Mes Marzo, day 7 part 2 becomes "O_T_7-Marzo_<Anio>_parte2.xls".
                        // An unsplit day 7 becomes "O_T_7-Marzo_<Anio>.xls".
                        FinalFileName = string.Format(@"{0}\{1}_{2}{5}_@Day{3}_{4}@Parte.xls", finalpath, Origen, TipoComprobante, Mes, Anio, ccEmisor);
                    }
                    else
                    {
                        FinalFileName = string.Format(@"{0}\{1}_{2}{7}_@Day{3}[{5}-{6}]_{4}@Parte.xls", finalpath, Origen, TipoComprobante, Mes, Anio, FechaInicial.Day, FechaFinal.Day, ccEmisor);
                    }
                    // -----------------------------------------------------------
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWPROGRESS"});
                    
                    // contadorHojas is never incremented in this method, so every new workbook
                    // writes to its first sheet; contadorArchivos counts the saved files.
                    int contadorHojas = 0;
                    int contadorArchivos = 0;
                    int k = 0;

                    DateTime dtFI = FechaInicial;
                    DateTime dtFF = FechaFinal;
                    string message = string.Empty;

                    var dif = dtFF - dtFI;
                    var diferenciaEnDias = dif.Days;

                    for (DateTime fecha = dtFI; fecha <= dtFF; fecha = fecha.AddDays(1))
                    {
                        message = string.Format("{0}-{1}-{2}", fecha.Day, GetMonthName(fecha.Month),fecha.Year);
                        callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGE", StrValue = string.Format("Consultando información {0}", message) });
                        callback.FireEvent(new CLS_BackgroundResponseInfo
                        {
                            StepCustom = "PROGRESSEXPORT",
                            DictionaryList = new List<System.Collections.DictionaryEntry>() { new System.Collections.DictionaryEntry("Progreso", k), new System.Collections.DictionaryEntry("Total", diferenciaEnDias + 1) },
                            StrValue = string.Format("Consultando información {0}", message)
                        });

                        DataTable Info2ExcelDT = new DataTable();
                        CLS_gMaestraSAT_BAL bal = new CLS_gMaestraSAT_BAL();
                        CLS_gMaestraSATFieldNames fieldNames = new CLS_gMaestraSATFieldNames();

                        // Same per-day query as the one-workbook export, with the same filters.
                        Info2ExcelDT = bal.GetEntityObjectsbyMesAñoExportExcelDaybyDay(Mes, Anio, false, fieldNames, Origen, fecha, TipoComprobante, rfcEmisor, rfcReceptor);

                        if ((Info2ExcelDT != null) && (Info2ExcelDT.Rows.Count > 0))
                        {
                            callback.FireEvent(new CLS_BackgroundResponseInfo
                            {
                                StepCustom = "PROGRESSEXPORT",
                                DictionaryList = new List<System.Collections.DictionaryEntry>() { new System.Collections.DictionaryEntry("Progreso", k), new System.Collections.DictionaryEntry("Total", diferenciaEnDias + 1) },
                                StrValue = string.Format("Procesando información {0}", message)
                            });

                            callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGE", StrValue = string.Format("Exportando información {0}", message) });
                            callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGEMEM", StrValue = string.Format("Procesando información {0} - {1} Registros", message, Info2ExcelDT.Rows.Count) });


                            #region
                            double t = (double)Info2ExcelDT.Rows.Count;
                            double d = Convert.ToDouble(limite);
                            double division = t / d;
                            int shetcount = (int)Math.Ceiling(division);

                            if (shetcount == 0) { shetcount = 1; }

                            // Split rule and part sizes are the same as in the one-workbook
                            // export; here each flushed part becomes its own file.
                            if (Info2ExcelDT.Rows.Count > limite)
                            {
                                int contador = 0;
                                int parte = 1;
                                int filaReco = 1;
                                DataTable auxDt = Info2ExcelDT.Clone();

                                Info2ExcelDT.AsEnumerable().ToList<DataRow>().ForEach(dtrow =>
                                {
                                    auxDt.ImportRow(dtrow);
                                    contador++;

                                    if (contador == limite || filaReco == Info2ExcelDT.Rows.Count)
                                    {
                                        // Each part gets its own workbook, which is saved and
                                        // closed before the next rows are collected.
                                        SpreadsheetGear.IWorkbook wb = SpreadsheetGear.Factory.GetWorkbook();

                                        if (contadorHojas != 0)
                                        {
                                            wb.Worksheets.Add();
                                        }

                                        SpreadsheetGear.IWorksheet worksheet = wb.Worksheets[contadorHojas];
                                        SpreadsheetGear.IRange range = worksheet.Cells["A1"];
                                        range.CopyFromDataTable(auxDt, SpreadsheetGear.Data.SetDataFlags.AllText);
                                        worksheet.UsedRange.Columns.AutoFit();

                                        worksheet.Name =  string.Format("{0}-{1}_Parte{2}",fecha.Day, GetMonthName(fecha.Month), parte);

                                        // Saves straight to the resolved name; unlike the
                                        // one-workbook export, this method does not delete an
                                        // existing file first.
                                        wb.SaveAs( FinalFileName.Replace("@Day", string.Format( "{0}-", fecha.Day.ToString())).Replace("@Parte", string.Format("_parte{0}", parte)), SpreadsheetGear.FileFormat.Excel8);
                                        wb.Close();

                                        auxDt = new DataTable();
                                        auxDt = Info2ExcelDT.Clone();
                                        contador = 0;

                                        parte++;
                                        contadorArchivos++;
                                    }
                                    filaReco++;
                                });
                            }
                            else
                            {
                                SpreadsheetGear.IWorkbook wb = SpreadsheetGear.Factory.GetWorkbook();

                                if (contadorHojas != 0)
                                {
                                    wb.Worksheets.Add();
                                }

                                SpreadsheetGear.IWorksheet worksheet = wb.Worksheets[contadorHojas];
                                SpreadsheetGear.IRange range = worksheet.Cells["A1"];
                                range.CopyFromDataTable(Info2ExcelDT, SpreadsheetGear.Data.SetDataFlags.AllText);
                                worksheet.UsedRange.Columns.AutoFit();

                                worksheet.Name = string.Format("{0}-{1}", fecha.Day, GetMonthName(fecha.Month));

                                // An unsplit day drops the part marker entirely.
                                wb.SaveAs(FinalFileName.Replace("@Day", string.Format("{0}-", fecha.Day.ToString())).Replace("@Parte", string.Empty), SpreadsheetGear.FileFormat.Excel8);
                                wb.Close();

                                contadorArchivos++;
                            }
                            #endregion
                        }
                        else
                        {
                            callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGE", StrValue = string.Format("{0} - Sin Registros", message) });
                            callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGEMEM", StrValue = string.Format("Procesando información {0} - 0 Registros", message, 0) });
                        }
                        
                        k++;
                    }

                    // No file saved means no day had data; the notice is sent with FINISHED.
                    if (contadorArchivos == 0)
                    {
                        strMessError = "No se encontró información en el periodo seleccionado.";
                    }

                    // Progress steps mirror the one-workbook export, although everything has
                    // already been saved inside the loop.
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESSEXPORT",
                        DictionaryList = new List<System.Collections.DictionaryEntry>() { new System.Collections.DictionaryEntry("Progreso", k - 1), new System.Collections.DictionaryEntry("Total", diferenciaEnDias + 1) }, 
                        StrValue = string.Format("Guardando información") });

                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGEMEM", StrValue = string.Format("Guardando información") });
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGE", StrValue = string.Format("Guardando información") });

                    callback.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "PROGRESSEXPORT",
                        DictionaryList = new List<System.Collections.DictionaryEntry>() { new System.Collections.DictionaryEntry("Progreso", k), new System.Collections.DictionaryEntry("Total", diferenciaEnDias + 1) },
                        StrValue = string.Format("Proceso Finalizado")
                    });

                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGEMEM", StrValue = string.Format("Proceso Finalizado") });
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGE", StrValue = string.Format("Proceso Finalizado") });
                }
                catch (Exception ex)
                {
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "HIDEPROGRESS" });
                    throw ex;
                }

                //If all went well...
                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED", StrValue = strMessError });
            }
            catch (Exception ex)
            {
                // Same mapping as the one-workbook export: a pending cancellation is reported as
                // CANCELLED, and any other failure as ERROR with the exception text.
                if (callback.CancellationPending)
                {
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "CANCELLED" });
                }
                else
                {
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = string.Format("BeginProcess: {0}", ex.Message) });
                }
            }
            finally
            {
                // Always fired last, so the form is restored whatever the outcome.
                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINALLY" });
            }
        }

        /// <summary>
        /// Maps 1 to 12 to the Spanish month names, in the same order as the MescomboBoxEdit items.
        /// The workers use it for day labels and sheet names.
        /// </summary>
        private string GetMonthName(int MonthNum)
        {
            switch (MonthNum)
            {
                case 1:
                    return "Enero";
                case 2:
                    return "Febrero";
                case 3:
                    return "Marzo";
                case 4:
                    return "Abril";
                case 5:
                    return "Mayo";
                case 6:
                    return "Junio";
                case 7:
                    return "Julio";
                case 8:
                    return "Agosto";
                case 9:
                    return "Septiembre";
                case 10:
                    return "Octubre";
                case 11:
                    return "Noviembre";
                case 12:
                    return "Diciembre";
            }

            // Any number outside 1 to 12 gives null.
            return null;
        }

        /// <summary>
        /// Document-type help lookup. Unlike the origin handler, it does not check the editor's
        /// Enabled state itself.
        /// </summary>
        private void TipoDocumentobuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    CargaAyuda(sender, "AYUDA-TipoComprobante");
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Throws an Exception with a user message at the first rule that fails, and returns true
        /// otherwise; the Exportar handler shows the message. The year must be non-zero, and the
        /// month, origin and document type must be set. In custom-range mode the start may not be
        /// after the end, and both dates must lie in the selected month and year. At most one of
        /// the two RFC filters may be filled.
        /// </summary>
        private bool FormIsValid()
        {
            int iCountCC = 0;
            if (AniospinEdit.EditValue == null || Convert.ToInt32(AniospinEdit.EditValue) == 0 || string.IsNullOrEmpty(AniospinEdit.EditValue.ToString()))
            {
                throw new Exception("Debe establecer un año.");
            }
            if (MescomboBoxEdit.EditValue == null || string.IsNullOrEmpty(MescomboBoxEdit.SelectedItem.ToString()))
            {
                throw new Exception("Debe establecer un Mes");
            }
            if (OrigenbuttonEdit.EditValue == null || string.IsNullOrEmpty(OrigenbuttonEdit.EditValue.ToString()))
            {
                throw new Exception("Debe establecer un Origen.");
            }
            if (TipoDocumentobuttonEdit.EditValue == null || string.IsNullOrEmpty(TipoDocumentobuttonEdit.EditValue.ToString()))
            {
                throw new Exception("Debe establecer Tipo de documento.");
            }
            // Range checks apply only in custom mode; in full-month mode the range always comes
            // from the year and month.
            if (!FullMonthcheckEdit.Checked)
            {
                if (FInicialdateEdit.DateTime > FFinaldateEdit.DateTime || FFinaldateEdit.DateTime < FInicialdateEdit.DateTime)
                {
                    throw new Exception("Fecha inicial y Fecha final incorrecta.");
                }
                // Example: with Mes Marzo (index 2) and year Y, both dates must have month 3 and
                // year Y, so a range ending on the first of Abril is rejected.
                if (!(FInicialdateEdit.DateTime.Month == (MescomboBoxEdit.SelectedIndex + 1) && FFinaldateEdit.DateTime.Month == (MescomboBoxEdit.SelectedIndex + 1) && (FInicialdateEdit.DateTime.Year == Convert.ToInt32(AniospinEdit.EditValue)) && (FFinaldateEdit.DateTime.Year == Convert.ToInt32(AniospinEdit.EditValue))))
                {
                    throw new Exception("Debe seleccionar una fecha inicial y final correspondiente al año y mes seleccionado.");
                }
            }


            // Counts the filled RFC fields; text made only of spaces counts as filled here but is
            // treated as empty when the workers build the file name.
            if (!string.IsNullOrEmpty(RFCReceptortextEdit.Text))
            {
                iCountCC++;
            }

            if (!string.IsNullOrEmpty(RFCEmisortextEdit.Text))
            {
                iCountCC++;
            }

            if (iCountCC > 1 )
            {
                throw new Exception("Debe especificar solo un filtro [RFC Cliente] o [RFC Proveedor].");
            }

            return true;
        }

        /// <summary>
        /// Checked hides the date editors and resets the range to the whole selected month.
        /// Unchecked only shows the editors, which keep the current range until the user edits it.
        /// </summary>
        private void FullMonthcheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            if (FullMonthcheckEdit.Checked)
            {
                FIniciallayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
                FFinallayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
                FInicialdateEdit.DateTime = new DateTime(Convert.ToInt32(AniospinEdit.EditValue), MescomboBoxEdit.SelectedIndex + 1, 1);
                FFinaldateEdit.DateTime = new DateTime(Convert.ToInt32(AniospinEdit.EditValue), MescomboBoxEdit.SelectedIndex + 1, DateTime.DaysInMonth(Convert.ToInt32(AniospinEdit.EditValue), MescomboBoxEdit.SelectedIndex + 1));
            }
            else
            {
                FIniciallayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always;
                FFinallayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always;
            }
        }

        /// <summary>
        /// After Load, recomputes the whole-month range whenever the year changes, even in
        /// custom-range mode. Years below 1 are ignored.
        /// </summary>
        private void AniospinEdit_EditValueChanged(object sender, EventArgs e)
        {
            if (isloadcomplete)
            {
                if (Convert.ToInt32(AniospinEdit.EditValue) < 1)
                {
                    return;
                }
                if (string.IsNullOrEmpty(MescomboBoxEdit.SelectedItem.ToString()))
                {
                    return;
                }
                FInicialdateEdit.DateTime = new DateTime(Convert.ToInt32(AniospinEdit.EditValue), MescomboBoxEdit.SelectedIndex + 1, 1);
                FFinaldateEdit.DateTime = new DateTime(Convert.ToInt32(AniospinEdit.EditValue), MescomboBoxEdit.SelectedIndex + 1, DateTime.DaysInMonth(Convert.ToInt32(AniospinEdit.EditValue), MescomboBoxEdit.SelectedIndex + 1));
            }
        }

        /// <summary>
        /// Recomputes the whole-month range in the same way when the month changes after Load.
        /// </summary>
        private void MescomboBoxEdit_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (isloadcomplete)
            {
                if (Convert.ToInt32(AniospinEdit.EditValue) < 1)
                {
                    return;
                }
                if (string.IsNullOrEmpty(MescomboBoxEdit.SelectedItem.ToString()))
                {
                    return;
                }
                FInicialdateEdit.DateTime = new DateTime(Convert.ToInt32(AniospinEdit.EditValue), MescomboBoxEdit.SelectedIndex + 1, 1);
                FFinaldateEdit.DateTime = new DateTime(Convert.ToInt32(AniospinEdit.EditValue), MescomboBoxEdit.SelectedIndex + 1, DateTime.DaysInMonth(Convert.ToInt32(AniospinEdit.EditValue), MescomboBoxEdit.SelectedIndex + 1));
            }
        }
    }
}
#pragma warning restore 1591
