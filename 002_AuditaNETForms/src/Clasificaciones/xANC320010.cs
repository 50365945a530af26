/*
 * Lists, adds, edits, deletes and runs the report buttons stored for one grouping in the
 * "Reportes" section of a program. The caller sets AgrupacionId, _ProgramName and GroupName, plus
 * Anio and Mes for running reports, before the form loads. The Load handler then fills the grid
 * through LoadData and the report-name lookup through LoadReportTable. The add and edit dialogs
 * read that lookup's table later. Each ribbon handler clears bEnableEvents while it works, which
 * blocks re-entry, and restores it in finally along with the cursor and status message.
 */
using System;
using System.Collections;
using System.Data;
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraEditors.Controls;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.eBOOK;

namespace AuditaNET.Forms.Clasificaciones
{
    public partial class xANC320010 : eBookGeneralRibbonForm
    {
        #region Properties
        /// <summary>
        /// Grouping key used to filter, stamp and run buttons. LoadData, execute, edit and delete
        /// do nothing (LoadData only warns) when it is zero or negative; add does not check it.
        /// </summary>
        public int AgrupacionId { get; set; }
        /// <summary>
        /// Used only when running a report, passed as the second filter value; Mes below is passed
        /// as the third.
        /// </summary>
        public int Anio { get; set; }
        public int Mes { get; set; }
        public string GroupName { get; set; }

        /// <summary>
        /// The getter reads only the ABC group's visibility. The setter shows or hides both the ABC
        /// group and the templates group together, while the execute group stays visible either
        /// way.
        /// </summary>
        public bool ShowConfigurationButtons
        {
            get { return ReportesRibbonPageGroup.Visible; }
            set
            {
                ReportesRibbonPageGroup.Visible = value;
                PlantilasRibbonPageGroup.Visible = value;
            }
        }


        /// <summary>
        /// Filter value in LoadData, stored on every new button, and compared to "Guardata" at load
        /// to adjust the title.
        /// </summary>
        public string _ProgramName { get; set; }
        #endregion

        #region Constructor
        public xANC320010()
        {
            InitializeComponent();
        }
        #endregion

        #region Wait for Continue Codes
        /// <summary>
        /// bStart makes the body run only on the first Load. bEnableEvents keeps ribbon handlers
        /// from running while loading.
        /// </summary>
        private void xANC320010_Load(object sender, EventArgs e)
        {
            if (this.bStart)
            {
                this.bStart = false;
                if (this.bEnableEvents)
                {
                    this.bEnableEvents = false;
                    try
                    {
                        // Replace removes every "SAT" in the title, so "Configuración de Reportes
                        // de las Agrupaciones SAT" becomes the same text ending in "Agrupaciones "
                        // with a trailing space.
                        if (_ProgramName == "Guardata")
                        {
                            //Se Verifica que se está utilizando guardata
                            this.Text = this.Text.Replace("SAT", string.Empty);
                        }
                        this.Cursor = Cursors.WaitCursor;
                        this.FormNameBarStaticItem.Caption = this.Name;
                        this.SetProgramMessage("Cargando los reportes de la agrupación...");

                        // LoadData fills the grid first. LoadReportTable then sets the lookup that
                        // turns each row's OptionTypeId into a report name; its exceptions are
                        // caught inside it, so this call still runs after a failed LoadData.
                        this.LoadData();
                        this.ReportesGridView.ViewCaption = string.Format("Reportes de la agrupación: {0}", GroupName);
                        this.LoadReportTable();
                    }
                    catch (Exception error)
                    {
                        // Any error is shown as an information message; finally still resets the
                        // cursor, flag and status text.
                        MessageBox.Show(error.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    finally
                    {
                        this.Cursor = Cursors.Default;
                        this.bEnableEvents = true;
                        this.SetProgramMessage(string.Empty);
                    }
                }
            }
        }

        private void ExecuteReportBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    Cursor = Cursors.WaitCursor;
                    if (AgrupacionId > 0)
                    {
                        // Grid rows are CLS_ButtonInfo objects from FindBy. GetFocusedRow yields
                        // null when no row is focused, and then nothing runs.
                        CLS_ButtonInfo LocalButton = (CLS_ButtonInfo)ReportesGridView.GetFocusedRow();
                        if (!object.ReferenceEquals(LocalButton, null))
                        {
                            // The three distinct keys carry grouping, year and month into the
                            // report as FILTER_RESP01, 02 and 03; Hashtable.Add would throw only
                            // on a repeated key.
                            Hashtable FiltersTable = new Hashtable();
                            FiltersTable.Add("REPORTE.FILTER_RESP01", (int)AgrupacionId);
                            FiltersTable.Add("REPORTE.FILTER_RESP02", (int)Anio);
                            FiltersTable.Add("REPORTE.FILTER_RESP03", (int)Mes);
                            CLS_Button LocalBAL = new CLS_Button();
                            CLS_Process LocalProcess = new CLS_Process();
                            LocalProcess.ExecuteProcess(LocalButton, FiltersTable);
                        }
                    }
                }
                catch (Exception error)
                {
                    MessageBox.Show(string.Format("ExecuteReportBarButtonItem_ItemClick: {0}", error.Message));
                }
                finally
                {
                    SetProgramMessage(string.Empty);
                    Cursor = Cursors.Default;
                    bEnableEvents = true;
                }
            }
        }

