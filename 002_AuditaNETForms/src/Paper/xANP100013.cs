/*
 * Collects report filters (a date range, lists of SAP registration numbers and UUIDs, a report
 * type and the company RFC) and passes them to a report that runs on a background thread. On load
 * it reads the company info, closing the form when there is none, seeds both dates with today and
 * binds two in-memory DataTables to the grids: dt for numbers and dt2 for UUIDs. Entries arrive as
 * comma-separated text through the add buttons or as clipboard lines pasted with Ctrl+V, and each
 * "Activar" check box enables or disables the other controls in its group. Generating joins the
 * grid values into quoted comma lists, maps each radio choice to "F" or "P", disables the generate
 * button and starts a thread running GenerarRPT, which sends its UI updates back through Invoke.
 */
using System;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using System.Windows.Forms;
using DevExpress.XtraBars.Ribbon;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using System.IO.Compression;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper;
using static LORVAVEX.EVRERA.GLOBAL;
using System.Data;
using System.Threading;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms.eBook;
using System.Collections;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using System.Xml.Serialization;




namespace AuditaNET.Forms.Paper
{
    public partial class xANP100013 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        CLS_Paper_BAL PaperBAL = new CLS_Paper_BAL();
        /// <summary>
        /// Backs NumReggridControl. Its columns are added in Load, and the duplicate checks in the
        /// add and paste handlers filter it by the NumRegSAP column, so Load must run before any
        /// entry is added.
        /// </summary>
        DataTable dt = new DataTable();
        /// <summary>
        /// Backs UUIDsgridControl the same way, with duplicates checked on the UUID column.
        /// </summary>
        DataTable dt2 = new DataTable();
        DataTable TablaTempora1;
        /// <summary>
        /// Delegate and thread of the most recent report run. Each generate click replaces both,
        /// and the cancel button inspects hilo1.
        /// </summary>
        ThreadStart ReportePaper;
        Thread hilo1;
        public xANP100013()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Sets each filter's enabled state by calling the enable routine directly as well as
        /// setting the check box, so the state is right whether or not CheckedChanged fires for an
        /// unchanged value.
        /// </summary>
        private void xANP100013_Load(object sender, EventArgs e)
        {
            CLS_CompaniaBAL lObjLayerCompania = new CLS_CompaniaBAL();
            CLS_CompaniaInfo lObjInfoCompania = lObjLayerCompania.GetCompaniaInfo();

            ActivarUUIDcheckEdit.Checked = false;
            ActivarFiltroUUIDs(false);
            ActivarNumRefcheckEdit.Checked = false;
            ActivarFiltrosNumReg(false);
            ActivarFiltrosFechas(true);
            ActivarFechascheckEdit.Checked = true;
            // Without company info the form closes, and the return also skips binding the
            // DataTables, so nothing else in Load runs.
            if (lObjInfoCompania!=null)
            {
                RFCTextEdit.Text = lObjInfoCompania.Rfc;
            } 
            else
            {
                MessageBox.Show("RFC de la compania no Configurada", "Configuracion Empresa", MessageBoxButtons.OK);
                this.Close();
                return;
            }
            this.FormNameBarStaticItem.Caption = this.Name;
            this.FHAFINDateEdit.EditValue = DateTime.Now;
            this.FHAINIDateEdit.EditValue = DateTime.Now;
            TipoComboBoxEdit.SelectedIndex = 0;

            // These column names match the FieldName of the grid columns, which is how the grid
            // binds to them. Eliminar is typed Boolean so the remove handlers can convert its text
            // back to a bool.
            dt.Columns.Add("NumRegSAP");
            dt.Columns.Add("Eliminar", typeof(Boolean));
            this.NumReggridControl.DataSource = dt;

            dt2.Columns.Add("UUID");
            dt2.Columns.Add("Eliminar", typeof(Boolean));
            this.UUIDsgridControl.DataSource = dt2;
        }     

