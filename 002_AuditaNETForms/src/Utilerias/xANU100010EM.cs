/*
 * Lets the user export, one day at a time, the stored documents of one month as XML files, PDF
 * files or both, into a folder tree under a directory they choose. The caller normally sets the
 * year, month, origin and document type through the public properties before the form loads.
 * Clicking the export ribbon button checks the inputs, builds the target path and starts
 * BeginProcessExportacionMasiva_XML_PDF on a separate thread through the shared background
 * callback object. That worker queries each day's rows and calls ExportXMLFile and ExportPDFFile
 * for every document. It reports back only by firing named steps, which Callback_GralCallBack
 * turns into splash screens, status text and lines in the information memo, while bEnableEvents
 * stays cleared so the guarded handlers ignore input until the final step.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Linq;
using System.Drawing;
using System.Windows.Forms;

using LORVAVEX.EVRERA.Controls;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.BackgroundTask;


using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.EVRERA.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;

using LORVAVEX.MINETRA.WinForms.eBook;

using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

using Microsoft.Win32.TaskScheduler;

using System.Threading;

using CrystalDecisions.CrystalReports.Engine;


namespace AuditaNET.Forms.Utilerias
{
    /// <summary>
    /// Ribbon form built on the shared eBook base form; bEnableEvents, FormNameBarStaticItem,
    /// SetProgramMessage, RibbonControl and ClientPanel are not declared here and come from that
    /// base.
    /// </summary>
    public class xANU100010EM : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// Background runner shared by the UI thread and the export thread. The click handler
        /// starts the worker through RunMethod and checks ThreadToRun to refuse a second run, and
        /// the worker reports each step through FireEvent, which reaches GralCallBack. It is
        /// created and subscribed only in the Load handler, so exporting depends on Load having
        /// run.
        /// </summary>
        CLS_BackgroundCallBack callback;
        /// <summary>
        /// Indeterminate splash driven by the SHOWLOADING, HIDELOADING and PROGRESSLOADING steps;
        /// ProgressSplash below shows a percentage bar driven by SHOWPROGRESS, PROGRESSEXPORT and
        /// HIDEPROGRESS. Both are built in Load.
        /// </summary>
        private CTRL_LoadingSplash LoadingSplash;
        private CTRL_LoadingSplash ProgressSplash;
        private DevExpress.XtraBars.BarButtonItem BuildBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage OptionsRibbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup GeneralRibbonPageGroup;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraEditors.ButtonEdit OrigenbuttonEdit;
        private DevExpress.XtraLayout.LayoutControlItem OrigenlayoutControlItem;
        private System.Windows.Forms.Timer Progresstimer;
        private DevExpress.XtraEditors.ButtonEdit TipoDocumentobuttonEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem5;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem1;
        private DevExpress.XtraEditors.CheckEdit FullMonthcheckEdit;
        private DevExpress.XtraEditors.DateEdit FInicialdateEdit;
        private DevExpress.XtraEditors.DateEdit FFinaldateEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraLayout.LayoutControlItem FIniciallayoutControlItem;
        private DevExpress.XtraLayout.LayoutControlItem FFinallayoutControlItem;
        private DevExpress.XtraEditors.ComboBoxEdit MescomboBoxEdit;
        private DevExpress.XtraEditors.SpinEdit AniospinEdit;
        private DevExpress.XtraLayout.LayoutControlItem MeslayoutControlItem;
        private DevExpress.XtraLayout.LayoutControlItem AniolayoutControlItem;
        private DevExpress.XtraEditors.MemoEdit InformacionmemoEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraEditors.TextEdit RFCReceptortextEdit;
        private DevExpress.XtraEditors.TextEdit RFCEmisortextEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;
        private DevExpress.XtraEditors.CheckEdit exportXMLcheckEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem6;
        private DevExpress.XtraEditors.CheckEdit exportPDFcheckEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem;
        /// <summary>
        /// Year and month supplied by the caller before the form is shown. mes must equal one of
        /// the twelve month names in the month combo, because Load derives the month number from
        /// the selected index. With the default year 0, or a name that matches no item (index -1,
        /// month 0), building the dates in Load throws and the form closes.
        /// </summary>
        public int anio { get; set; }
        public string mes { get; set; }

        #region Public members
        /// <summary>
        /// Origin and document type preset by the caller; when either is non-empty, Load writes it
        /// into its button editor and disables that editor so it cannot be changed.
        /// </summary>
        public string frmOrigen { get; set; }
        public string frmTipoComprobante { get; set; }
        int limite = 50000;
        bool isloadcomplete = false;
        string outXLSPath = string.Empty;
        /// <summary>
        /// Report names looked up in ExportPDFFile; documents whose origin is "Recibos de Nómina"
        /// render with the template found under the second name, every other origin with the first.
        /// </summary>
        string ReportNamegComprobante = "GetComprobantesSAT";
        string ReportNamegRecibos = "GetRecibosSAT";
        #endregion

        public bool incXML = false;
        public bool incPDF = false;

        /// <summary>
        /// RFC filters copied from the two text editors just before the worker starts. The worker
        /// thread reads these fields instead of the editors and passes both to every daily query;
        /// FormIsValid allows at most one of them to be non-empty.
        /// </summary>
        private string rfcEmisorExport = string.Empty;
        private string rfcReceptorExport = string.Empty;

        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Only builds the controls; the rest of the set-up waits for the Load event.
        /// </summary>
        public xANU100010EM()
        {
            InitializeComponent();
        }
        #region Código introducido por el usuario

        /// <summary>
        /// Only shows the form name in the status bar item; an error is shown in a message box
        /// instead of propagating.
        /// </summary>
        public void LoadDataSource()
        {
            try
            {
                this.FormNameBarStaticItem.Caption = this.Name;
            }
            catch (Exception ex)
            {
                MessageBox.Show("LoadDataSource: " + ex.Message);
            }
        }

        /// <summary>
        /// Opens the help lookup named HelpName against the control that raised the button click:
        /// the name resolves to an id, the id to its help definition, and CLS_PERFORMHELP runs the
        /// lookup. It throws when the id is zero or negative or when no definition comes back, and
        /// each caller catches that and shows the message.
        /// </summary>
        private void CargaAyuda(object ControlTextBox, string HelpName)
        {
            CLS_HELP objHelp = new CLS_HELP();

            int idAyuda = objHelp.GetHelpId(HelpName);
            if (idAyuda <= 0) throw new Exception(string.Format("No existe la ayuda [{0}] en el proyecto.", HelpName));

            CLS_TabEstInfo objInfo = objHelp.GetHelp(idAyuda);
            if (objInfo == null) throw new Exception(string.Format("No fue posible encontrar la ayuda [{0}].", HelpName));

            CLS_PERFORMHELP navegador = new CLS_PERFORMHELP(ControlTextBox, objInfo, false, "", 0);
            navegador.PerformHelp();
        }
        /// <summary>
        /// Runs only while the base form has events enabled; it clears bEnableEvents for the whole
        /// set-up and restores it in finally even when set-up fails. A failure shows its message
        /// and then closes the form.
        /// </summary>
        private void xANU100010EM_Load(object sender, EventArgs e)
        {
            if (this.bEnableEvents)
            {
                try
                {
                    this.FormNameBarStaticItem.Caption = this.Name;

                    this.bEnableEvents = false;
                    Cursor.Current = Cursors.WaitCursor;

                    callback = new CLS_BackgroundCallBack();
                    callback.GralCallBack += Callback_GralCallBack;
                    outXLSPath = Path.Combine(Application.StartupPath, "Auditanet_XLSDet");

                    LoadingSplash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.Default, DevExpress.Utils.HorzAlignment.Center);
                    ProgressSplash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.Progress, DevExpress.Utils.HorzAlignment.Center);

                    // isloadcomplete is still false here, so setting the year and month does not
                    // make the change handlers recompute the dates; the range is computed once
                    // below instead.
                    AniospinEdit.EditValue = anio;
                    MescomboBoxEdit.SelectedItem = mes;

                    OrigenbuttonEdit.Text = frmOrigen;
                    TipoDocumentobuttonEdit.Text = frmTipoComprobante;

                    // An empty preset leaves the editor enabled so the user can pick the value
                    // through its help button.
                    OrigenbuttonEdit.Enabled = string.IsNullOrEmpty(frmOrigen);
                    TipoDocumentobuttonEdit.Enabled = string.IsNullOrEmpty(frmTipoComprobante);

                    // The default range is the whole selected month: the combo index is
                    // zero-based, so adding one gives the month number. For example year 2024 with
                    // "Febrero" (index 1) gives 1 to 29 February, since DaysInMonth(2024, 2) is
                    // 29.
                    FInicialdateEdit.DateTime = new DateTime(Convert.ToInt32(AniospinEdit.EditValue), MescomboBoxEdit.SelectedIndex + 1, 1);
                    FFinaldateEdit.DateTime = new DateTime(Convert.ToInt32(AniospinEdit.EditValue), MescomboBoxEdit.SelectedIndex + 1, DateTime.DaysInMonth(Convert.ToInt32(AniospinEdit.EditValue), MescomboBoxEdit.SelectedIndex + 1));

                    // From here on the year and month change handlers keep the date range in step
                    // with the editors.
                    isloadcomplete = true;
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("xANU100010EM_Load:{0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    this.Close();
                }
                finally
                {
                    this.bEnableEvents = true;
                    Cursor.Current = Cursors.Default;
                }
            }
        }
        /// <summary>
        /// Checks the inputs, asks for a destination folder and starts the export thread. Problems
        /// found by FormIsValid arrive as exceptions and are shown by the catch at the end.
        /// </summary>
        private void BuildBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                try
                {
                    int anio = Convert.ToInt32(AniospinEdit.EditValue);
                    // Years before 2011 are turned away before the fuller checks in FormIsValid.
                    if (anio < 2011)
                    {
                        MessageBox.Show("Debe establecer un año superior al 2010.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        this.bEnableEvents = true;
                        return;
                    }
                    if (string.IsNullOrEmpty(MescomboBoxEdit.SelectedItem.ToString()))
                    {
                        MessageBox.Show("Debe establecer un mes.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        this.bEnableEvents = true;
                        return;
                    }
                    // FormIsValid reports each problem by throwing, so an invalid form leaves
                    // through the catch below carrying the validation message.
                    if (!FormIsValid())
                    {
                        return;
                    }

                    // The memo is cleared so it holds only the log of this run, which the
                    // MESSAGEMEM steps append to.
                    InformacionmemoEdit.Text = string.Empty;

                    FolderBrowserDialog folderDlg = new FolderBrowserDialog();
                    folderDlg.ShowDialog();
                    // A dialog closed without a choice leaves SelectedPath empty and nothing is
                    // started.
                    if (!string.IsNullOrEmpty(folderDlg.SelectedPath))
                    {
                        // Only one export runs at a time; while the previous worker thread is
                        // alive the click does nothing more.
                        if (callback.ThreadToRun == null || !callback.ThreadToRun.IsAlive)
                        {
                            SetProgramMessage("Intentando exportar información...");
                            Application.DoEvents();
                            // Every input is copied into locals on the UI thread, so the worker
                            // gets fixed values and never reads the editors while it runs.
                            string mesCon = MescomboBoxEdit.SelectedItem.ToString();
                            int anioCon = Convert.ToInt32(AniospinEdit.EditValue);
                            string origenCon = OrigenbuttonEdit.Text;
                            DateTime FIniCon = FInicialdateEdit.DateTime;
                            DateTime FFinCon = FFinaldateEdit.DateTime;
                            string tipoComprobante = TipoDocumentobuttonEdit.Text;

                            CLS_CompaniaBAL compBAL = new CLS_CompaniaBAL();
                            CLS_CompaniaInfo compInfo = new CLS_CompaniaInfo();
                            compInfo = compBAL.GetCompaniaInfo();

                            string CompRfc = compInfo.Rfc;

                            // The target is <chosen folder>\<company
                            // RFC>\<month>_<year>_<origin>_<type>, e.g. a folder starting
                            // Marzo_2024_ for March 2024; ExportXMLFile and ExportPDFFile then add
                            // their XMLs and PDFs subfolders under it.
                            string FinalPath = Path.Combine(folderDlg.SelectedPath, CompRfc);
                            FinalPath = Path.Combine(FinalPath, string.Format("{0}_{1}_{2}_{3}", mesCon, anioCon.ToString(), origenCon, tipoComprobante));

                            bool _incluirXML = this.exportXMLcheckEdit.Checked;
                            bool _incluirPDF = this.exportPDFcheckEdit.Checked;

                            // When exactly one RFC filter is given, a further subfolder named
                            // after it is added; with neither, the month folder is used as it is.
                            // Both at once never reaches this point, because FormIsValid rejects
                            // it.
                            if (string.IsNullOrWhiteSpace(RFCEmisortextEdit.Text) && !string.IsNullOrWhiteSpace(RFCReceptortextEdit.Text))
                            {
                                FinalPath = Path.Combine(FinalPath, RFCReceptortextEdit.Text);
                            }

                            if (!string.IsNullOrWhiteSpace(RFCEmisortextEdit.Text) && string.IsNullOrWhiteSpace(RFCReceptortextEdit.Text))
                            {
                                FinalPath = Path.Combine(FinalPath, RFCEmisortextEdit.Text);
                            }

                            rfcEmisorExport = RFCEmisortextEdit.Text;
                            rfcReceptorExport = RFCReceptortextEdit.Text;
                            // The lambda captures the locals above; the new thread is handed to
                            // callback.RunMethod, and the ThreadToRun check on the next click
                            // relies on that object to track it.
                            callback.RunMethod(new Thread(() => BeginProcessExportacionMasiva_XML_PDF(mesCon, anioCon, origenCon, FIniCon, FFinCon, tipoComprobante, FinalPath, _incluirXML, _incluirPDF)));
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                }
            }
        }
        private void DropBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                try
                {
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                }
            }
        }
        /// <summary>
        /// Turns each step name fired by the worker into UI actions. The worker fires SHOWPROGRESS,
        /// then MESSAGE, PROGRESSEXPORT and MESSAGEMEM steps for each day, then FINISHED, or
        /// HIDEPROGRESS followed by ERROR or CANCELLED on failure, and FINALLY last in every case.
        /// Step names not listed are ignored.
        /// </summary>
        void Callback_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                switch (e.Response.StepCustom)
                {
                    // ERROR restores the form itself before showing the message, so the form is
                    // usable again even before FINALLY arrives.
                    case "ERROR":
                        SetProgramMessage(string.Empty);
                        LoadingSplash.Hide();
                        ProgressSplash.Hide();
                        this.bEnableEvents = true;
                        Cursor = Cursors.Default;
                        MessageBox.Show(string.Format("El proceso terminó con error: {0}", e.Response.MssgError), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        break;
                    case "CANCELLED":
                        MessageBox.Show("Proceso cancelado por el usuario.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                    // Showing a splash blocks the guarded handlers until a hide step or FINALLY
                    // sets bEnableEvents back to true.
                    case "SHOWLOADING":
                        this.bEnableEvents = false;

                        LoadingSplash.Show("Procesando", "Espere un momento...");
                        break;

                    case "SHOWPROGRESS":
                        this.bEnableEvents = false;

                        ProgressSplash.SetProgressValue(0);
                        ProgressSplash.Show("Exportando Informacion", "Espere un momento...");
                        break;
                    case "HIDELOADING":
                        LoadingSplash.Hide();
                        this.bEnableEvents = true;
                        break;

                    case "HIDEPROGRESS":
                        ProgressSplash.Hide();
                        break;
                    case "PROGRESSEXPORT":

                        ProgressSplash.SetDescription(string.Format("{0}", e.Response.StrValue));
                        // The percentage is Progreso * 100 / Total in integer arithmetic: day 3 of
                        // a 28-day range gives 300 / 28 = 10. Total is the number of days in the
                        // range, which is at least 1 whenever the start is not after the end.
                        ProgressSplash.SetProgressValue(Convert.ToInt32(e.Response.DictionaryList[0].Value) * 100 / Convert.ToInt32(e.Response.DictionaryList[1].Value));
                        break;
                    case "PROGRESSLOADING":
                        LoadingSplash.SetCaption(string.Format(e.Response.StrValue));
                        break;

                    case "FINISHED":
                        // The results block is added only when StrValue is non-empty, and the
                        // worker fills it only when no day in the range returned rows.
                        MessageBox.Show(string.Format("Proceso finalizado{0}", (!string.IsNullOrWhiteSpace(e.Response.StrValue) ? string.Format("{0}Resultados:{0}{1}", Environment.NewLine, e.Response.StrValue) : string.Empty)), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                    case "MESSAGE":
                        SetProgramMessage(e.Response.StrValue);
                        Application.DoEvents();
                        break;
                    // Each MESSAGEMEM value goes on its own line of the read-only memo, building
                    // up the run log.
                    case "MESSAGEMEM":
                        if (string.IsNullOrEmpty(this.InformacionmemoEdit.Text))
                        {
                            this.InformacionmemoEdit.Text = e.Response.StrValue;
                        }
                        else
                        {
                            this.InformacionmemoEdit.Text += string.Format("{0}{1}", Environment.NewLine, e.Response.StrValue);
                        }
                        break;
                    // FINALLY comes last on every run and returns the form to its idle state
                    // whatever the outcome.
                    case "FINALLY":
                        LoadingSplash.Hide();
                        ProgressSplash.Hide();
                        SetProgramMessage("");
                        this.bEnableEvents = true;
                        Cursor = Cursors.Default;
                        break;
                }
            }
            catch (Exception ex)
            {
                // A failure while handling a step still hides the loading splash and re-enables
                // the form, so it is not left blocked.
                MessageBox.Show(string.Format("Callback_GralCallBack: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                LoadingSplash.Hide();
                SetProgramMessage("");
                this.bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }
        /// <summary>
        /// Refreshes the form name caption under a wait cursor and clears the status message
        /// afterwards.
        /// </summary>
        private void LoadDatasimpleButton_Click(object sender, EventArgs e)
        {
            if (this.bEnableEvents)
            {
                try
                {
                    Cursor = Cursors.WaitCursor;
                    LoadDataSource();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    Cursor = Cursors.Default;
                    SetProgramMessage("");
                }
            }
        }
        /// <summary>
        /// Help lookup for the year; bEnableEvents stays false while the lookup runs, so no other
        /// guarded handler runs until it returns.
        /// </summary>
        private void AniobuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;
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
                    this.bEnableEvents = true;
                }
            }
        }
        /// <summary>
        /// Runs only while the month combo is enabled; the combo is created disabled and nothing
        /// shown here enables it.
        /// </summary>
        private void MesbuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            if (this.bEnableEvents && MescomboBoxEdit.Enabled)
            {
                this.bEnableEvents = false;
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
                    this.bEnableEvents = true;
                }
            }
        }
        /// <summary>
        /// Runs only when no origin was preset, because Load disables the editor otherwise.
        /// </summary>
        private void OrigenbuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            if (this.bEnableEvents && OrigenbuttonEdit.Enabled)
            {
                this.bEnableEvents = false;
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
                    this.bEnableEvents = true;
                }
            }
        }
        private void Progresstimer_Tick(object sender, EventArgs e)
        {
        }
        /// <summary>
        /// Runs on the background thread and talks to the form only through callback.FireEvent. It
        /// walks every calendar day from FechaInicial to FechaFinal inclusive, queries that day's
        /// rows with the shared RFC filters, and exports each row. Failures for a single XML or PDF
        /// are swallowed so the run goes on, while failures outside those two calls end the run
        /// with an ERROR or CANCELLED step.
        /// </summary>
        private void BeginProcessExportacionMasiva_XML_PDF(string Mes, int Anio, string Origen, DateTime FechaInicial, DateTime FechaFinal, string TipoComprobante, string finalPath, bool incluirXML, bool incluirPDF)
        {
            try
            {
                string errores = string.Empty;
                string descargados = string.Empty;
                try
                {
                    string nonRFC = string.Empty;
                    string fileNamePDF = string.Empty;

                    // The whole target path is created in one call, including missing parent
                    // folders such as the company RFC folder.
                    if (!Directory.Exists(finalPath))
                    {
                        try
                        {
                            Directory.CreateDirectory(finalPath);
                        }
                        catch (Exception ex)
                        {
                            throw ex;
                        }
                    }

                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWPROGRESS" });

                    // i numbers the day being processed starting at 1, and descs counts the days
                    // that returned at least one row.
                    int i = 1;
                    int descs = 0;
                    DateTime inicio = FechaInicial;
                    DateTime final = FechaFinal;
                    string fechaExport = string.Empty;
                    // TimeSpan.Days of end minus start: 1 to 31 March at midnight gives 30, so the
                    // progress total is 31.
                    TimeSpan ts = final - inicio;
                    int differenceInDays = ts.Days;

                    // Both ends are included and the loop adds one day at a time, so a range of a
                    // single day runs once.
                    for (DateTime day = inicio; day <= final; day = day.AddDays(1))
                    {
                        // Builds a label such as 5-Marzo-2024, used in every message about that
                        // day.
                        fechaExport = string.Format("{0}-{1}-{2}", day.Day, GetMonthName(day.Month), day.Year);
                        callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGE", StrValue = string.Format(@"Consultando información {0}", fechaExport) });
                        callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESSEXPORT", DictionaryList = new List<DictionaryEntry>() { new DictionaryEntry("Progreso", i), new DictionaryEntry("Total", differenceInDays + 1) }, StrValue = string.Format(@"Consultando información {0}", fechaExport) });

                        DataTable Info2ExportDT = new DataTable();
                        CLS_gMaestraSAT_BAL dtBAL = new CLS_gMaestraSAT_BAL();
                        CLS_gMaestraSATFieldNames dtInfo = new CLS_gMaestraSATFieldNames();

                        // One query per day: month, year, origin, the day itself, the document
                        // type and both RFC filters go to the data layer.
                        Info2ExportDT = dtBAL.GetEntityObjectsbyMesAñoExportExcelDaybyDay(Mes,
                            Anio, false, dtInfo, Origen, day, TipoComprobante, rfcEmisorExport, rfcReceptorExport
                            );

                        // A null table or one without rows counts as an empty day and is only
                        // logged as having no records.
                        if (Info2ExportDT != null && Info2ExportDT.Rows.Count > 0)
                        {
                            callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESSEXPORT", DictionaryList = new List<DictionaryEntry>() { new DictionaryEntry("Progreso", i), new DictionaryEntry("Total", differenceInDays + 1) }, StrValue = string.Format(@"Procesando información {0}", fechaExport) });
                            callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGE", StrValue = string.Format(@"Exportando información {0}", fechaExport) });
                            callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGEMEM", StrValue = string.Format(@"Procesando información {0} - {1} Registros", fechaExport, Info2ExportDT.Rows.Count) });
                            int XMLDesc = 0;
                            int PDFDesc = 0;
                            int contproc = 1;
                            // Rows are handled in table order; contproc is the 1-based position
                            // shown in the status message, and XMLDesc and PDFDesc count only
                            // exports that finished without throwing.
                            Info2ExportDT.AsEnumerable().ToList().ForEach(dtrow => {

                                CLS_gMaestraInfo info = null;

                                // Num_Doc holds the document id used to load the full record that
                                // both export methods need.
                                Int32 ID = Convert.ToInt32(dtrow["Num_Doc"]);
                                CLS_gMaestraSAT_BAL InfoBAL = new CLS_gMaestraSAT_BAL();
                                info = InfoBAL.GetEntityObjects(ID);


                                string msg = string.Format(@"Exportando [{0} de {1}] UUID: {2}", contproc, Info2ExportDT.Rows.Count, info.uuid);
                                callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "MESSAGE", StrValue = msg });

                                // Each format has its own try block, so a failed XML still lets
                                // the PDF of the same document be tried, and a failed file is
                                // simply left out of the counts.
                                if (incluirXML)
                                {
                                    try
                                    {
                                        callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "MESSAGE", StrValue = string.Format(@"{0} -{1}", msg, @"Exportando XML") });
                                        ExportXMLFile(finalPath, info);
                                        XMLDesc++;
                                    }
                                    catch (Exception)
                                    {
                                    }
                                }
                                if (incluirPDF)
                                {
                                    try
                                    {
                                        callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "MESSAGE", StrValue = string.Format(@"{0} -{1}", msg, @"Exportando PDF") });
                                        ExportPDFFile(finalPath, info);
                                        PDFDesc++;
                                    }
                                    catch (Exception)
                                    {
                                    }
                                }

                                contproc++;
                            });
                            // Day summary where the row count is the "de" figure, e.g. [XMLs
                            // descargados: 8 de 10] when two of ten XML exports threw.
                            callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "MESSAGEMEM", StrValue = string.Format(@"        --Información Procesada {0} - [XMLs descargados: {2} de {1}] [PDFs descargados {3} de {1}]", fechaExport, Info2ExportDT.Rows.Count, XMLDesc, PDFDesc) });
                            descs++;
                        }
                        else
                        {
                            callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGE", StrValue = string.Format(@"{0} - Sin Registros", fechaExport) });
                            callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGEMEM", StrValue = string.Format(@"Procesando información {0} - 0 Registros descargados", fechaExport, 0) });
                        }
                        i++;
                    }
                    // descargados stays empty unless no day in the whole range returned rows; only
                    // then does the FINISHED message carry a results line.
                    if (descs == 0)
                    {
                        descargados = "No se encontró información en el periodo seleccionado.";
                    }
                    // The last progress step uses i - 1, which equals the day total once the loop
                    // ends, so the bar finishes at 100.
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESSEXPORT", DictionaryList = new List<DictionaryEntry>() { new DictionaryEntry("Progreso", i - 1), new DictionaryEntry("Total", differenceInDays + 1) }, StrValue = string.Format(@"Proceso Finalizado") });
                    callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "MESSAGEMEM", StrValue = string.Format(@"Proceso Finalizado") });
                    callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "MESSAGE", StrValue = string.Format(@"Proceso Finalizado") });

                }
                catch (Exception ex)
                {
                    // On failure the progress splash is hidden here and the exception goes on to
                    // the outer catch, so FINISHED is not fired.
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "HIDEPROGRESS" });
                    throw ex;
                }

                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED", StrValue = descargados });
            }
            catch (Exception ex)
            {
                // A pending cancellation on the callback turns the failure into the CANCELLED step
                // instead of ERROR.
                if (callback.CancellationPending)
                {
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "CANCELLED" });
                }
                else
                {
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = string.Format(@"BeginProcess: {0}", ex.Message) });
                }
            }
            finally
            {
                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINALLY" });
            }
        }
        /// <summary>
        /// Writes one document's XML to &lt;filePath&gt;\XMLs\&lt;uuid&gt;.xml and logs the
        /// download. An empty filePath writes nothing and returns normally, which the caller counts
        /// as a success. Any exception comes back wrapped with the method name as a prefix.
        /// </summary>
        private void ExportXMLFile(string filePath, CLS_gMaestraInfo gMaestraInfo)
        {
            try
            {
                if (!string.IsNullOrEmpty(filePath))
                {
                    CLS_gMaestraSAT_BAL gMaestraBAL = new CLS_gMaestraSAT_BAL();

                    // A uuid longer than the 36 characters of the standard UUID text form takes
                    // its XML from GetGenericXML instead of the XML already on the record; a
                    // 36-character uuid keeps the stored text.
                    if (gMaestraInfo.uuid.Length > 36)
                    {
                        gMaestraInfo.XML = gMaestraBAL.GetGenericXML(gMaestraInfo.uuid);
                    }

                    if (gMaestraInfo != null)
                    {
                        string strText = gMaestraInfo.XML.Trim();
                        // Whitespace between tags is removed, so "<a>" followed by a newline and
                        // spaces and then "<b/>" becomes "<a><b/>"; whitespace inside text content
                        // or attribute values is kept.
                        strText = System.Text.RegularExpressions.Regex.Replace(strText, @">\s+<", @"><", System.Text.RegularExpressions.RegexOptions.None);

                        string _filePath = Path.Combine(filePath, "XMLs");
                        if (!Directory.Exists(_filePath))
                        {
                            try
                            {
                                Directory.CreateDirectory(_filePath);
                            }
                            catch (Exception ex)
                            {
                                throw ex;
                            }
                        }

                        // A file that already has this uuid name is overwritten, and the text is
                        // written in the StreamWriter default UTF-8 encoding.
                        StreamWriter writer = new StreamWriter(Path.Combine(_filePath, string.Format("{0}.xml", gMaestraInfo.uuid)));
                        writer.Write(strText);
                        writer.Close();
                        // The log entry names the file as uuid-Serie-Folio.xml, while the file on
                        // disk is named by the uuid alone.
                        CLS_Bitacora_BAL.pushBitacoraSAT(@"Descargas de XML", string.Format(@"{0}-{1}-{2}.xml", gMaestraInfo.uuid, gMaestraInfo.Serie, gMaestraInfo.Folio), "", 0, @"Descarga OK", gMaestraInfo.Origen, "");
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ExportXMLFile: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Produces &lt;filePath&gt;\PDFs\&lt;uuid&gt;.PDF for one document, either by copying the
        /// stored PDF attachment when IdPDF is positive or by exporting a Crystal report for the
        /// document id. Both report templates are looked up and loaded on every call, once per
        /// document, and released in the finally block below. Errors come back wrapped with the
        /// method name as a prefix, and an empty filePath does nothing.
        /// </summary>
        private void ExportPDFFile(string filePath, CLS_gMaestraInfo gMaestraInfo)
        {
            try
            {
                if (!string.IsNullOrEmpty(filePath))
                {
                    CLS_ReportBAL reportBAL = new CLS_ReportBAL();
                    CLS_ReportInfo reportInfo = reportBAL.GetReport(ReportNamegComprobante);
                    CLS_ReportInfo reportInfo2 = reportBAL.GetReport(ReportNamegRecibos);

                    // Both template paths are resolved under the RPT folder beside the executable,
                    // from the ids of the report records found by name.
                    string rptReciboNomina = reportBAL.GetRPTFilePath(Path.Combine(Application.StartupPath, "RPT"), reportInfo2.Id);
                    string rptComprobante = reportBAL.GetRPTFilePath(Path.Combine(Application.StartupPath, "RPT"), reportInfo.Id);

                    ReportDocument rptDocDosVersiones = CLS_Report.LoadRPT(rptReciboNomina, null);
                    ReportDocument rptDocCuatroVersiones = null;
                    try
                    {
                    rptDocCuatroVersiones = CLS_Report.LoadRPT(rptComprobante, null);

                    string fileName = string.Format("{0}.PDF", gMaestraInfo.uuid);
                    string _filePath = Path.Combine(filePath, "PDFs");

                    if (!Directory.Exists(_filePath))
                    {
                        try
                        {
                            Directory.CreateDirectory(_filePath);
                        }
                        catch (Exception ex)
                        {
                            throw ex;
                        }
                    }

                    string finalPath = Path.Combine(_filePath, fileName);

                    // When the voucher record exists, a QR code entry keyed by 99 and the document
                    // id is built before the PDF is produced, on the attachment path as well; the
                    // finally block deletes it afterwards.
                    CLS_QRCodeBAL qrBal = new CLS_QRCodeBAL();
                    CLS_gComproanteSAT_BAL gComprobanteSAT_BAL = new CLS_gComproanteSAT_BAL();
                    CLS_gComprobanteInfo gComprobanteSATInfo = gComprobanteSAT_BAL.GetEntityObject(gMaestraInfo.ID);
                    if (gComprobanteSATInfo != null)
                        qrBal.BuildAndInsertQRCode(99, gMaestraInfo.ID, gMaestraInfo.Total,
                            gMaestraInfo.TipoDeCambio, gMaestraInfo.VersionCFDI, gComprobanteSATInfo.SelloCFD,
                            gMaestraInfo.RFCEmisor, gMaestraInfo.RFCReceptor, gMaestraInfo.uuid, 2);

                    // A positive IdPDF means a stored PDF exists, and its bytes are written out as
                    // they are, with no report rendering.
                    if (gMaestraInfo.IdPDF > 0)
                    {
                        CLS_FileAttachInfo fileAttachInfo = new CLS_FileAttachInfo();
                        CLS_FileAttach fileAttach = new CLS_FileAttach();

                        fileAttachInfo = fileAttach.GetFileAttach(gMaestraInfo.IdPDF, true);
                        // An attachment lookup that returns null or an Id of 0 writes no file and
                        // no log entry, and throws so the caller does not count it as downloaded.
                        if (fileAttachInfo != null && fileAttachInfo.Id > 0)
                        {
                            CLS_FileAccess.WriteFile(finalPath, fileAttachInfo.FileData);
                            CLS_Bitacora_BAL.pushBitacoraSAT(@"Descargas de PDF", string.Format(@"{0}-{1}-{2}.PDF", gMaestraInfo.uuid, gMaestraInfo.Serie, gMaestraInfo.Folio), "", 0, @"Descarga OK", gMaestraInfo.Origen, "");
                        }
                        else
                        {
                            throw new Exception(string.Format("No se encontró el PDF adjunto del documento {0}.", gMaestraInfo.uuid));
                        }
                    }
                    else
                    {
                        ReportDocument rptDocCurrent = null;
                        // Payroll receipts (origin exactly "Recibos de Nómina" after trimming) use
                        // the receipt template and every other origin uses the voucher template;
                        // the comparison is ordinal and case-sensitive.
                        if (string.Equals(gMaestraInfo.Origen.Trim(), @"Recibos de Nómina".Trim()))
                            rptDocCurrent = rptDocDosVersiones;
                        else
                            rptDocCurrent = rptDocCuatroVersiones;

                        // The report receives the document id as text in the @gMaestraIds
                        // parameter and is exported straight to the target file as a PDF.
                        rptDocCurrent.SetParameterValue("@gMaestraIds", gMaestraInfo.ID.ToString());
                        rptDocCurrent.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, finalPath);
                        CLS_Bitacora_BAL.pushBitacoraSAT(@"Descargas de PDF", string.Format(@"{0}-{1}-{2}.PDF", gMaestraInfo.uuid, gMaestraInfo.Serie, gMaestraInfo.Folio), "", 0, @"Descarga OK", gMaestraInfo.Origen, "");
                    }
                    }
                    finally
                    {
                        // Both reports are disposed and the QR key is deleted whether or not the
                        // export succeeded.
                        rptDocDosVersiones.Close();
                        rptDocDosVersiones.Dispose();
                        rptDocDosVersiones = null;
                        if (rptDocCuatroVersiones != null)
                        {
                            rptDocCuatroVersiones.Close();
                            rptDocCuatroVersiones.Dispose();
                            rptDocCuatroVersiones = null;
                        }
                        new CLS_QRCodeBAL().DeleteQRCode(99, gMaestraInfo.ID);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ExportPDFFile: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Returns the month name for 1 to 12 in the same spelling as the month combo items, and
        /// null for any other number; the worker passes only DateTime.Month, which is always in
        /// range.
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
                default:
                    return null;
            }
        }
        /// <summary>
        /// Help lookup for the document type; it runs whenever events are enabled and keeps them
        /// off until the lookup returns.
        /// </summary>
        private void TipoDocumentobuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;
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
                    this.bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Checks the inputs in a fixed order and throws at the first failure with a message meant
        /// for the user, returning true only when every check passes. The order is year, month,
        /// origin, document type, the custom date range, at least one export format, then the RFC
        /// filters.
        /// </summary>
        private bool FormIsValid()
        {
            int valConts = 0;
            // A year of 0, the editor's starting value, fails here.
            if (this.AniospinEdit.EditValue == null || Convert.ToInt32(this.AniospinEdit.EditValue) == 0 || string.IsNullOrEmpty(this.AniospinEdit.EditValue.ToString()))
            {
                throw new Exception("Debe establecer un año.");
            }
            if ((this.MescomboBoxEdit.EditValue == null || string.IsNullOrEmpty(MescomboBoxEdit.SelectedItem.ToString())))
            {
                throw new Exception("Debe establecer un Mes");
            }
            if ((this.OrigenbuttonEdit.EditValue == null || string.IsNullOrEmpty(this.OrigenbuttonEdit.EditValue.ToString())))
            {
                throw new Exception("Debe establecer un Origen.");
            }
            if ((this.TipoDocumentobuttonEdit.EditValue == null || string.IsNullOrEmpty(this.TipoDocumentobuttonEdit.EditValue.ToString())))
            {
                throw new Exception("Debe establecer Tipo de documento.");
            }

            // Custom dates are checked only when Mes Completo is unchecked; both must then fall in
            // the selected year and month with the start not after the end, so 10 to 20 March
            // passes for Marzo, while 28 February to 5 March does not.
            if (!this.FullMonthcheckEdit.Checked)
            {
                if (FInicialdateEdit.DateTime > FFinaldateEdit.DateTime || FFinaldateEdit.DateTime < FInicialdateEdit.DateTime)
                {
                    throw new Exception("Fecha inicial y Fecha final incorrecta.");
                }
                if (FInicialdateEdit.DateTime.Month != MescomboBoxEdit.SelectedIndex + 1 || FFinaldateEdit.DateTime.Month != MescomboBoxEdit.SelectedIndex + 1 || FInicialdateEdit.DateTime.Year != Convert.ToInt32(AniospinEdit.EditValue) || FFinaldateEdit.DateTime.Year != Convert.ToInt32(AniospinEdit.EditValue))
                {
                    throw new Exception("Debe seleccionar una fecha inicial y final correspondiente al año y mes seleccionado.");
                }
            }

            // Both format boxes start unchecked, so at least one must be ticked before any export
            // runs.
            if (!exportXMLcheckEdit.Checked && !exportPDFcheckEdit.Checked)
            {
                throw new Exception("Debe seleccionar al menos un formato a exportar.");
            }

            // valConts counts the non-empty RFC filters; a count of two is refused, while zero or
            // one is accepted.
            if (!string.IsNullOrEmpty(RFCReceptortextEdit.Text))
            {
                valConts++;
            }

            if (!string.IsNullOrEmpty(RFCEmisortextEdit.Text))
            {
                valConts++;
            }

            if (valConts >1)
			{
                throw new Exception("Debe especificar solo un filtro [RFC Cliente] o [RFC Proveedor].");
			}

            return true;
        }

        /// <summary>
        /// Checking Mes Completo hides the date editors and resets them to the first and last day
        /// of the selected month; unchecking only shows them again and keeps the dates they hold.
        /// The box starts checked with both date items hidden.
        /// </summary>
        private void FullMonthcheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            if (this.FullMonthcheckEdit.Checked)
            {
                this.FIniciallayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
                this.FFinallayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
                FInicialdateEdit.DateTime = new DateTime(Convert.ToInt32(AniospinEdit.EditValue), MescomboBoxEdit.SelectedIndex + 1, 1);
                FFinaldateEdit.DateTime = new DateTime(Convert.ToInt32(AniospinEdit.EditValue), MescomboBoxEdit.SelectedIndex + 1, DateTime.DaysInMonth(Convert.ToInt32(AniospinEdit.EditValue), MescomboBoxEdit.SelectedIndex + 1));
            }
            else
            {
                this.FIniciallayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always;
                this.FFinallayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always;
            }
        }

        /// <summary>
        /// Keeps the range on the whole selected month when the year changes after Load, which also
        /// overwrites custom dates entered while Mes Completo was unchecked. Years below 1 are
        /// skipped because DateTime cannot hold them.
        /// </summary>
        private void AniospinEdit_EditValueChanged(object sender, EventArgs e)
        {
            if (isloadcomplete)
            {
                if (Convert.ToInt32(AniospinEdit.EditValue) < 1)
                {
                    return;
                }
                if (string.IsNullOrEmpty(this.MescomboBoxEdit.SelectedItem.ToString()))
                {
                    return;
                }

                FInicialdateEdit.DateTime = new DateTime(Convert.ToInt32(AniospinEdit.EditValue), MescomboBoxEdit.SelectedIndex + 1, 1);
                FFinaldateEdit.DateTime = new DateTime(Convert.ToInt32(AniospinEdit.EditValue), MescomboBoxEdit.SelectedIndex + 1, DateTime.DaysInMonth(Convert.ToInt32(AniospinEdit.EditValue), MescomboBoxEdit.SelectedIndex + 1));
            }
        }

        /// <summary>
        /// Same whole-month recalculation as the year handler, run when the month changes after
        /// Load.
        /// </summary>
        private void MescomboBoxEdit_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (isloadcomplete)
            {
                if (Convert.ToInt32(AniospinEdit.EditValue) < 1)
                {
                    return;
                }
                if (string.IsNullOrEmpty(this.MescomboBoxEdit.SelectedItem.ToString()))
                {
                    return;
                }

                FInicialdateEdit.DateTime = new DateTime(Convert.ToInt32(AniospinEdit.EditValue), MescomboBoxEdit.SelectedIndex + 1, 1);
                FFinaldateEdit.DateTime = new DateTime(Convert.ToInt32(AniospinEdit.EditValue), MescomboBoxEdit.SelectedIndex + 1, DateTime.DaysInMonth(Convert.ToInt32(AniospinEdit.EditValue), MescomboBoxEdit.SelectedIndex + 1));
            }

        }

        #endregion
        #region Código generado por el diseñador

        /// <summary>
        /// Disposes the component container, which owns the timer, and then lets the base form
        /// release the rest.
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
        /// Builds the layout and wires the events: the export button, the origin and document type
        /// help buttons, the Mes Completo box, the month and year change handlers and Load. It also
        /// creates the year and month editors disabled, hides the two date items, checks Mes
        /// Completo and makes both RFC boxes upper case.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANU100010EM));
            DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem1 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem1 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem1 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.OrigenbuttonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.TipoDocumentobuttonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.FullMonthcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.FInicialdateEdit = new DevExpress.XtraEditors.DateEdit();
            this.FFinaldateEdit = new DevExpress.XtraEditors.DateEdit();
            this.MescomboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.AniospinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.InformacionmemoEdit = new DevExpress.XtraEditors.MemoEdit();
            this.RFCReceptortextEdit = new DevExpress.XtraEditors.TextEdit();
            this.RFCEmisortextEdit = new DevExpress.XtraEditors.TextEdit();
            this.exportXMLcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.exportPDFcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.OrigenlayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem5 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem1 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.FIniciallayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.FFinallayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.MeslayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.AniolayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem6 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.OptionsRibbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.GeneralRibbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.BuildBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.Progresstimer = new System.Windows.Forms.Timer(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.OrigenbuttonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoDocumentobuttonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FullMonthcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FInicialdateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FInicialdateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FFinaldateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FFinaldateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MescomboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AniospinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.InformacionmemoEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RFCReceptortextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RFCEmisortextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.exportXMLcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.exportPDFcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.OrigenlayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FIniciallayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FFinallayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MeslayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AniolayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ApplicationButtonImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image")));
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.BuildBarButtonItem});
            this.RibbonControl.MaxItemId = 11;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.OptionsRibbonPage});
            this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
            this.RibbonControl.SearchEditItem.EditWidth = 150;
            this.RibbonControl.SearchEditItem.Id = -5000;
            this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.RibbonControl.Size = new System.Drawing.Size(790, 141);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.layoutControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 141);
            this.ClientPanel.Size = new System.Drawing.Size(790, 181);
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
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.OrigenbuttonEdit);
            this.layoutControl1.Controls.Add(this.TipoDocumentobuttonEdit);
            this.layoutControl1.Controls.Add(this.FullMonthcheckEdit);
            this.layoutControl1.Controls.Add(this.FInicialdateEdit);
            this.layoutControl1.Controls.Add(this.FFinaldateEdit);
            this.layoutControl1.Controls.Add(this.MescomboBoxEdit);
            this.layoutControl1.Controls.Add(this.AniospinEdit);
            this.layoutControl1.Controls.Add(this.InformacionmemoEdit);
            this.layoutControl1.Controls.Add(this.RFCReceptortextEdit);
            this.layoutControl1.Controls.Add(this.RFCEmisortextEdit);
            this.layoutControl1.Controls.Add(this.exportXMLcheckEdit);
            this.layoutControl1.Controls.Add(this.exportPDFcheckEdit);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl1.Root = this.layoutControlGroup1;
            this.layoutControl1.Size = new System.Drawing.Size(790, 181);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // OrigenbuttonEdit
            // 
            this.OrigenbuttonEdit.Location = new System.Drawing.Point(475, 12);
            this.OrigenbuttonEdit.MenuManager = this.RibbonControl;
            this.OrigenbuttonEdit.Name = "OrigenbuttonEdit";
            this.OrigenbuttonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.OrigenbuttonEdit.Size = new System.Drawing.Size(303, 20);
            this.OrigenbuttonEdit.StyleController = this.layoutControl1;
            this.OrigenbuttonEdit.TabIndex = 8;
            this.OrigenbuttonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.OrigenbuttonEdit_ButtonClick);
            // 
            // TipoDocumentobuttonEdit
            // 
            this.TipoDocumentobuttonEdit.Location = new System.Drawing.Point(92, 36);
            this.TipoDocumentobuttonEdit.MenuManager = this.RibbonControl;
            this.TipoDocumentobuttonEdit.Name = "TipoDocumentobuttonEdit";
            this.TipoDocumentobuttonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.TipoDocumentobuttonEdit.Size = new System.Drawing.Size(300, 20);
            this.TipoDocumentobuttonEdit.StyleController = this.layoutControl1;
            this.TipoDocumentobuttonEdit.TabIndex = 13;
            this.TipoDocumentobuttonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.TipoDocumentobuttonEdit_ButtonClick);
            // 
            // FullMonthcheckEdit
            // 
            this.FullMonthcheckEdit.EditValue = true;
            this.FullMonthcheckEdit.Location = new System.Drawing.Point(396, 36);
            this.FullMonthcheckEdit.MenuManager = this.RibbonControl;
            this.FullMonthcheckEdit.Name = "FullMonthcheckEdit";
            this.FullMonthcheckEdit.Properties.Caption = "Mes Completo";
            this.FullMonthcheckEdit.Size = new System.Drawing.Size(93, 20);
            this.FullMonthcheckEdit.StyleController = this.layoutControl1;
            this.FullMonthcheckEdit.TabIndex = 18;
            this.FullMonthcheckEdit.CheckedChanged += new System.EventHandler(FullMonthcheckEdit_CheckedChanged);
            // 
            // FInicialdateEdit
            // 
            this.FInicialdateEdit.EditValue = null;
            this.FInicialdateEdit.Location = new System.Drawing.Point(92, 60);
            this.FInicialdateEdit.MenuManager = this.RibbonControl;
            this.FInicialdateEdit.Name = "FInicialdateEdit";
            this.FInicialdateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FInicialdateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FInicialdateEdit.Size = new System.Drawing.Size(300, 20);
            this.FInicialdateEdit.StyleController = this.layoutControl1;
            this.FInicialdateEdit.TabIndex = 19;
            // 
            // FFinaldateEdit
            // 
            this.FFinaldateEdit.EditValue = null;
            this.FFinaldateEdit.Location = new System.Drawing.Point(476, 60);
            this.FFinaldateEdit.MenuManager = this.RibbonControl;
            this.FFinaldateEdit.Name = "FFinaldateEdit";
            this.FFinaldateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FFinaldateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FFinaldateEdit.Size = new System.Drawing.Size(302, 20);
            this.FFinaldateEdit.StyleController = this.layoutControl1;
            this.FFinaldateEdit.TabIndex = 20;
            // 
            // MescomboBoxEdit
            // 
            this.MescomboBoxEdit.Enabled = false;
            this.MescomboBoxEdit.Location = new System.Drawing.Point(272, 12);
            this.MescomboBoxEdit.MenuManager = this.RibbonControl;
            this.MescomboBoxEdit.Name = "MescomboBoxEdit";
            this.MescomboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.MescomboBoxEdit.Properties.Items.AddRange(new object[] {
            "Enero",
            "Febrero",
            "Marzo",
            "Abril",
            "Mayo",
            "Junio",
            "Julio",
            "Agosto",
            "Septiembre",
            "Octubre",
            "Noviembre",
            "Diciembre"});
            this.MescomboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.MescomboBoxEdit.Size = new System.Drawing.Size(119, 20);
            this.MescomboBoxEdit.StyleController = this.layoutControl1;
            this.MescomboBoxEdit.TabIndex = 21;
            this.MescomboBoxEdit.SelectedIndexChanged += new System.EventHandler(this.MescomboBoxEdit_SelectedIndexChanged);
            // 
            // AniospinEdit
            // 
            this.AniospinEdit.EditValue = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.AniospinEdit.Enabled = false;
            this.AniospinEdit.Location = new System.Drawing.Point(92, 12);
            this.AniospinEdit.MenuManager = this.RibbonControl;
            this.AniospinEdit.Name = "AniospinEdit";
            this.AniospinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.AniospinEdit.Properties.IsFloatValue = false;
            this.AniospinEdit.Properties.Mask.EditMask = "F00";
            this.AniospinEdit.Size = new System.Drawing.Size(96, 20);
            this.AniospinEdit.StyleController = this.layoutControl1;
            this.AniospinEdit.TabIndex = 22;
            this.AniospinEdit.EditValueChanged += new System.EventHandler(this.AniospinEdit_EditValueChanged);
            // 
            // InformacionmemoEdit
            // 
            this.InformacionmemoEdit.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.InformacionmemoEdit.Location = new System.Drawing.Point(12, 118);
            this.InformacionmemoEdit.MenuManager = this.RibbonControl;
            this.InformacionmemoEdit.Name = "InformacionmemoEdit";
            this.InformacionmemoEdit.Properties.ReadOnly = true;
            this.InformacionmemoEdit.Size = new System.Drawing.Size(766, 51);
            this.InformacionmemoEdit.StyleController = this.layoutControl1;
            this.InformacionmemoEdit.TabIndex = 23;
            // 
            // RFCReceptortextEdit
            // 
            this.RFCReceptortextEdit.Location = new System.Drawing.Point(92, 84);
            this.RFCReceptortextEdit.MenuManager = this.RibbonControl;
            this.RFCReceptortextEdit.Name = "RFCReceptortextEdit";
            this.RFCReceptortextEdit.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.RFCReceptortextEdit.Size = new System.Drawing.Size(300, 20);
            this.RFCReceptortextEdit.StyleController = this.layoutControl1;
            this.RFCReceptortextEdit.TabIndex = 24;
            // 
            // RFCEmisortextEdit
            // 
            this.RFCEmisortextEdit.Location = new System.Drawing.Point(476, 84);
            this.RFCEmisortextEdit.MenuManager = this.RibbonControl;
            this.RFCEmisortextEdit.Name = "RFCEmisortextEdit";
            this.RFCEmisortextEdit.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.RFCEmisortextEdit.Size = new System.Drawing.Size(302, 20);
            this.RFCEmisortextEdit.StyleController = this.layoutControl1;
            this.RFCEmisortextEdit.TabIndex = 25;
            // 
            // exportXMLcheckEdit
            // 
            this.exportXMLcheckEdit.Location = new System.Drawing.Point(493, 36);
            this.exportXMLcheckEdit.MenuManager = this.RibbonControl;
            this.exportXMLcheckEdit.Name = "exportXMLcheckEdit";
            this.exportXMLcheckEdit.Properties.Caption = "Incluir XML";
            this.exportXMLcheckEdit.Size = new System.Drawing.Size(140, 20);
            this.exportXMLcheckEdit.StyleController = this.layoutControl1;
            this.exportXMLcheckEdit.TabIndex = 26;
            // 
            // exportPDFcheckEdit
            // 
            this.exportPDFcheckEdit.Location = new System.Drawing.Point(637, 36);
            this.exportPDFcheckEdit.MenuManager = this.RibbonControl;
            this.exportPDFcheckEdit.Name = "exportPDFcheckEdit";
            this.exportPDFcheckEdit.Properties.Caption = "Incluir PDF";
            this.exportPDFcheckEdit.Size = new System.Drawing.Size(141, 20);
            this.exportPDFcheckEdit.StyleController = this.layoutControl1;
            this.exportPDFcheckEdit.TabIndex = 27;
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.OrigenlayoutControlItem,
            this.layoutControlItem5,
            this.emptySpaceItem1,
            this.FIniciallayoutControlItem,
            this.FFinallayoutControlItem,
            this.MeslayoutControlItem,
            this.AniolayoutControlItem,
            this.layoutControlItem2,
            this.layoutControlItem1,
            this.layoutControlItem3,
            this.layoutControlItem4,
            this.layoutControlItem6,
            this.layoutControlItem});
            this.layoutControlGroup1.Name = "Root";
            this.layoutControlGroup1.Size = new System.Drawing.Size(790, 181);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // OrigenlayoutControlItem
            // 
            this.OrigenlayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Black;
            this.OrigenlayoutControlItem.AppearanceItemCaption.Options.UseForeColor = true;
            this.OrigenlayoutControlItem.Control = this.OrigenbuttonEdit;
            this.OrigenlayoutControlItem.Location = new System.Drawing.Point(383, 0);
            this.OrigenlayoutControlItem.Name = "OrigenlayoutControlItem";
            this.OrigenlayoutControlItem.Size = new System.Drawing.Size(387, 24);
            this.OrigenlayoutControlItem.Text = "Origen:";
            this.OrigenlayoutControlItem.TextSize = new System.Drawing.Size(77, 13);
            // 
            // layoutControlItem5
            // 
            this.layoutControlItem5.Control = this.TipoDocumentobuttonEdit;
            this.layoutControlItem5.Location = new System.Drawing.Point(0, 24);
            this.layoutControlItem5.Name = "layoutControlItem5";
            this.layoutControlItem5.Size = new System.Drawing.Size(384, 24);
            this.layoutControlItem5.Text = "Tipo Documento";
            this.layoutControlItem5.TextSize = new System.Drawing.Size(77, 13);
            // 
            // emptySpaceItem1
            // 
            this.emptySpaceItem1.AllowHotTrack = false;
            this.emptySpaceItem1.Location = new System.Drawing.Point(0, 96);
            this.emptySpaceItem1.MaxSize = new System.Drawing.Size(770, 10);
            this.emptySpaceItem1.MinSize = new System.Drawing.Size(770, 10);
            this.emptySpaceItem1.Name = "emptySpaceItem1";
            this.emptySpaceItem1.Size = new System.Drawing.Size(770, 10);
            this.emptySpaceItem1.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.emptySpaceItem1.TextSize = new System.Drawing.Size(0, 0);
            // 
            // FIniciallayoutControlItem
            // 
            this.FIniciallayoutControlItem.Control = this.FInicialdateEdit;
            this.FIniciallayoutControlItem.Location = new System.Drawing.Point(0, 48);
            this.FIniciallayoutControlItem.Name = "FIniciallayoutControlItem";
            this.FIniciallayoutControlItem.Size = new System.Drawing.Size(384, 24);
            this.FIniciallayoutControlItem.Text = "Fecha Inicial";
            this.FIniciallayoutControlItem.TextSize = new System.Drawing.Size(77, 13);
            this.FIniciallayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // FFinallayoutControlItem
            // 
            this.FFinallayoutControlItem.CustomizationFormText = "Fecha Final";
            this.FFinallayoutControlItem.Control = this.FFinaldateEdit;
            this.FFinallayoutControlItem.Location = new System.Drawing.Point(384, 48);
            this.FFinallayoutControlItem.Name = "FFinallayoutControlItem";
            this.FFinallayoutControlItem.Size = new System.Drawing.Size(386, 24);
            this.FFinallayoutControlItem.Text = "Fecha Final";
            this.FFinallayoutControlItem.TextSize = new System.Drawing.Size(77, 13);
            this.FFinallayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // MeslayoutControlItem
            // 
            this.MeslayoutControlItem.Control = this.MescomboBoxEdit;
            this.MeslayoutControlItem.Location = new System.Drawing.Point(180, 0);
            this.MeslayoutControlItem.Name = "MeslayoutControlItem";
            this.MeslayoutControlItem.Size = new System.Drawing.Size(203, 24);
            this.MeslayoutControlItem.Text = "Mes";
            this.MeslayoutControlItem.TextSize = new System.Drawing.Size(77, 13);
            // 
            // AniolayoutControlItem
            // 
            this.AniolayoutControlItem.Control = this.AniospinEdit;
            this.AniolayoutControlItem.Location = new System.Drawing.Point(0, 0);
            this.AniolayoutControlItem.Name = "AniolayoutControlItem";
            this.AniolayoutControlItem.Size = new System.Drawing.Size(180, 24);
            this.AniolayoutControlItem.Text = "Año";
            this.AniolayoutControlItem.TextSize = new System.Drawing.Size(77, 13);
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.InformacionmemoEdit;
            this.layoutControlItem2.Location = new System.Drawing.Point(0, 106);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(770, 55);
            this.layoutControlItem2.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem2.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.FullMonthcheckEdit;
            this.layoutControlItem1.Location = new System.Drawing.Point(384, 24);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(97, 24);
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.RFCReceptortextEdit;
            this.layoutControlItem3.Location = new System.Drawing.Point(0, 72);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(384, 24);
            this.layoutControlItem3.Text = "RFC Cliente";
            this.layoutControlItem3.TextSize = new System.Drawing.Size(77, 13);
            // 
            // layoutControlItem4
            // 
            this.layoutControlItem4.Control = this.RFCEmisortextEdit;
            this.layoutControlItem4.Location = new System.Drawing.Point(384, 72);
            this.layoutControlItem4.Name = "layoutControlItem4";
            this.layoutControlItem4.Size = new System.Drawing.Size(386, 24);
            this.layoutControlItem4.Text = "RFC Proveedor";
            this.layoutControlItem4.TextSize = new System.Drawing.Size(77, 13);
            // 
            // layoutControlItem6
            // 
            this.layoutControlItem6.Control = this.exportXMLcheckEdit;
            this.layoutControlItem6.Location = new System.Drawing.Point(481, 24);
            this.layoutControlItem6.Name = "layoutControlItem6";
            this.layoutControlItem6.Size = new System.Drawing.Size(144, 24);
            this.layoutControlItem6.Text = "Dia por Archivo";
            this.layoutControlItem6.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem6.TextVisible = false;
            // 
            // layoutControlItem
            // 
            this.layoutControlItem.Control = this.exportPDFcheckEdit;
            this.layoutControlItem.Location = new System.Drawing.Point(625, 24);
            this.layoutControlItem.Name = "layoutControlItem";
            this.layoutControlItem.Size = new System.Drawing.Size(145, 24);
            this.layoutControlItem.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem.TextVisible = false;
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
            this.GeneralRibbonPageGroup.ItemLinks.Add(this.BuildBarButtonItem);
            this.GeneralRibbonPageGroup.Name = "GeneralRibbonPageGroup";
            this.GeneralRibbonPageGroup.Text = "General";
            // 
            // BuildBarButtonItem
            // 
            this.BuildBarButtonItem.Caption = "Iniciar Exportación";
            this.BuildBarButtonItem.Id = 9;
            this.BuildBarButtonItem.ImageOptions.Image = global::AuditaNET.Properties.Resources.StartProcess;
            this.BuildBarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.StartProcess;
            this.BuildBarButtonItem.Name = "BuildBarButtonItem";
            this.BuildBarButtonItem.RibbonStyle = ((DevExpress.XtraBars.Ribbon.RibbonItemStyles)(DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large));
            toolTipTitleItem1.Text = "Consulta";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Ejecuta la consulta especifica";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "RalleNia";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipSeparatorItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.BuildBarButtonItem.SuperTip = superToolTip1;
            this.BuildBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.BuildBarButtonItem_ItemClick);
            // 
            // Progresstimer
            // 
            this.Progresstimer.Interval = 1000;
            this.Progresstimer.Tick += new System.EventHandler(this.Progresstimer_Tick);
            // 
            // xANU100010EM
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(790, 346);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANU100010EM.IconOptions.Icon")));
            this.Name = "xANU100010EM";
            this.Text = "Exportación Masiva de documentos";
            this.Load += new System.EventHandler(this.xANU100010EM_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.OrigenbuttonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoDocumentobuttonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FullMonthcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FInicialdateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FInicialdateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FFinaldateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FFinaldateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MescomboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AniospinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.InformacionmemoEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RFCReceptortextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RFCEmisortextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.exportXMLcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.exportPDFcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.OrigenlayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FIniciallayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FFinallayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MeslayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AniolayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion


    }
}