        private void AddReportBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    Cursor = Cursors.WaitCursor;
                    xANC330010 AddForm = new xANC330010();
                    // Hands the dialog the same DataTable bound to the lookup, or null if
                    // LoadReportTable never assigned one.
                    AddForm.dtReports = (DataTable)ReportNameRepositoryItemLookUpEdit.DataSource;

                    if ((AddForm.ShowDialog(this) == DialogResult.OK))
                    {

                        CLS_ButtonInfo InfoButton = new CLS_ButtonInfo();
                        // The new button is stamped with the same program name, section "Reportes"
                        // and grouping that LoadData filters on, so it appears after the reload.
                        InfoButton.MinetraOptionType = LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Reporte;
                        InfoButton.IdConfiguracion = AgrupacionId;
                        // If no report was picked and EditValue is null, ToString throws and the
                        // catch shows the message; nothing is saved.
                        InfoButton.OptionTypeId = AddForm.ReportLookUpEdit.EditValue.ToString();
                        InfoButton.ProcessType = CLS_ButtonInfo.eType.NH;
                        InfoButton.ProgramName = _ProgramName;
                        InfoButton.ProgramSectionName = "Reportes";
                        InfoButton.Prompt = AddForm.ButtonNameTextEdit.Text;

                        CLS_Button LocalBAL = new CLS_Button();
                        LocalBAL.Save(InfoButton);
                        // The audit entry is written only after Save returns without throwing.
                        CLS_Bitacora_BAL.pushBitacoraSAT("Publicacion de reporte", InfoButton.Description, "", 0, " OK", "", "");
                        MessageBox.Show("Reporte guardado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        // Reloads the grid from storage so the new row appears.
                        this.LoadData();
                    }
                }
                catch (Exception error)
                {
                    MessageBox.Show(string.Format("AddReportBarButtonItem_ItemClick: {0}", error.Message));
                }
                finally
                {
                    SetProgramMessage(string.Empty);
                    Cursor = Cursors.Default;
                    bEnableEvents = true;
                }
            }
        }

        private void EditBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    Cursor = Cursors.WaitCursor;
                    if (AgrupacionId > 0)
                    {
                        CLS_ButtonInfo InfoButton = (CLS_ButtonInfo)ReportesGridView.GetFocusedRow();
                        if ((!object.ReferenceEquals(InfoButton, null)))
                        {
                            xANC330010 EditForm = new xANC330010();
                            EditForm.dtReports = (DataTable)ReportNameRepositoryItemLookUpEdit.DataSource;
                            EditForm.ButtonNameTextEdit.Text = InfoButton.Prompt;
                            // The stored string id is parsed to int and widened to decimal for the
                            // dialog, for example "15" becomes 15m. A non-numeric id throws
                            // FormatException before the dialog opens.
                            EditForm.ReportId = (decimal)Convert.ToInt32(InfoButton.OptionTypeId);
                            if ((EditForm.ShowDialog(this) == DialogResult.OK))
                            {
                                // The grid's own row object is changed before Save, so a failed
                                // save leaves the new values in memory until the next LoadData.
                                InfoButton.Prompt = EditForm.ButtonNameTextEdit.Text;
                                InfoButton.OptionTypeId = EditForm.ReportLookUpEdit.EditValue.ToString();
                                CLS_Button LocalBAL = new CLS_Button();
                                LocalBAL.Save(InfoButton);
                                MessageBox.Show("Reporte guardado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                                this.LoadData();
                            }
                        }
                    }
                }
                catch (Exception error)
                {
                    MessageBox.Show(string.Format("AddReportBarButtonItem_ItemClick: {0}", error.Message));
                }
                finally
                {
                    SetProgramMessage(string.Empty);
                    Cursor = Cursors.Default;
                    bEnableEvents = true;
                }
            }
        }

        private void DeleteBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    Cursor = Cursors.WaitCursor;
                    if (AgrupacionId > 0)
                    {
                        // Confirmation comes before the focused row is read. With no row focused,
                        // a Yes deletes nothing and shows no message.
                        if (MessageBox.Show("¿Confirma que desea eliminar el reporte seleccionado?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                        {
                            CLS_ButtonInfo InfoButton = (CLS_ButtonInfo)ReportesGridView.GetFocusedRow();
                            if ((!object.ReferenceEquals(InfoButton, null)))
                            {
                                CLS_Button LocalBAL = new CLS_Button();
                                // Deletes by the row's Id, then reloads before the success message
                                // so the grid no longer lists the row when the message appears.
                                LocalBAL.Delete(InfoButton.Id);
                                this.LoadData();
                                MessageBox.Show("Reporte borrado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                        }
                    }
                }
                catch (Exception error)
                {
                    MessageBox.Show(string.Format("DeleteBarButtonItem_ItemClick: {0}", error.Message));
                }
                finally
                {
                    SetProgramMessage(string.Empty);
                    Cursor = Cursors.Default;
                    bEnableEvents = true;
                }
            }
        }

        private void PlantillasBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                MessageBox.Show("Este proceso generará plantillas de polizas ¿Confirma que desea continuar?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information);
            }
            catch (Exception error)
            {
                MessageBox.Show(error.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }
        #endregion

        #region Methods
        /// <summary>
        /// Queries buttons matching program name, section "Reportes" and grouping, then rebinds the
        /// grid. With a non-positive grouping it only warns and leaves the grid as it was. Errors
        /// are shown, not rethrown, so callers carry on; for example, add shows its success message
        /// before this reload runs.
        /// </summary>
        private void LoadData()
        {
            try
            {
                if (AgrupacionId > 0)
                {
                    CLS_Button LocalBAL = new CLS_Button();
                    CLS_ButtonInfo FilterInfo = new CLS_ButtonInfo();
                    FilterInfo.ProgramName = _ProgramName;
                    FilterInfo.ProgramSectionName = "Reportes";
                    FilterInfo.IdConfiguracion = AgrupacionId;
                    ReportesGridControl.DataSource = LocalBAL.FindBy(FilterInfo);
                    ReportesGridControl.RefreshDataSource();
                }
                else
                {
                    MessageBox.Show("Debe especificar el id de la agrupación.");
                }
            }
            catch (Exception error)
            {
                MessageBox.Show(string.Format("LoadData: {0}", error.Message));
            }
        }

        /// <summary>
        /// Binds the report lookup used by the grid column and by the add and edit dialogs. A null
        /// table leaves the lookup unchanged.
        /// </summary>
        private void LoadReportTable()
        {
            try
            {
                CLS_ReportBAL LocalBAL = new CLS_ReportBAL();
                DataTable dt = LocalBAL.GetSimpleHelpTable();
                if ((!object.ReferenceEquals(dt, null)))
                {
                    // Assumes column 1 holds the name to display and column 0 the id matched
                    // against OptionTypeId. A table with fewer than two columns throws an index
                    // exception, which the catch reports.
                    ReportNameRepositoryItemLookUpEdit.DisplayMember = dt.Columns[1].ColumnName;
                    ReportNameRepositoryItemLookUpEdit.ValueMember = dt.Columns[0].ColumnName;
                    ReportNameRepositoryItemLookUpEdit.DataSource = dt;
                }
            }
            catch (Exception ErrorInfo)
            {
                MessageBox.Show(string.Format("LoadReportTable: {0}", ErrorInfo.Message));
            }
        }
        #endregion
    }
}
