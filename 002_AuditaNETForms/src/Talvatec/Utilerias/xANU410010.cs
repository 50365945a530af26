/*
 * Keeps a list of duplicate-NUM_DOC jobs, each pairing a project with a process and a verify-only
 * flag, saves it as XML in the working directory, and runs the list on a background thread.
 * LoadConfig rebuilds dtFilters from the file and binds it to the grid. The add, edit and delete
 * handlers change dtFilters, write it back and call LoadConfig again, so the No numbering restarts
 * at 1. EjecutarProcesso walks the rows and reports through CallBack, whose events reach
 * CallBackGeneral; that handler writes each result into the matching row's Message column and ends
 * the run. The inherited bEnableEvents flag is cleared while a dialog or run is in progress and
 * set again when it ends.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using System.Xml.Linq;
using DevExpress.XtraBars;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraGrid.Columns;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using DevExpress.Utils;

namespace AuditaNET.Forms.Talvatec.Utilerias
{
    public partial class xANU410010 : eBookGeneralRibbonForm
    {
        #region Atributos

        /// <summary>
        /// Current list of jobs. Every LoadConfig call replaces it with a fresh table, so a
        /// reference kept to an older instance no longer matches the grid.
        /// </summary>
        public DataTable dtFilters;
        /// <summary>
        /// Runs EjecutarProcesso on a thread and passes each FireEvent to CallBackGeneral, which is
        /// subscribed in the Load handler.
        /// </summary>
        CLS_BackgroundCallBack CallBack;
        CTRL_LoadingSplash Splash;
        /// <summary>
        /// Set when EjecutarProcesso starts. timer_Tick subtracts it from the clock to get ts,
        /// which CallBackGeneral also prints for PROGRAMMESSAGE.
        /// </summary>
        DateTime startTime;
        TimeSpan ts;

        /// <summary>
        /// Resolved once at construction from Environment.CurrentDirectory, so the file that is
        /// read and written depends on the working directory the process had when the form was
        /// created.
        /// </summary>
        private string FileName = Path.Combine(Environment.CurrentDirectory, "ConfigFixProcess.xml");
        /// <summary>
        /// This is the only entry placed in ProcessComboBoxEdit, so a valid selection always has
        /// index 0.
        /// </summary>
        private string[] ExportTypes = new string[] { "NUM_DOC Duplicado" };
        List<string> ColumnsReport;
        
        /// <summary>
        /// Index into dtFilters.Rows of the job currently running. The worker loop writes it and
        /// CallBackGeneral reads it when it stores a SETMESSAGE.
        /// </summary>
        int RowNumber = -1;
        string HeaderSP = "SP_ENCABEZADO_COMPROBANTES_SAT";
        string DetailedSP = "SP_DETALLE_COMPROBANTES_SAT";
        /// <summary>
        /// True when AddSimpleButton appends a row; false after EditBarButtonItem has loaded a row
        /// for change.
        /// </summary>
        bool IsNew = true;
        /// <summary>
        /// No value of the row being edited; reset to 0 after a successful update.
        /// </summary>
        int NoRow = 0;
        #endregion

        #region Constructor
        public xANU410010()
        {
            InitializeComponent();
        }
        #endregion

        #region Métodos
        private void xANR200010_Load(object sender, EventArgs e)
        {
            try
            {
                // The callback and splash must exist before any run, because EjecutarProcesso and
                // CallBackGeneral use both without checking for null.
                this.CallBack = new CLS_BackgroundCallBack();
                this.CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(this.CallBackGeneral);
                this.Splash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.SplashCenter, HorzAlignment.Default);

                this.ProcessComboBoxEdit.Properties.Items.AddRange(ExportTypes);
                // LoadConfig wraps its errors and rethrows them, so a bad XML file lands in the
                // catch below and the project list is then not loaded.
                LoadConfig();
                LoadProjectsOnGrid();
            }
            catch (Exception ex)
            {
                OpenDialog("Información", "Ocurrio un error durante el inicio", "xANR200010_Load: " + ex.Message);
            }
        }

        private void StartProcessBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (this.bEnableEvents)
                {
                    // The elapsed-time display starts before confirmation and stops again if the
                    // user declines. If the user confirms, bEnableEvents stays false until the
                    // worker sets it or CallBackGeneral receives FINISHED or ERROR.
                    this.timer.Start();
                    this.bEnableEvents = false;
                    if (MessageBox.Show("¿Iniciar proceso?", "Informacíón", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == DialogResult.Yes)
                        this.CallBack.RunMethod(new Thread(() => EjecutarProcesso()));
                    else
                    {
                        this.timer.Stop();
                        bEnableEvents = true;
                    }
                }
            }
            catch (Exception ex)
            {
                OpenDialog("Información", "¡Ocurrio un error!", "StartProcessBarButtonItem_ItemClick: " + ex.Message);
                bEnableEvents = true;
            }
        }

        private void AddSimpleButton_Click(object sender, EventArgs e)
        {
            try
            {
                if (this.bEnableEvents)
                {
                    bEnableEvents = false;
                    // Validation runs first. A failure or a No answer returns early, and the
                    // finally block still restores bEnableEvents.
                    Tuple<bool, string> response = IsValid();
                    if (!response.Item1)
                    {
                        MessageBox.Show(response.Item2, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }
                    if (!(MessageBox.Show("¿Desea continuar?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes))
                        return;

                    if (this.IsNew)
                    {
                        // A new row gets its No from the column's auto-increment. ProjectId takes
                        // the lookup's EditValue, which is the Id column bound in
                        // LoadProjectsOnGrid, and Project takes the displayed name.
                        DataRow row = this.dtFilters.NewRow();
                        row["ProjectId"] = ProjectSearchLookUpEdit.EditValue;
                        row["Project"] = ProjectSearchLookUpEdit.Text;
                        row["Process"] = ProcessComboBoxEdit.Text;
                        row["IsVerify"] = IsVerifyCheckEdit.Checked;
                        this.dtFilters.Rows.Add(row);
                    }
                    else
                    {
                        // The edited row is found again by its No value, with a filter expression
                        // such as No = 3.
                        DataRow row = dtFilters.Select("No = " + this.NoRow).FirstOrDefault();
                        if (row != null)
                        {
                            row["ProjectId"] = ProjectSearchLookUpEdit.EditValue;
                            row["Project"] = ProjectSearchLookUpEdit.Text;
                            row["Process"] = ProcessComboBoxEdit.Text;
                            row["IsVerify"] = IsVerifyCheckEdit.Checked;
                            // All changes are accepted first and this row is then flagged again,
                            // leaving it as the only row in the Modified state.
                            this.dtFilters.AcceptChanges();
                            row.SetModified();
                            this.NoRow = 0;
                        }
                    }
                    this.CleanForm();
                    // After saving, LoadConfig rebuilds the table from the file, renumbering No
                    // from 1 in file order.
                    this.dtFilters.WriteXml(this.FileName);
                    this.LoadConfig();
                    this.FiltersGridView.BestFitColumns();
                    this.NewFilterLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
                    MessageBox.Show("Guardado correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch (Exception ex)
            {
                OpenDialog("Información", "Ha ocurrido un error", "AddSimpleButton_Click: " + ex.Message);
            }
            finally { bEnableEvents = true;}
        }

        private void NewBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                this.IsNew = true;
                this.NewFilterLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always;
            }
        }

        private void EditBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // The grid is grouped by one column and group rows have negative handles, so the
                // user must focus a data row.
                if (FiltersGridView.FocusedRowHandle < 0)
                {
                    MessageBox.Show("Debe seleccionar un registro", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                // Reads No from the focused row; a value of zero or less leaves the form
                // unchanged.
                NoRow = Convert.ToInt32(FiltersGridView.GetRowCellValue(FiltersGridView.FocusedRowHandle, "No"));
                if (NoRow > 0)
                {
                    DataRow row = dtFilters.Select("No = " + NoRow).FirstOrDefault();
                    if (row == null)
                    {
                        MessageBox.Show("No se encontraron registros", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }
                    IsNew = false;
                    ProjectSearchLookUpEdit.EditValue = row["ProjectId"];
                    ProcessComboBoxEdit.Text = Convert.ToString(row["Process"]);
                    // A DBNull IsVerify loads as unchecked.
                    IsVerifyCheckEdit.Checked = row["IsVerify"] is bool && (bool)row["IsVerify"];
                    NewFilterLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("EditBarButtonItem_ItemClick: " + ex.Message);
            }
        }

        private void CancelSimpleButton_Click(object sender, EventArgs e)
        {
            if (this.bEnableEvents)
            {
                this.CleanForm();
                this.NewFilterLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            }
        }

        private void timer_Tick(object sender, EventArgs e)
        {
            // ts is the time elapsed since startTime. The custom format shows only the hours,
            // minutes and seconds parts, so 1 h 2 min 5 s reads 01:02:05 and whole days are
            // dropped.
            ts = DateTime.Now - startTime;
            SetProgramMessage("Tiempo transcurrido(" + ts.ToString("hh':'mm':'ss") + ")");
        }

        /// <summary>
        /// Metodo que valida los campos obligatorios
        /// Proyecto
        /// Proceso a ejecutar
        /// </summary>
        private Tuple<bool, string> IsValid()
        {
            try
            {
                // Failed checks throw inside the try, and the catch turns the first failing
                // check's message into the false result. The project is checked by its displayed
                // text and the process by its selected index.
                if (String.IsNullOrEmpty(ProjectSearchLookUpEdit.Text))
                    throw new Exception("Debe seleccionar el proyecto");
                if (ProcessComboBoxEdit.SelectedIndex < 0)
                    throw new Exception("Debe seleccionar el proceso a ejecutar");

                return new Tuple<bool, string>(true, "ok");
            }
            catch (Exception ex)
            {
                return new Tuple<bool, string>(false, ex.Message);
            }
        }
        /// <summary>
        /// Limpia los controles del Formulario
        /// </summary>
        private void CleanForm()
        {
            // Only these two editors are reset; the check box, IsNew and NoRow keep their values.
            this.ProjectSearchLookUpEdit.EditValue = null;
            this.ProcessComboBoxEdit.EditValue = null;
        }
        
        /// <summary>
        /// Metodo que carga los proyectos al grid
        /// </summary>
        private void LoadProjectsOnGrid()
        {
            try
            {
                DataTable dt = new DataTable();
                CLS_Proyectos proyectos = new CLS_Proyectos();
                dt = proyectos.GetProjects();
                // The data source is bound only when rows come back; on a null or empty result the
                // lookup has no data source.
                if (dt != null && dt.Rows.Count > 0)
                {
                    ProjectSearchLookUpEdit.Properties.DataSource = dt;
                    // Proyecto is shown to the user and Id becomes EditValue, which
                    // AddSimpleButton stores as ProjectId.
                    ProjectSearchLookUpEdit.Properties.DisplayMember = "Proyecto";
                    ProjectSearchLookUpEdit.Properties.ValueMember = "Id";
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("LoadProjectsOnGrid: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Metodo que ejecuta el proceso principal
        /// </summary>
        private void EjecutarProcesso()
        {
            try
            {
                // Runs on the thread started by RunMethod. Splash and message updates go through
                // FireEvent, and no control is touched directly here.
                startTime = DateTime.Now;
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor, espere un momento", MssgDet = "" });
                int NoProcess = 1;

                foreach (DataRow row in this.dtFilters.Rows)
                {
                    // No starts at 1 after each LoadConfig, so No minus one gives the row's index;
                    // for example, the job with No 2 writes its messages to Rows[1].
                    this.RowNumber = Convert.ToInt32(row["No"]) - 1;

                    try
                    {
                        this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SETMESSAGE", MssgGral = "Ejecutando Proceso" });
                        // Each job connects to the database of its own project.
                        string ConnectionString = Classes.CLS_Functions.GetEbookConnectionString(Convert.ToInt32(row["ProjectId"]));
                        var CFDI_Process_BAL = new CLS_CFDI_Process_BAL() { ConnectionString = ConnectionString };
                        string message = string.Empty;
                        // Verify-only jobs just report whether duplicates exist. Other jobs run
                        // the fix, which receives the same callback and may report through it, and
                        // a blank result becomes OK.
                        if (Convert.ToBoolean(row["IsVerify"]))
                        {
                            if (CFDI_Process_BAL.HasDuplicateCFDIs())
                                message = "Se encontraron NUM_DOC Duplicados";
                            else  message = "No se encontraron NUM_DOC Duplicados";
                        }
                        else
                        {
                            message = CFDI_Process_BAL.Fix_DuplicateCFDIs(this.CallBack);
                            if (String.IsNullOrWhiteSpace(message))
                                message = "OK";
                        }
                        this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SETMESSAGE", MssgGral = message });
                        // Pauses half a second after each job's final message before the next job
                        // starts.
                        Thread.Sleep(500);
                    }
                    catch (Exception ex)
                    {
                        // An error in one job is recorded in that job's Message, and the loop
                        // moves on to the next row.
                        this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SETMESSAGE", MssgGral = "Ocurrio un error: " + ex.Message });
                    }
                    NoProcess++;
                }
                // The flag is set here and again by the FINISHED handler.
                bEnableEvents = true;
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED", MssgGral = "Proceso finalizado" });
            }
            catch (Exception ex)
            {
                // Only failures outside the per-row handling reach this point. ERROR resets the
                // form's run state in CallBackGeneral.
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = "EjecutarProcesso: " + ex.Message });
            }
        }

        /// <summary>
        /// Metodo que carga la informacion
        /// </summary>
        private void LoadConfig()
        {
            try
            {                
                // The schema is rebuilt from scratch on each call; No auto-increments from 1 in
                // steps of 1.
                this.dtFilters = new DataTable("FiltersExportExcel");
                DataColumnCollection columns = dtFilters.Columns;
                DataColumn Id = new DataColumn();
                Id.ColumnName = "No";
                Id.DataType = typeof(int);
                Id.AutoIncrement = true;
                Id.AutoIncrementSeed = 1;
                Id.AutoIncrementStep = 1;
                columns.Add(Id);
                dtFilters.Columns.Add("ProjectId", typeof(int));
                dtFilters.Columns.Add("Project", typeof(string));
                dtFilters.Columns.Add("Process", typeof(string));
                dtFilters.Columns.Add("Message", typeof(string));
                dtFilters.Columns.Add("Status", typeof(string));
                dtFilters.Columns.Add("IsVerify", typeof(bool));

                if (File.Exists(this.FileName))
                {
                    // The file is read into a copy of the schema, and No is dropped before loading
                    // so the fresh table assigns new numbers. For example, saved rows numbered 1,
                    // 3, 4 after a deletion come back as 1, 2, 3.
                    DataTable dtFilter = this.dtFilters.Clone();
                    dtFilter.ReadXml(this.FileName);
                    dtFilter.Columns.Remove("No");
                    DataTableReader DataReader = dtFilter.CreateDataReader();
                    this.dtFilters.Load(DataReader);
                }
                // Binding the new table replaces the grid's data, and expanding all groups keeps
                // every job visible.
                this.FiltersGridControl.DataSource = this.dtFilters;
                this.FiltersGridView.BestFitColumns();
                this.FiltersGridView.ExpandAllGroups();
            }
            catch (Exception ex)
            {
                // Errors are rethrown with the method name prefixed, and callers show them in
                // their own handlers.
                throw new Exception("LoadConfig: " + ex.Message);
            }
        }
        /// <summary>
        /// Metodo que abre un mensaje de dialogo con la informacion detallada del error
        /// </summary>
        public DialogResult OpenDialog(string Title, string Message, string DetailedMessage)
        {
            // Creates the internal WinForms error dialog by reflection from the
            // System.Windows.Forms assembly, passing a PropertyGrid to its constructor, then sets
            // its Message and Details properties.
            string type = "System.Windows.Forms.PropertyGridInternal.GridErrorDlg";
            Type type2 = typeof(Form).Assembly.GetType(type);
            using (PropertyGrid propertyGrid = new PropertyGrid())
            using (Form form = (Form)Activator.CreateInstance(type2, new object[]
            {
                propertyGrid
            }))
            {
                form.Text = Title;
                type2.GetProperty("Details").SetValue(form, DetailedMessage, null);
                type2.GetProperty("Message").SetValue(form, Message, null);
                // The dialog's cancel button is hidden, and the result of ShowDialog is returned
                // to the caller.
                Control[] array = form.Controls.Find("cancelBtn", true);
                array[0].Visible = false;
                return form.ShowDialog();
            }
        }

        private void DeleteBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (this.bEnableEvents)
                {
                    // Nothing happens unless a data row is focused.
                    if (this.FiltersGridView.FocusedRowHandle < 0)
                        return;

                    bEnableEvents = false;
                    if (MessageBox.Show("¿Desea eliminar el registro seleccionado?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                    {
                        // The grid removes the row from the bound table, and the table is then
                        // saved and reloaded so the numbering restarts.
                        FiltersGridView.DeleteRow(FiltersGridView.FocusedRowHandle);
                        this.dtFilters.WriteXml(this.FileName);
                        LoadConfig();
                        MessageBox.Show("Registro eliminado correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }

                }
            }
            catch (Exception ex)
            {
                OpenDialog("Información", "Ha ocurrido un error", "CargaAyuda: " + ex.Message);
            }
            finally { bEnableEvents = true; }
        }

        private void CallBackGeneral(object sender, CLS_BackgroundResponse e)
        {
            if (e.Response != null)
            {
                string stepCustom;
                // Steps not listed below are ignored, and so is a response without content.
                switch (stepCustom = e.Response.StepCustom)
                {
                    case "PROGRAMMESSAGE":
                        this.SetProgramMessage(e.Response.MssgGral + " Tiempo transcurrido(" + ts.ToString("hh':'mm':'ss") + ")");
                        break;
                    case "SETMESSAGE":
                        // Writes into the row of the job that RowNumber points to; the grid shows
                        // the Message column as each row's preview text.
                        this.dtFilters.Rows[this.RowNumber]["Message"] = e.Response.MssgGral;
                        break;
                    case "SHOWSPLASH":
                        this.Splash.Show(e.Response.MssgGral, e.Response.MssgDet);
                        break;
                    case "PROGRESS":
                        this.Splash.SetDescription(e.Response.MssgGral);
                        break;
                    case "ERROR":
                        // ERROR and FINISHED both end a run: events are enabled again, the clock
                        // stops and the splash closes if it is shown.
                        this.bEnableEvents = true;
                        this.timer.Stop();
                        if (this.Splash.Visible)
                            this.Splash.Hide();
                        MessageBox.Show(e.Response.MssgError, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                    case "FINISHED":
                        this.bEnableEvents = true;
                        this.Cursor = Cursors.Default;
                        this.timer.Stop();
                        if (this.Splash.Visible)
                            this.Splash.Hide();
                        // FINISHED shows its message only when one is given.
                        if (!String.IsNullOrWhiteSpace(e.Response.MssgGral))
                            MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                }
            }
        }

        private void RibbonControl_Click(object sender, EventArgs e)
        {

        }
        #endregion
    }
}