        /// <summary>
        /// Splits the text on commas and drops empty pieces. Each piece of at most 10 characters
        /// that dt does not already hold is added through the grid's new-item row. Pieces are not
        /// trimmed, so " B2" and "B2" count as different entries.
        /// </summary>
        private void AgregarNumRefsimpleButton_Click(object sender, EventArgs e)
        {
            if (this.NUMREFTextEdit.Text != "")
            {
                string NumRef = this.NUMREFTextEdit.Text;
                Boolean ckEliminar = false;

                // For "A1,,B2,A1" the pieces are A1, B2 and A1. The first two are added, and the
                // second A1 is rejected because UpdateCurrentRow has already committed the first
                // one to dt.
                string[] NumReF = NumRef.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries);

                foreach (string row in NumReF)
                {
                    if (row.Length <= 10)
                    {
                        if (row != "")
                        {
                            // Doubling apostrophes keeps the filter literal well formed: O'K
                            // becomes 'O''K'.
                            if (this.dt.Select("NumRegSAP='" + row.Replace("'", "''") + "'").Length == 0)
                            {
                                // AddNewRow focuses a new item row, which sits at the top here.
                                // The cell values are written only when the handle computed from
                                // DataRowCount is that new-item row, and UpdateCurrentRow then
                                // commits the focused row into dt.
                                this.NumRefgridView.AddNewRow();
                                int rowHandle = this.NumRefgridView.GetRowHandle(this.NumRefgridView.DataRowCount);
                                if (this.NumRefgridView.IsNewItemRow(rowHandle))
                                {
                                    this.NumRefgridView.SetRowCellValue(rowHandle, this.NumRefgridView.Columns[0], row);
                                    this.NumRefgridView.SetRowCellValue(rowHandle, this.NumRefgridView.Columns[1], ckEliminar);
                                }
                                this.NumRefgridView.UpdateCurrentRow();
                            }

                        }
                    }

                }

            }
            // The box is cleared whether or not anything was added, so pieces that are too long or
            // duplicated are discarded without notice.
            this.NUMREFTextEdit.Text = string.Empty;
        }

        /// <summary>
        /// Same flow as the number list, but pieces may be up to 50 characters and duplicates are
        /// checked against dt2.
        /// </summary>
        private void AgregarUUIDsimpleButton_Click(object sender, EventArgs e)
        {
            if (this.UUIDTextEdit.Text != "")
            {
                string UUIDs = this.UUIDTextEdit.Text;
                Boolean ckEliminar = false;

                string[] UUID = UUIDs.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries);

                foreach (string row in UUID)
                {
                    if (row.Length <= 50)
                    {
                        if (row != "")
                        {
                            // Apostrophes are doubled for the same reason as in the number filter.
                            if (this.dt2.Select("UUID='" + row.Replace("'", "''") + "'").Length == 0)
                            {
                                this.UUIDsgridView.AddNewRow();
                                int rowHandle = this.UUIDsgridView.GetRowHandle(this.UUIDsgridView.DataRowCount);
                                if (this.UUIDsgridView.IsNewItemRow(rowHandle))
                                {
                                    this.UUIDsgridView.SetRowCellValue(rowHandle, this.UUIDsgridView.Columns[0], row);
                                    this.UUIDsgridView.SetRowCellValue(rowHandle, this.UUIDsgridView.Columns[1], ckEliminar);
                                }
                                this.UUIDsgridView.UpdateCurrentRow();
                            }

                        }
                    }

                }

            }
            // Cleared in every case, including when every piece was rejected.
            this.UUIDTextEdit.Text = string.Empty;
        }

        /// <summary>
        /// Deletes every row whose Eliminar box is ticked, after confirmation. The loop runs from
        /// last to first so that deleting a row does not shift the rows still waiting to be
        /// checked.
        /// </summary>
        private void  RemoverUUIDsimpleButton_Click(object sender, EventArgs e)
        {
            if (this.UUIDsgridView.RowCount > 0)
            {

                if(MessageBox.Show("Desea Eliminar las UUIDs Seleccionadas", "Eliminar", MessageBoxButtons.OKCancel) == DialogResult.OK)
                {
                    var gridView = this.UUIDsgridView;

                    

                    // With rows 0 to 3 and rows 1 and 2 ticked: i=3 is kept, i=2 is deleted, i=1
                    // is deleted and 0 is kept, and each index still points at its original row
                    // when it is visited.
                    for (int i = this.UUIDsgridView.RowCount-1; i >= 0 ; i--)
                    {
                        
                        // The cell value is turned into text and parsed, so "True" and "False"
                        // from the Boolean column map back to bool.
                        if (Convert.ToBoolean((gridView.GetRowCellValue(i, this.UUIDsgridView.Columns["Eliminar"])).ToString()))
                        {
                            this.UUIDsgridView.DeleteRow(i);
                        }
                    }
                }
                
            }
            else
            {
                MessageBox.Show("No hay Registros", "Eliminar", MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Same back-to-front deletion of ticked rows, applied to the registration-number grid.
        /// </summary>
        private void REmoverNumRefsimpleButton_Click(object sender, EventArgs e)
        {
            if (this.NumRefgridView.RowCount > 0)
            {

                if (MessageBox.Show("Desea Eliminar los Numeros de Referencia SAP Seleccionadas", "Eliminar", MessageBoxButtons.OKCancel) == DialogResult.OK)
                {
                    var gridView = this.NumRefgridView;
                    for (int i = this.NumRefgridView.RowCount-1; i >=0 ; i--)
                    {

                        if (Convert.ToBoolean((gridView.GetRowCellValue(i, this.NumRefgridView.Columns["Eliminar"])).ToString()))
                        {
                            this.NumRefgridView.DeleteRow(i);
                        }
                    }
                }

            }
            else
            {
                MessageBox.Show("No hay Registros", "Eliminar", MessageBoxButtons.OK);
            }
        }

        private void repositoryItemCheckEdit2_CheckedChanged(object sender, EventArgs e)
        {

        }

        private void repositoryItemCheckEdit3_CheckedChanged(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Handles Ctrl+V on the UUID grid. Clipboard text is split on CR and LF, dropping empty
        /// entries, so a CRLF pair does not create blank rows: "A\r\nB\r\n" yields A and B. Each
        /// whole line is one entry, so commas in a line are not split here as they are by the add
        /// button.
        /// </summary>
        private void UUIDsgridControl_ProcessGridKey(object sender, KeyEventArgs e)
        {
            try
            {
                if (e.KeyCode == Keys.V && e.Control)
                {
                    IDataObject data = Clipboard.GetDataObject();
                    if (data.GetDataPresent(DataFormats.Text))
                    {
                        string[] RowClip = ((string)data.GetData(DataFormats.Text)).Split(new[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries);
                        Boolean ckEliminar2 = false;

                        foreach (string row in RowClip)
                        {
                            // Lines longer than 50 characters are skipped. Lines already in dt2
                            // are skipped by the filter below.
                            if (row.Length <= 50)
                            {
                                if (row != "")
                                {
                                    if (this.dt2.Select("UUID='" + row.Replace("'", "''") + "'").Length == 0)
                                    {
                                        this.UUIDsgridView.AddNewRow();
                                        int rowHandle = this.UUIDsgridView.GetRowHandle(this.UUIDsgridView.DataRowCount);
                                        if (this.UUIDsgridView.IsNewItemRow(rowHandle))
                                        {
                                            this.UUIDsgridView.SetRowCellValue(rowHandle, this.UUIDsgridView.Columns[0], row);
                                            this.UUIDsgridView.SetRowCellValue(rowHandle, this.UUIDsgridView.Columns[1], ckEliminar2);
                                        }
                                        this.UUIDsgridView.UpdateCurrentRow();
                                    }

                                }
                            }

                        }
                        // The key is marked handled only when text was present, so the grid's own
                        // handling of the keystroke does not also run. With non-text clipboard
                        // data the key passes through to the grid.
                        e.SuppressKeyPress = true;
                        e.Handled = true;

                    }
                }

            }
            catch
            {
                // Any exception while reading or adding shows this message. Rows added before the
                // exception stay in the grid.
                MessageBox.Show("Formato no compatible", "Error", MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Ctrl+V for the number grid. It works like the UUID paste but accepts lines of up to 10
        /// characters and checks duplicates against dt.
        /// </summary>
        private void NumRefsgridControl_ProcessGridKey(object sender, KeyEventArgs e)
        {
            try
            {
                if (e.KeyCode == Keys.V && e.Control)
                {
                    IDataObject data = Clipboard.GetDataObject();
                    if (data.GetDataPresent(DataFormats.Text))
                    {
                        string[] RowClip = ((string)data.GetData(DataFormats.Text)).Split(new[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries);
                        Boolean ckEliminar2 = false;

                        foreach (string row in RowClip)
                        {
                            if (row.Length <= 10)
                            {
                                if (row != "")
                                {
                                    if (this.dt.Select("NumRegSAP='" + row.Replace("'", "''") + "'").Length == 0)
                                    {
                                        this.NumRefgridView.AddNewRow();
                                        int rowHandle = this.NumRefgridView.GetRowHandle(this.NumRefgridView.DataRowCount);
                                        if (this.NumRefgridView.IsNewItemRow(rowHandle))
                                        {
                                            this.NumRefgridView.SetRowCellValue(rowHandle, this.NumRefgridView.Columns[0], row);
                                            this.NumRefgridView.SetRowCellValue(rowHandle, this.NumRefgridView.Columns[1], ckEliminar2);
                                        }
                                        this.NumRefgridView.UpdateCurrentRow();
                                    }

                                }
                            }

                        }
                        e.SuppressKeyPress = true;
                        e.Handled = true;
                    }
                }
            }
            catch
            {
                MessageBox.Show("Formato no compatible", "Error", MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Each Activar handler passes its box's state to the matching enable routine. That routine
        /// leaves the box itself enabled so the filter can be turned back on.
        /// </summary>
        private void ActivarNumRefcheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            if (this.ActivarNumRefcheckEdit.Checked == true)
            {
                ActivarFiltrosNumReg(true);
            }
            else
            {
                ActivarFiltrosNumReg(false);
            }
        }

        private void ActivarUUIDcheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            if (this.ActivarUUIDcheckEdit.Checked == true)
            {
                ActivarFiltroUUIDs(true);
            }
            else
            {
                ActivarFiltroUUIDs(false);
            }
        }

        private void ActivarFechascheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            if (this.ActivarFechascheckEdit.Checked == true)
            {
                ActivarFiltrosFechas(true);
            }
            else
            {
                ActivarFiltrosFechas(false);
            }
        }

        /// <summary>
        /// After confirmation a report thread still running is aborted and the form is closed.
        /// </summary>
        private void CancelarReportebarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {

            if (MessageBox.Show("Desea Cancelar la generacion del Reporte", "Cancelar", MessageBoxButtons.OKCancel) == DialogResult.OK)
            {
                try
                {
                    // The null check covers a cancel before any report has been started, and
                    // IsAlive skips a run that has already finished.
                    if (hilo1 != null && hilo1.IsAlive) hilo1.Abort();
                    this.Close();
                }
                catch (ThreadAbortException)
                {

                    MessageBox.Show("Error de Cancelacion", "Cancelar", MessageBoxButtons.OK);
                }
                
            }
           
        }

        /// <summary>
        /// Builds every filter value on the UI thread and captures them in locals before starting
        /// the worker. The worker therefore reads no filter controls, and touches the form only
        /// through Invoke.
        /// </summary>
        private void GenerarReportebarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                string FechaInicio;
                string FechaFin;
                string UUIDs;
                string NumRefs;
                string TIPOUUID;
                string TIPONUMREF;

                FechaInicio = string.Empty;
                FechaFin = string.Empty;
                UUIDs = string.Empty;
                NumRefs = string.Empty;

                if (this.ActivarNumRefcheckEdit.Checked == true)
                {
                    if (this.NUMREFTextEdit.Text != "")
                    {
                        // Text still typed in the box is first added to the grid, with the usual
                        // length and duplicate rules, so it is included in the list.
                        this.AgregarNumRefsimpleButton.PerformClick();
                        this.NUMREFTextEdit.Text = string.Empty;
                    }

                    if (this.NumRefgridView.RowCount > 0)
                    {
                        for (int i = 0; i < this.NumRefgridView.RowCount; i++)
                        {
                            if (NumRefs == "")
                            {
                                NumRefs = (this.NumRefgridView.GetRowCellValue(i, this.NumRefgridView.Columns["NumRegSAP"])).ToString()??"";
                            }
                            else
                            {
                                NumRefs = NumRefs + "," + (this.NumRefgridView.GetRowCellValue(i, this.NumRefgridView.Columns["NumRegSAP"])).ToString();
                            }
                        }
                    }

                    NumRefs = "'" + NumRefs + "'";
                }

                if (this.ActivarUUIDcheckEdit.Checked ==true)
                {
                    if (this.UUIDTextEdit.Text != "")
                    {
                        this.AgregarUUIDsimpleButton.PerformClick();
                        this.UUIDTextEdit.Text = string.Empty;
                    }

                    // Unlike the number list, the UUID list is wrapped in quotes only when rows
                    // exist, so an empty UUID filter stays "".
                    if (this.UUIDsgridView.RowCount >0)
                    {
                        for (int i = 0; i < this.UUIDsgridView.RowCount; i++)
                        {
                            if (UUIDs == "")
                            {
                                UUIDs = (this.UUIDsgridView.GetRowCellValue(i, this.UUIDsgridView.Columns["UUID"])).ToString()??"";
                            }
                            else
                            {
                                UUIDs = UUIDs + "," + (this.UUIDsgridView.GetRowCellValue(i, this.UUIDsgridView.Columns["UUID"])).ToString();
                            }
                        }
                        UUIDs = "'" + UUIDs + "'";
                    }
                    
                }

                // With dates unchecked both values stay "". The custom pattern puts the year
                // first, then a two-digit month and day. The "/" in it is the current culture's
                // date separator, and an empty editor yields "".
                if (this.ActivarFechascheckEdit.Checked == true)
                {
                    FechaInicio = string.IsNullOrEmpty(this.FHAINIDateEdit.Text) ? "" : this.FHAINIDateEdit.DateTime.ToString("yyyy/MM/dd");
                    FechaFin = string.IsNullOrEmpty(this.FHAFINDateEdit.Text) ? "" : this.FHAFINDateEdit.DateTime.ToString("yyyy/MM/dd");
                }

                // Disabled before the thread starts so a second run cannot be launched while one
                // is in progress. GenerarRPT re-enables it when its run ends.
                this.GenerarReportebarButtonItem.Enabled = false;

                TIPOUUID = string.Empty;
                TIPONUMREF = string.Empty;

                // Index 0 is "Factura" and maps to "F". Any other index, including -1 when nothing
                // is selected, maps to "P". The number list's radio group below follows the same
                // rule.
                if (this.TipoUUIDradioGroup.SelectedIndex ==0)
                {
                    TIPOUUID = "F";
                }
                else
                {
                    TIPOUUID = "P";
                }

                if (this.TipoNumRefradioGroup.SelectedIndex == 0)
                {
                    TIPONUMREF ="F";
                }
                else
                {
                    TIPONUMREF ="P";
                }

                try
                {
                    string RFCReporte = this.RFCTextEdit.Text;
                    string TipoReporte = this.TipoComboBoxEdit.Text == "ZR Reports" ? "ZR" : this.TipoComboBoxEdit.Text;
                    string UsuarioReporte = this.UserNameBarStaticItem.Caption;
                    // The delegate captures the locals, and none of them change after this point,
                    // so the worker sees the values built above.
                    ReportePaper = delegate () {
                        GenerarRPT(FechaInicio, FechaFin, RFCReporte, UUIDs, NumRefs, TipoReporte, UsuarioReporte, TIPOUUID, TIPONUMREF);
                    };

                    // A new thread is created on each click, and hilo1 is replaced so the cancel
                    // button sees only the latest run.
                    hilo1 = new Thread(ReportePaper);

                    hilo1.Start();
                }
                catch (ThreadAbortException )
                {
                    
                }

                
            }
            catch (ThreadAbortException )
            {
                
            }
        }

        /// <summary>
        /// Empties the whole list after confirmation, deleting from the last row to the first.
        /// </summary>
        private void simpleButtonVaciarNumReg_Click(object sender, EventArgs e)
        {
            if (this.NumRefgridView.RowCount > 0)
            {

                if (MessageBox.Show("Desea Vaciar la lista Numeros de  Registro SAP", "Vaciar", MessageBoxButtons.OKCancel) == DialogResult.OK)
                {
                    for (int i = this.NumRefgridView.RowCount - 1; i >= 0; i--)
                    {

                        this.NumRefgridView.DeleteRow(i);
                    }
                }

            }
            else
            {
                MessageBox.Show("No hay Registros", "Vaciar", MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Same bulk deletion for the UUID list.
        /// </summary>
        private void VaciarUUIDsimpleButton_Click(object sender, EventArgs e)
        {
            if (this.UUIDsgridView.RowCount > 0)
            {

                if (MessageBox.Show("Desea Vaciar la lista UUIDs", "Vaciar", MessageBoxButtons.OKCancel) == DialogResult.OK)
                {
                    for (int i = this.UUIDsgridView.RowCount - 1; i >= 0; i--)
                    {

                        this.UUIDsgridView.DeleteRow(i);
                    }
                }

            }
            else
            {
                MessageBox.Show("No hay Registros", "Vaciar", MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Runs on the worker thread started by the generate button. Captions and the button's
        /// state change only through Invoke, because the controls belong to the UI thread.
        /// </summary>
        private void GenerarRPT(string FechaInicial, string FechaFinal, string RFC, string UUID, string NumRef,string Tipo, string UsuarioActivo,string TipoUUID, string TIPONUMREF)
        {
            try
            {
                this.Invoke((MethodInvoker)delegate { this.ProgramMessageBarStaticItem.Caption = "Generando reporte espere por favor....."; });

                CLS_GeneralConfig_BAL lobjGeneralConfigBAL = new CLS_GeneralConfig_BAL();
                CLS_GeneralConfig_Info lobjGeneralConfigInfo = new CLS_GeneralConfig_Info();
                lobjGeneralConfigInfo = lobjGeneralConfigBAL.GetGeneralConfigInfo();

                string filaBigint = string.Empty;
                // Only this exact setting text chooses the invoicing-date column. Any other value,
                // including an empty one, falls back to FechaTimbradoSAT.
                if (lobjGeneralConfigInfo.TipoFecha == "Fecha de Facturación")
                {
                    filaBigint = "FechaFacturacionSAT";

                }
                else
                {
                    filaBigint = "FechaTimbradoSAT";
                }

                // The report receives these values by position, so their order (dates, date
                // column, RFC, UUIDs, numbers, type, user, UUID kind, number kind) must not
                // change.
                ArrayList rptParamenters = new ArrayList();
                rptParamenters.Add(FechaInicial);
                rptParamenters.Add(FechaFinal);
                rptParamenters.Add(filaBigint);
                rptParamenters.Add(RFC);
                rptParamenters.Add(UUID);
                rptParamenters.Add(NumRef);
                rptParamenters.Add(Tipo);
                rptParamenters.Add(UsuarioActivo);
                rptParamenters.Add(TipoUUID);
                rptParamenters.Add(TIPONUMREF);


                CLS_ReportBAL lObjReporteBAL = new CLS_ReportBAL();
                // The report is looked up by name, and it runs only when the lookup returns a
                // report with a positive Id.
                CLS_ReportInfo lObjReporte = lObjReporteBAL.GetReport("ReportePaper");

                if (lObjReporte != null && lObjReporte.Id > 0)
                {
                    try
                    {
                        CLS_Report LObjVisor = new CLS_Report();
                        // The viewer connects with the system connection string from the global
                        // CONFIG.
                        LObjVisor.connectionString = CONFIG.SystemConnectionString;
                        LObjVisor.PerformReport(lObjReporte.Id, rptParamenters, 0);
                        // The button is re-enabled after PerformReport returns.
                        this.Invoke((MethodInvoker)delegate { this.GenerarReportebarButtonItem.Enabled = true; });

                        this.Invoke((MethodInvoker)delegate { this.ProgramMessageBarStaticItem.Caption = "Generación de Reporte Finalizada"; });

                    }
                    catch (ThreadAbortException )
                    {

                        
                    }
                }
                else
                {
                    // When the report is missing, the button is re-enabled so the user can try
                    // again, and no report runs.
                    this.Invoke((MethodInvoker)delegate { this.GenerarReportebarButtonItem.Enabled = true; });
                    MessageBox.Show(string.Format("No ha sido posible crear el reporte.{0}No se realizará ninguna acción.", Environment.NewLine), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }


                // Reached after both branches, so the status caption is cleared once the run ends
                // either way.
                this.Invoke((MethodInvoker)delegate { this.ProgramMessageBarStaticItem.Caption = string.Empty; });

            }
            catch (Exception ee)
            {
                // On any other exception the button is re-enabled and the message and stack trace
                // are shown. The status caption is not cleared on this path.
                this.Invoke((MethodInvoker)delegate { this.GenerarReportebarButtonItem.Enabled = true; });
                MessageBox.Show(ee.Message + Environment.NewLine + ee.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
        }

        /// <summary>
        /// Enables or disables every direct child of the UUID group except the Activar check box,
        /// which is found by its Name string. If that control were renamed, it would disable itself
        /// with no way to turn it back on.
        /// </summary>
        private void ActivarFiltroUUIDs(Boolean StatusFiltro)
        {
            foreach (Control ctrlfechas in this.UUIDsgroupControl.Controls)
            {
                if(ctrlfechas.Name != "ActivarUUIDcheckEdit")
                {
                    ctrlfechas.Enabled = StatusFiltro;
                }
                
            }
        }

        /// <summary>
        /// Same rule for the number group, which exempts ActivarNumRefcheckEdit by name.
        /// </summary>
        private void ActivarFiltrosNumReg(Boolean StatusFiltro)
        {
            foreach (Control ctrlfechas in this.NumREgsgroupControl.Controls)
            {
                if(ctrlfechas.Name != "ActivarNumRefcheckEdit")
                {
                    ctrlfechas.Enabled = StatusFiltro;
                }
                
            }

        }
        /// <summary>
        /// Same rule for the date group. Only its two date editors and labels change, and
        /// ActivarFechascheckEdit stays enabled.
        /// </summary>
        private void ActivarFiltrosFechas(Boolean StatusFiltros)
        {
            foreach (Control ctrlfechas in this.FechasgroupControl.Controls)
            {
                if(ctrlfechas.Name != "ActivarFechascheckEdit")
                {
                    ctrlfechas.Enabled = StatusFiltros;
                }
                
            }
        }
    }
}
