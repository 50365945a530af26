/*
 * Shows a payroll-receipt audit grid that compares each document's SAT status (ESTATUSSAT) with
 * its company-side status (ESTATUSEMPRESA) over a chosen date range. The search button calls
 * getData, which runs the stored procedure, adds flag, location and per-concept amount columns,
 * binds the DataTable and masks receiver data the user may not see. GetTotals and the radio-group
 * filter then work on that bound table. The report, XML view and XML download actions all read the
 * rows ticked through TempGridCheckMarkSelection and treat the "*****" mask as a block. All
 * handlers share the bEnableEvents flag from the base form to stop re-entry while one action is
 * running.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using AuditaNET.Controls;

namespace AuditaNET.Forms
{
    public class xANR110115 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// One check-edit repository item, created in the Load handler and shared by both existence
        /// columns, so they show Si or No instead of a check box.
        /// </summary>
        DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit CheckExists;
        /// <summary>
        /// Created in the Load handler over gridView1. It stays null until then, and the report,
        /// XML view and XML download handlers read the ticked rows from it.
        /// </summary>
        LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection TempGridCheckMarkSelection = null;
        /// <summary>
        /// Loaded once in the Load handler. The XML download reads its FormatOutputName to build
        /// each file name, so that handler depends on Load having run.
        /// </summary>
        SATProcessCore.EntityObjects.CLS_GeneralConfig_Info GeneralConfigInfo;

        public xANR110115()
        {
            // The layout restore below needs the grid columns built by InitializeComponent to
            // exist first. Any failure, such as no saved layout for this form name, is swallowed
            // so the form still opens with the designer layout.
            InitializeComponent();
            try
            {
                new LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_xtraGridControl().RestoreDevexpressLayout(this.Name, null, this.gridView1);
            }
            catch { }
        }

        public int SesionId { get; set; }

        public bool m_IsCancelledVisible { get; set; }

        private void loadActualDate()
        {
            // Both date editors start at the current moment, so a search run before the user
            // changes them sends the same value as @FINI and @FFIN.
            AnioSpinEdit.EditValue = DateTime.Now;
            MonthComboBoxEdit.EditValue = DateTime.Now;

            this.bEnableEvents = true;

            this.bEnableEvents = false;
        }

        private void getData()
        {


            // Assumes the wait form is already open, as SearchSimpleButton_Click opens it before
            // calling getData.
            splashScreenManager1.SetWaitFormDescription("Obteniendo los datos de comprobantes...");
            System.Collections.Hashtable param = new System.Collections.Hashtable();
            // The start-date editor feeds @FINI and the end-date editor feeds @FFIN, despite the
            // year and month names on the controls.
            param.Add("@FINI", this.AnioSpinEdit.EditValue);
            param.Add("@FFIN", this.MonthComboBoxEdit.EditValue);

            DataTable dt = LORVAVEX.EVRERA.DataAccess.SqlHelper.GetTableFromStoredProcedure("usp_RPT_AUDITANET_AUDITORIANOMINA", param, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString, 600);
            // The flag and location columns are added only when the procedure did not return them,
            // so the grid always has a field to bind to. A column added here starts as DBNull in
            // every row.
            if (!dt.Columns.Contains(this.ExistsInAuditaNetgridColumn.FieldName))
            {
                dt.Columns.Add(this.ExistsInAuditaNetgridColumn.FieldName, typeof(bool));
            }
            if (!dt.Columns.Contains(this.ExistsInGuardatagridColumn.FieldName))
            {
                dt.Columns.Add(this.ExistsInGuardatagridColumn.FieldName, typeof(bool));
            }

            if (!dt.Columns.Contains(this.UbicaciongridColumn.FieldName))
            {
                dt.Columns.Add(this.UbicaciongridColumn.FieldName, typeof(string));
            }

            foreach (System.Data.DataRow dr in dt.Rows)
            {
                // A row counts as present on a side when that side's status text is not blank. For
                // example, ESTATUSSAT "Vigente" with ESTATUSEMPRESA null gives true and false.
                bool ExistsInAuditaNet = !string.IsNullOrWhiteSpace(Convert.ToString(dr[this.EstatusSATgridColumn.FieldName]));
                bool ExistsInGuardata = !string.IsNullOrWhiteSpace(Convert.ToString(dr[this.EstatusEmpresagridColumn.FieldName]));
                dr[this.ExistsInAuditaNetgridColumn.FieldName] = ExistsInAuditaNet;
                dr[this.ExistsInGuardatagridColumn.FieldName] = ExistsInGuardata;

                // Rows with neither status keep whatever UBICACION value they already had, and
                // that is DBNull when the column was added above.
                if (ExistsInAuditaNet && ExistsInGuardata)
                {
                    dr["UBICACION"] = " AuditaNet y Guardata";
                }
                else if (ExistsInAuditaNet)
                {
                    dr["UBICACION"] = "AuditaNet ";
                }
                else if (ExistsInGuardata)
                {
                    dr["UBICACION"] = "Guardata";
                }
            }

            // Per-concept columns from an earlier search are removed first. Without this, each new
            // search would add another copy of every withheld or transferred concept column.
            List<DevExpress.XtraGrid.Columns.GridColumn> GetToRemove = new List<DevExpress.XtraGrid.Columns.GridColumn>();
            foreach (DevExpress.XtraGrid.Columns.GridColumn gCol in this.gridView1.Columns)
            {
                if (gCol.FieldName.Contains("_RETENIDO") || gCol.FieldName.Contains("_TRASLADADO"))
                {
                    GetToRemove.Add(gCol);
                }
            }
            foreach (var item in GetToRemove)
            {
                this.gridView1.Columns.Remove(item);
            }

            // Group summaries for those concepts are removed for the same reason, since they are
            // added again below with each new column.
            List<DevExpress.XtraGrid.GridGroupSummaryItem> GetToRemoveSummary = new List<DevExpress.XtraGrid.GridGroupSummaryItem>();
            foreach (DevExpress.XtraGrid.GridGroupSummaryItem gSummaryCol in this.gridView1.GroupSummary)
            {
                if (gSummaryCol.FieldName.Contains("_RETENIDO") || gSummaryCol.FieldName.Contains("_TRASLADADO"))
                {
                    GetToRemoveSummary.Add(gSummaryCol);
                }
            }
            foreach (var item in GetToRemoveSummary)
            {
                this.gridView1.GroupSummary.Remove(item);
            }

            // Any result column whose name contains _RETENIDO or _TRASLADADO becomes its own grid
            // column. It is shown in currency format and gets both a footer sum and a group sum.
            // For example, a returned column IVA_TRASLADADO yields a visible column captioned
            // IVA_TRASLADADO.
            for (int i = 0; i < dt.Columns.Count; i++)
            {
                if (dt.Columns[i].ColumnName.Contains("_RETENIDO") || dt.Columns[i].ColumnName.Contains("_TRASLADADO"))
                {
                    //Agrega GridColumn de cada concepto de RET /TRAS
                    DevExpress.XtraGrid.Columns.GridColumn gCol = new DevExpress.XtraGrid.Columns.GridColumn();
                    gCol.FieldName = dt.Columns[i].ColumnName;
                    gCol.Caption = gCol.FieldName;
                    gCol.Visible = true;
                    gCol.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
                    gCol.DisplayFormat.FormatString = "c2";
                    gCol.Summary.Add(DevExpress.Data.SummaryItemType.Sum, gCol.FieldName, "{0:c2}");
                    this.gridView1.Columns.Add(gCol);
                    this.gridView1.GroupSummary.Add(DevExpress.Data.SummaryItemType.Sum, gCol.FieldName, gCol, "{0:c2}");

                }
            }

            // Binding happens before masking. The mask writes into the same bound DataTable, so
            // the grid shows the masked values.
            this.gridControl1.DataSource = dt;

            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL bsPermission = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL();
            // The permission object is indexed by AUDITANET_ACCESS values cast to int. Each index
            // answers whether one document origin may be viewed.
            LORVAVEX.EVRERA.Classes.CLS_PERMISOS permisos = bsPermission.GetUserPermissionsOverAuditaNet();
            if (permisos != null)
            {
                // Masking runs only when the user lacks at least one of the three view
                // permissions. Each origin is then masked on its own when its permission is
                // missing.
                if (!permisos[(int)LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.AUDITANET_ACCESS.VER_COMPROBANTES_CLIENTES] || !permisos[(int)LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.AUDITANET_ACCESS.VER_COMPROBANTES_PROVEEDORES] || !permisos[(int)LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.AUDITANET_ACCESS.VER_COMPROBANTES_NOMINA])
                {
                    foreach (DataRow dr in dt.Rows)
                    {
                        // Origin is matched exactly against the literal texts Clientes,
                        // Proveedores and Recibos de Nómina. A row with any other origin is never
                        // masked.
                        string origen = dr["ORIGEN"].ToString();
                        if ((!permisos[(int)LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.AUDITANET_ACCESS.VER_COMPROBANTES_CLIENTES]) && (origen == "Clientes"))
                        {
                            // "*****" is the sentinel that the report, XML view and XML download
                            // handlers check before opening a document.
                            dr["RFCRECEPTOR"] = "*****";
                            dr["RAZONSOCIALRECEPTOR"] = "*****";
                        }
                        if ((!permisos[(int)LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.AUDITANET_ACCESS.VER_COMPROBANTES_PROVEEDORES]) && (origen == "Proveedores"))
                        {
                            dr["RFCRECEPTOR"] = "*****";
                            dr["RAZONSOCIALRECEPTOR"] = "*****";
                        }

                        if ((!permisos[(int)LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.AUDITANET_ACCESS.VER_COMPROBANTES_NOMINA]) && (origen == "Recibos de Nómina"))
                        {
                            dr["RFCRECEPTOR"] = "*****";
                            dr["RAZONSOCIALRECEPTOR"] = "*****";
                        }
                    }
                }
            }
            // Totals are refreshed only when the user holds at least one of the three view
            // permissions. Otherwise the count labels keep their previous text.
            if (permisos != null && (permisos[(int)LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.AUDITANET_ACCESS.VER_COMPROBANTES_CLIENTES] || permisos[(int)LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.AUDITANET_ACCESS.VER_COMPROBANTES_PROVEEDORES] || permisos[(int)LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.AUDITANET_ACCESS.VER_COMPROBANTES_NOMINA]))
            {
                GetTotals();
            }
        }

        /// <summary>
        /// Encodes the layout text as UTF-8 into an in-memory stream and loads it into the given
        /// view.
        /// </summary>
        private void restoreFromStream(string resource, DevExpress.XtraGrid.Views.Grid.GridView view)
        {
            System.IO.Stream stream = new System.IO.MemoryStream(System.Text.Encoding.UTF8.GetBytes(resource));
            stream.Seek(0, System.IO.SeekOrigin.Begin);
            view.RestoreLayoutFromStream(stream);
        }

        /// <summary>
        /// Counts the rows of the bound table in five status categories, writes each count to its
        /// label, and then writes each category's share of all rows as a percentage.
        /// </summary>
        private void GetTotals()
        {
            float Total1 = 0.0f;
            float Total2 = 0.0f;
            float Total3 = 0.0f;
            float Total4 = 0.0f;
            float Total = 0.0f;
            float p1 = 0.0f;
            float p2 = 0.0f;
            float p3 = 0.0f;
            float p4 = 0.0f;
            float t = 0.0f;

            // Reads the DataTable set by getData, so GetTotals must run only after a search has
            // bound data.
            System.Data.DataTable dt = (System.Data.DataTable)this.gridControl1.DataSource;

            // A label is updated only when Compute returns a value. If it does not, the label
            // keeps the text from the previous search.
            object val = dt.Compute("count(uuid)", "EstatusSAT = EstatusEmpresa");
            if (val != null && val != System.DBNull.Value)
            {
                this.CorrectossimpleLabelItem.Text = string.Format("{0:N0}", Convert.ToInt32(val));
                Total1 = Convert.ToInt32(val);
            }

            val = dt.Compute("Count(uuid)", "EstatusSAT is not null and EstatusEmpresa is null");
            if (val != null && val != System.DBNull.Value)
            {
                this.SoloSATsimpleLabelItem.Text = string.Format("{0:N0}", Convert.ToInt32(val));
                Total2 = Convert.ToInt32(val);
            }

            val = dt.Compute("Count(uuid)", "EstatusSAT is null and EstatusEmpresa is not null");
            if (val != null && val != System.DBNull.Value)
            {
                this.SoloEmpresasimpleLabelItem.Text = string.Format("{0:N0}", Convert.ToInt32(val));
                Total3 = Convert.ToInt32(val);
            }

            // A row counts here only when both statuses exist and differ. Rows present on just one
            // side are counted in the two categories above.
            val = dt.Compute("Count(uuid)", "EstatusSAT is not null and EstatusEmpresa is not null and EstatusSAT <> EstatusEmpresa");
            if (val != null && val != System.DBNull.Value)
            {
                this.DiferenteEstatussimpleLabelItem.Text = string.Format("{0:N0}", Convert.ToInt32(val));
                Total4 = Convert.ToInt32(val);
            }

            val = dt.Compute("Count(uuid)", "");
            if (val != null && val != System.DBNull.Value)
            {
                this.TodossimpleLabelItem.Text = string.Format("{0:N0}", Convert.ToInt32(val));
                Total = Convert.ToInt32(val);
            }

            // When no rows come back, all percentages stay 0 and the labels show 0.00%. Worked
            // example: Total 200, Total1 150 and Total2 30 give p1 = 75.00% and p2 = 15.00%.
            if (Total > 0)
            {
                p2 = this.Clamp((Total2 * 100) / Total, 0F, 100F);
                p3 = this.Clamp((Total3 * 100) / Total, 0F, 100F);
                p4 = this.Clamp((Total4 * 100) / Total, 0F, 100F);
                p1 = this.Clamp((Total1 * 100) / Total, 0F, 100F);
                // The sum is clamped as well, so t never shows more than 100.00% even when
                // categories overlap or rounding adds up past 100.
                t = this.Clamp(p2 + p3 + p4 + p1, 0F, 100F);
            }

            this.PorcentajeSoloSatsimpleLabelItem.Text = string.Format("{0:N2}%", p2);
            this.PorcentajeSoloEmpresasimpleLabelItem.Text = string.Format("{0:N2}%", p3);
            this.PorcentajeDiferentesEstatussimpleLabelItem.Text = string.Format("{0:N2}%", p4);
            this.PorcentajeCorrectossimpleLabelItem.Text = string.Format("{0:N2}%", p1);
            this.PorcentajeTodossimpleLabelItem.Text = string.Format("{0:N2}%", t);
        }

        private void LoadUserPermissions()
        {

            try
            {

                LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL bsPermission = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL();

                // Fetches the same permission object that getData uses. Here it only decides
                // whether the hidden origin label gets the payroll-receipt origin.
                LORVAVEX.EVRERA.Classes.CLS_PERMISOS permisos = bsPermission.GetUserPermissionsOverAuditaNet();


                if (permisos != null)
                {

                    // Appends the quoted origin text, with a comma separator when the label
                    // already has content. The label is created hidden.
                    OrigenLabelControl.Text += this.OrigenLabelControl.Text != string.Empty ? ",'Recibos de Nómina'" : "'Recibos de Nómina'";

                }
            }
            catch (Exception exc)
            {
                MessageBox.Show(string.Format("LoadUserPermissions: {0}", exc.Message));
            }
        }

        /// <summary>
        /// Applies Max first and then Min. For example, 120 becomes 100 and -5 becomes 0.
        /// </summary>
        private float Clamp(float val, float minval, float maxval)
        {
            return Math.Min(Math.Max(val, minval), maxval);
        }

        private void xANR110012_Load(object sender, EventArgs e)
        {
            // bEnableEvents guards against re-entry. It is cleared for the whole load and set back
            // in finally, even when loading throws.
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;

                try
                {
                    this.FormNameBarStaticItem.Caption = this.Name;

                    this.SetProgramMessage("Cargando información");

                    //Obtenemos la configuración general
                    SATProcessCore.BusinessLayer.CLS_GeneralConfig_BAL bsGeneralConfig = new SATProcessCore.BusinessLayer.CLS_GeneralConfig_BAL();
                    this.GeneralConfigInfo = bsGeneralConfig.GetGeneralConfigInfo();



                    // Runs while bEnableEvents is false, so edit-value handlers tied to the flag
                    // ignore these programmatic changes.
                    this.loadActualDate();

                    // Must be created before any ribbon action runs, because the report, XML view
                    // and XML download handlers read ticked rows from it.
                    TempGridCheckMarkSelection = new LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection(this.gridView1);

                    LoadUserPermissions();
                    CheckExists = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
                    CheckExists.DisplayValueChecked = "Si";
                    CheckExists.DisplayValueUnchecked = "No";
                    CheckExists.DisplayValueGrayed = "Sin definir";
                    this.ExistsInGuardatagridColumn.ColumnEdit = CheckExists;
                    this.ExistsInAuditaNetgridColumn.ColumnEdit = CheckExists;


                }
                catch (Exception exc)
                {
                    MessageBox.Show(exc.Message + Environment.NewLine + exc.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    this.bEnableEvents = true;
                    this.SetProgramMessage("");
                }
            }
        }

        /// <summary>
        /// Runs a search. It resets the summary filter, shows the wait form, loads and binds data
        /// through getData, and expands all groups.
        /// </summary>
        private void SearchSimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;


                Cursor = Cursors.WaitCursor;

                try
                {

                    ResumenradioGroup.SelectedIndex = 4;
                    //Abrimos la espera
                    if (!this.splashScreenManager1.IsSplashFormVisible)
                    {
                        this.splashScreenManager1.ShowWaitForm();
                    }
                    splashScreenManager1.SetWaitFormCaption("Por favor espere...");
                    splashScreenManager1.SetWaitFormDescription("Recuperando información de los comprobantes.");
                    // Pumps pending messages so the wait form and its text can paint before
                    // getData blocks the UI thread.
                    System.Windows.Forms.Application.DoEvents();

                    getData();


                    // The view groups by one column, so groups are expanded to show every row
                    // after binding.
                    this.gridView1.ExpandAllGroups();
                }
                catch (Exception exc)
                {
                    MessageBox.Show(exc.Message + Environment.NewLine + exc.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    //Cerramos la ventana
                    if (this.splashScreenManager1.IsSplashFormVisible)
                    {
                        // The wait form is closed in finally, so it never stays open after a
                        // failed query.
                        this.splashScreenManager1.CloseWaitForm();
                    }

                    bEnableEvents = true;

                    Cursor = Cursors.Default;
                }
            }
        }

        private void SearchbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Toggles the grid's find panel on each click.
            if (this.gridView1.IsFindPanelVisible)
            {
                this.gridView1.HideFindPanel();
            }
            else
            {
                this.gridView1.ShowFindPanel();
            }
        }

        private void PrintPreviewbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            this.gridView1.ShowPrintPreview();
        }

        private void ExcelbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Exports the grid contents and opens the produced Excel file.
            LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(this.gridControl1);
        }

        /// <summary>
        /// Builds a printable report for the ticked rows. All of them must be unmasked and share
        /// one origin. The first ticked row chooses the data source and report, and every ticked ID
        /// is passed as one parameter.
        /// </summary>
        private void RPTbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;

                try
                {


                    // If nothing is ticked, the handler does nothing but still clears the
                    // selection in finally.
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        string origen = null;

                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            DataRowView row = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i);

                            // Every ticked row is checked before any work starts. A single masked
                            // row stops the whole report, and the return still runs the outer
                            // finally, which clears the selection and re-enables events.
                            if (row["RFCRECEPTOR"].ToString() == "*****")
                            {
                                MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                return;
                            }
                            if (string.IsNullOrEmpty(origen))
                            {
                                origen = row["ORIGEN"].ToString();
                            }
                            else if (string.Compare(origen, row["ORIGEN"].ToString(), true) != 0)
                            {
                                MessageBox.Show("Unicamente debe seleccionar comprobantes del mismo origen.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                return;
                            }
                        }

                        LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL Reports = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();




                        LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo Report = null;

                        LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo gMaestraInfo = null;
                        DataRowView row_ = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0);
                        // A non-blank SAT status sends the lookup through the SAT-side business
                        // class, used through its base type. Otherwise the company-side class is
                        // used. The same rule appears in the XML view and download handlers.
                        if (!string.IsNullOrEmpty(row_["ESTATUSSAT"].ToString()))
                        {


                            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL bsgMaestra = (LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL)new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL();
                            gMaestraInfo = bsgMaestra.GetEntityObjects(Convert.ToInt32(row_["IDGMAESTRA"]));
                            // The report name depends on the stored origin and the chosen side:
                            // GetRecibosSAT or GetComprobantesSAT on the SAT side, and GetRecibos
                            // or GetComprobantes on the company side.
                            if (string.Equals(gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                            {
                                Report = Reports.GetReport("GetRecibosSAT");
                            }
                            else
                            {
                                Report = Reports.GetReport("GetComprobantesSAT");
                            }
                        }
                        else
                        {
                            gMaestraInfo = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL().GetEntityObjects(Convert.ToInt32(row_["IDGMAESTRA"]));
                            if (string.Equals(gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                            {
                                Report = Reports.GetReport("GetRecibos");
                            }
                            else
                            {
                                Report = Reports.GetReport("GetComprobantes");
                            }
                        }

                        //Obtenemos el reporte
                        if (Report == null) throw new Exception("No se ha encontrado el reporte.");


                        //Configuramos los parametros
                        System.Collections.ArrayList TempReportParameter = new System.Collections.ArrayList();
                        string IdsGmaestra = string.Empty;
                        // Joins every ticked IDGMAESTRA with commas. For example, IDs 10, 12 and
                        // 15 give "10,12,15", passed as the report's single parameter.
                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            DataRowView row = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i);
                            IdsGmaestra = string.IsNullOrEmpty(IdsGmaestra) ? row["IDGMAESTRA"].ToString() : string.Format("{0},{1}", IdsGmaestra, row["IDGMAESTRA"].ToString());
                        }
                        TempReportParameter.Add(IdsGmaestra);
                        LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_QRCodeBAL bsQRCodes = new LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_QRCodeBAL();
                        LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo gComprobanteInfo = new LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo();
                        gComprobanteInfo = ((LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gComprobanteBAL)new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gComproanteSAT_BAL()).GetEntityObject(gMaestraInfo.ID);
                        // The QR code is built from the first row's document only, before the
                        // report runs. It is deleted once PerformReport ends, even when it throws.
                        if (gComprobanteInfo != null)
                        {
                            bsQRCodes.BuildAndInsertQRCode(99, gMaestraInfo.ID, gMaestraInfo.Total, gMaestraInfo.TipoDeCambio, gMaestraInfo.VersionCFDI, gComprobanteInfo.SelloCFD, gMaestraInfo.RFCEmisor, gMaestraInfo.RFCReceptor, gMaestraInfo.uuid, 2);
                        }

                        LORVAVEX.MINETRA.WinForms.eBOOK.CLS_Report rEport = new LORVAVEX.MINETRA.WinForms.eBOOK.CLS_Report();
                        rEport.connectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                        try
                        {
                            // The report receives the looked-up report Id, the ID list and 0 as
                            // its third argument.
                            rEport.PerformReport(Report.Id, TempReportParameter, 0);
                        }
                        finally
                        {
                            // Removes the QR entry stored under the same 99 and ID pair as the
                            // insertion. It runs even when the report fails, but it also runs when
                            // no QR was inserted because gComprobanteInfo was null.
                            bsQRCodes.DeleteQRCode(99, gMaestraInfo.ID);
                        }

                    }


                }
                catch (Exception exc)
                {
                    MessageBox.Show(exc.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    // Ticks are cleared after every attempt, successful or not, so the next action
                    // starts from an empty selection.
                    this.TempGridCheckMarkSelection.ClearSelection();
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Opens the XML viewer for the first ticked row only. Other ticked rows are ignored.
        /// </summary>
        private void VewXmlbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {

            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;

                try
                {
                    if (TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo gMaestraInfo = null;
                        DataRowView row_ = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0);
                        // A masked row shows a message instead of opening the viewer.
                        if (row_["RFCRECEPTOR"].ToString() != "*****")
                        {
                            if (!string.IsNullOrEmpty(row_["ESTATUSSAT"].ToString()))
                            {


                                LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL bsgMaestra = (LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL)new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL();
                                gMaestraInfo = bsgMaestra.GetEntityObjects(Convert.ToInt32(row_["IDGMAESTRA"]));

                            }
                            else
                            {
                                gMaestraInfo = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL().GetEntityObjects(Convert.ToInt32(row_["IDGMAESTRA"]));

                            }
                            // The viewer opens modally and is disposed by the using block once it
                            // closes. A null lookup result silently opens nothing.
                            if (gMaestraInfo != null)
                            {
                                using (xANV100010 eFrmXmlView = new xANV100010())
                                {
                                    eFrmXmlView.gMaestraInfo = gMaestraInfo;
                                    eFrmXmlView.ShowDialog();
                                }
                            }
                        }
                        else
                        {
                            MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);

                        }
                    }



                }
                catch (Exception exc)
                {
                    MessageBox.Show(exc.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    this.TempGridCheckMarkSelection.ClearSelection();
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }

        }

        /// <summary>
        /// Colors data rows by status comparison. Sky blue means only the company status exists,
        /// spring green means only the SAT status exists, and silver means both exist but differ.
        /// Matching rows keep the default color. The legend panels in InitializeComponent use the
        /// same colors.
        /// </summary>
        private void gridView1_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e)
        {
            try
            {
                // Negative handles are group rows, which are not colored.
                if (e.RowHandle >= 0)
                {

                    if (string.IsNullOrEmpty(this.gridView1.GetRowCellValue(e.RowHandle, this.EstatusSATgridColumn).ToString().Trim()))//Solo los tiene la empresa
                    {
                        e.Appearance.BackColor = Color.LightSkyBlue;
                    }
                    else if (string.IsNullOrEmpty(this.gridView1.GetRowCellValue(e.RowHandle, this.EstatusEmpresagridColumn).ToString().Trim()))//Solo los tiene el SAT
                    {
                        e.Appearance.BackColor = Color.SpringGreen;
                    }
                    else if (string.Compare(this.gridView1.GetRowCellValue(e.RowHandle, this.EstatusEmpresagridColumn).ToString(), this.gridView1.GetRowCellValue(e.RowHandle, this.EstatusSATgridColumn).ToString(), true) != 0)//los tienen ambos pero diferentes estatus
                    {
                        e.Appearance.BackColor = Color.Silver;
                    }

                }
            }
            catch { }
        }

        /// <summary>
        /// Saves the XML of every ticked, unmasked row to a chosen folder, one file per document,
        /// and logs each download.
        /// </summary>
        private void XMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;

                try
                {
                    if (TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        FolderBrowserDialog folderBrowserDialog1 = new FolderBrowserDialog();
                        folderBrowserDialog1.ShowDialog();


                        // An empty path, for example after the dialog is cancelled, skips all
                        // writing. The completion message below still appears whenever rows were
                        // ticked.
                        if (!string.IsNullOrEmpty(folderBrowserDialog1.SelectedPath))
                        {


                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo gMaestraInfo = null;
                                DataRowView row_ = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i);
                                // Masked rows are skipped without a message, unlike in the report
                                // and XML view handlers.
                                if (row_["RFCRECEPTOR"].ToString() != "*****")
                                {
                                    string NombreArchivo = string.Empty;
                                    if (!string.IsNullOrEmpty(row_["ESTATUSSAT"].ToString()))
                                    {
                                        LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL bsgMaestra = (LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL)new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL();
                                        gMaestraInfo = bsgMaestra.GetEntityObjects(Convert.ToInt32(row_["IDGMAESTRA"]));
                                        // The file name comes from the business class and the
                                        // general configuration's name format, so
                                        // GeneralConfigInfo must have been loaded by the Load
                                        // handler.
                                        NombreArchivo = bsgMaestra.GetMaestraOutputFileName(gMaestraInfo, this.GeneralConfigInfo.FormatOutputName);
                                    }
                                    else
                                    {
                                        LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL bsgMaestra = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
                                        gMaestraInfo = bsgMaestra.GetEntityObjects(Convert.ToInt32(row_["IDGMAESTRA"]));
                                        NombreArchivo = bsgMaestra.GetMaestraOutputFileName(gMaestraInfo, this.GeneralConfigInfo.FormatOutputName);
                                    }

                                    if (gMaestraInfo != null)
                                    {
                                        string XML = gMaestraInfo.XML.Trim();
                                        // Removes whitespace between tags. For example, "<a>\n
                                        // <b>" becomes "<a><b>", and text inside elements is
                                        // unchanged.
                                        XML = System.Text.RegularExpressions.Regex.Replace(XML, ">\\s+<", "><");
                                        // A file with the same name in the folder is overwritten.
                                        System.IO.StreamWriter file = new System.IO.StreamWriter(System.IO.Path.Combine(folderBrowserDialog1.SelectedPath, string.Format("{0}.xml", NombreArchivo)));
                                        file.Write(XML);
                                        file.Close();
                                        // Each successful write adds a log entry named
                                        // Serie-Folio.xml with the document's origin.
                                        LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", string.Format("{0}-{1}.xml", gMaestraInfo.Serie, gMaestraInfo.Folio), "", 0, "Descarga OK", gMaestraInfo.Origen, "");
                                    }
                                }
                            }
                        }
                        MessageBox.Show("Archivos descargados.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }



                }
                catch (Exception exc)
                {
                    MessageBox.Show(exc.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    this.TempGridCheckMarkSelection.ClearSelection();
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Applies a row filter to the grid's DataView for the chosen summary option. It leaves the
        /// underlying table and the totals labels unchanged.
        /// </summary>
        private void ResumenradioGroup_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    this.Cursor = Cursors.WaitCursor;
                    this.SetProgramMessage("Guardando los datos modificados..."); 
                    
                    // The grid exposes the bound DataTable as a DataView, and setting its
                    // RowFilter changes which rows the grid shows.
                    DataView dt = (DataView)this.gridView1.DataSource;
                    if (dt != null && dt.Table.Rows.Count > 0)
                    {
                        if (!this.splashScreenManager1.IsSplashFormVisible)
                        {
                            this.splashScreenManager1.ShowWaitForm();
                        }



                        splashScreenManager1.SetWaitFormDescription("Filtrando los datos...");


                        switch (this.ResumenradioGroup.SelectedIndex)
                        {
                            case 0: //CORRECTOS
                                dt.RowFilter = "EstatusSAT = EstatusEmpresa";

                                break;
                            case 1: //SOLO SAT
                                dt.RowFilter = "EstatusEmpresa is null";

                                break;
                            case 2: //SOLO EMPRESA

                                dt.RowFilter = "EstatusSAT is null";
                                break;
                            case 3: //DIFERENTE ESTATUS

                                dt.RowFilter = "EstatusEmpresa is not null and EstatusSAT is not null and EstatusEmpresa <> EstatusSAT";
                                break;
                            case 4: //TODOS

                                dt.RowFilter = "";
                                break;
                            // Any unexpected index also clears the filter.
                            default:
                                dt.RowFilter = "";
                                break;
                        }
                    }
                }
                catch (Exception exc)
                {
                    MessageBox.Show(exc.Message + Environment.NewLine + exc.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    this.SetProgramMessage("");
                    if (this.splashScreenManager1.IsSplashFormVisible)
                    {
                        this.splashScreenManager1.CloseWaitForm();
                    }
                }
            }

        }

        private void xANR110115_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {

                this.SetProgramMessage("Guardando layout de configuración de campos");
                // Saves the grid layout under the form name, the same key the constructor restores
                // from. Errors are ignored so closing is never blocked.
                new LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_xtraGridControl().SaveDevexpressLayout(this.Name, null, this.gridView1);
            }
            catch
            {

            }
            finally
            {
                this.SetProgramMessage("");
            }
        }

        protected override void Dispose(bool disposing)
        {
            // Disposes the designer container and then lets the base form release its own
            // resources.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the form. A read-only grid is grouped by one column and sorted descending by
        /// location, with count and currency group summaries. The summary radio group's items
        /// follow the filter switch order. Four legend panels use the row-style colors. The count
        /// and percentage labels start at 0 and 0.00%. The ribbon buttons and the search button are
        /// wired to their handlers, and the two date editors are labeled as start and end payment
        /// dates.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANR110115));
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.gridControl1 = new DevExpress.XtraGrid.GridControl();
            this.gridView1 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.IdgMaestragridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.OrigengridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.NumEmpleadogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RazonSocialgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.DepartamentogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SeriegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FoliogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.UUIDgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TotalgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaFacturaciongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaTimbradogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.IdPDFgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TipoNominagridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PeriodicidadPagogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaPagogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PercepcionesgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.DeduccionesgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TotalExcentogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TotalGravadogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SubsidioCausadogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SubsidioAlEmpleogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.EstatusSATgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.EstatusEmpresagridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ExistsInAuditaNetgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ExistsInGuardatagridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.UbicaciongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ToolsribbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ViewersribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ViewXMLbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ViewRPTbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.DownloadsribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.XMLbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.OptionsribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.SearchbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.PrintPreviewbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ExcelbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.Largeimage = new DevExpress.Utils.ImageCollection(this.components);
            this.ComparebarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.splashScreenManager1 = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(WaitForm1), true, true);
            this.LabelControl2 = new DevExpress.XtraEditors.LabelControl();
            this.LabelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.SearchSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.panel1 = new System.Windows.Forms.Panel();
            this.panel5 = new System.Windows.Forms.Panel();
            this.panel4 = new System.Windows.Forms.Panel();
            this.panel3 = new System.Windows.Forms.Panel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.ResumenradioGroup = new DevExpress.XtraEditors.RadioGroup();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.SoloEmpresasimpleLabelItem = new DevExpress.XtraLayout.SimpleLabelItem();
            this.DiferenteEstatussimpleLabelItem = new DevExpress.XtraLayout.SimpleLabelItem();
            this.TodossimpleLabelItem = new DevExpress.XtraLayout.SimpleLabelItem();
            this.PorcentajeSoloSatsimpleLabelItem = new DevExpress.XtraLayout.SimpleLabelItem();
            this.PorcentajeSoloEmpresasimpleLabelItem = new DevExpress.XtraLayout.SimpleLabelItem();
            this.PorcentajeDiferentesEstatussimpleLabelItem = new DevExpress.XtraLayout.SimpleLabelItem();
            this.PorcentajeTodossimpleLabelItem = new DevExpress.XtraLayout.SimpleLabelItem();
            this.emptySpaceItem2 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.SoloSATsimpleLabelItem = new DevExpress.XtraLayout.SimpleLabelItem();
            this.CorrectossimpleLabelItem = new DevExpress.XtraLayout.SimpleLabelItem();
            this.PorcentajeCorrectossimpleLabelItem = new DevExpress.XtraLayout.SimpleLabelItem();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.OrigenLabelControl = new DevExpress.XtraEditors.LabelControl();
            this.AnioSpinEdit = new DevExpress.XtraEditors.DateEdit();
            this.MonthComboBoxEdit = new DevExpress.XtraEditors.DateEdit();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            this.tabControl1.SuspendLayout();
            this.tabPage1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Largeimage)).BeginInit();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ResumenradioGroup.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SoloEmpresasimpleLabelItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DiferenteEstatussimpleLabelItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TodossimpleLabelItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PorcentajeSoloSatsimpleLabelItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PorcentajeSoloEmpresasimpleLabelItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PorcentajeDiferentesEstatussimpleLabelItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PorcentajeTodossimpleLabelItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SoloSATsimpleLabelItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.CorrectossimpleLabelItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PorcentajeCorrectossimpleLabelItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AnioSpinEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AnioSpinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonthComboBoxEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonthComboBoxEdit.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ApplicationButtonImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image")));
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.ViewXMLbarButtonItem,
            this.ViewRPTbarButtonItem,
            this.SearchbarButtonItem,
            this.PrintPreviewbarButtonItem,
            this.ExcelbarButtonItem,
            this.XMLbarButtonItem});
            this.RibbonControl.LargeImages = this.Largeimage;
            this.RibbonControl.MaxItemId = 17;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ToolsribbonPage});
            this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Left;
            this.RibbonControl.SearchEditItem.EditWidth = 150;
            this.RibbonControl.SearchEditItem.Id = -5000;
            this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.RibbonControl.Size = new System.Drawing.Size(1002, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.layoutControl1);
            this.ClientPanel.Controls.Add(this.OrigenLabelControl);
            this.ClientPanel.Controls.Add(this.LabelControl2);
            this.ClientPanel.Controls.Add(this.LabelControl1);
            this.ClientPanel.Controls.Add(this.SearchSimpleButton);
            this.ClientPanel.Controls.Add(this.tabControl1);
            this.ClientPanel.Controls.Add(this.AnioSpinEdit);
            this.ClientPanel.Controls.Add(this.MonthComboBoxEdit);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(1002, 418);
            // 
            // GeneralSmallImageCollection
            // 
            this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
            this.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(5, "download.png");
            // 
            // tabControl1
            // 
            this.tabControl1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tabControl1.Controls.Add(this.tabPage1);
            this.tabControl1.Location = new System.Drawing.Point(0, 214);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new System.Drawing.Size(1002, 204);
            this.tabControl1.TabIndex = 34;
            // 
            // tabPage1
            // 
            this.tabPage1.Controls.Add(this.gridControl1);
            this.tabPage1.Location = new System.Drawing.Point(4, 22);
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage1.Size = new System.Drawing.Size(994, 178);
            this.tabPage1.TabIndex = 0;
            this.tabPage1.Text = "TODOS";
            this.tabPage1.UseVisualStyleBackColor = true;
            // 
            // gridControl1
            // 
            this.gridControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gridControl1.Location = new System.Drawing.Point(3, 3);
            this.gridControl1.MainView = this.gridView1;
            this.gridControl1.Name = "gridControl1";
            this.gridControl1.Size = new System.Drawing.Size(988, 172);
            this.gridControl1.TabIndex = 0;
            this.gridControl1.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridView1});
            // 
            // gridView1
            // 
            this.gridView1.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.IdgMaestragridColumn,
            this.OrigengridColumn,
            this.NumEmpleadogridColumn,
            this.RFCgridColumn,
            this.RazonSocialgridColumn,
            this.DepartamentogridColumn,
            this.SeriegridColumn,
            this.FoliogridColumn,
            this.UUIDgridColumn,
            this.TotalgridColumn,
            this.FechaFacturaciongridColumn,
            this.FechaTimbradogridColumn,
            this.IdPDFgridColumn,
            this.TipoNominagridColumn,
            this.PeriodicidadPagogridColumn,
            this.FechaPagogridColumn,
            this.PercepcionesgridColumn,
            this.DeduccionesgridColumn,
            this.TotalExcentogridColumn,
            this.TotalGravadogridColumn,
            this.SubsidioCausadogridColumn,
            this.SubsidioAlEmpleogridColumn,
            this.EstatusSATgridColumn,
            this.EstatusEmpresagridColumn,
            this.ExistsInAuditaNetgridColumn,
            this.ExistsInGuardatagridColumn,
            this.UbicaciongridColumn});
            this.gridView1.GridControl = this.gridControl1;
            this.gridView1.GroupCount = 1;
            this.gridView1.GroupSummary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Count, "Comprobantes", this.UUIDgridColumn, "{0:N0}"),
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "TOTAL", this.TotalgridColumn, "{0:c2}"),
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "PERCEPCIONES", this.PercepcionesgridColumn, "{0:c2}"),
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "DEDUCCIONES", this.DeduccionesgridColumn, "{0:c2}"),
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "TOTALEXENTO", this.TotalExcentogridColumn, "{0:c2}"),
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "TOTALGRAVADO", this.TotalGravadogridColumn, "{0:c2}")});
            this.gridView1.Name = "gridView1";
            this.gridView1.OptionsBehavior.Editable = false;
            this.gridView1.OptionsBehavior.ReadOnly = true;
            this.gridView1.OptionsView.ColumnAutoWidth = false;
            this.gridView1.OptionsView.GroupFooterShowMode = DevExpress.XtraGrid.Views.Grid.GroupFooterShowMode.VisibleAlways;
            this.gridView1.OptionsView.ShowFooter = true;
            this.gridView1.SortInfo.AddRange(new DevExpress.XtraGrid.Columns.GridColumnSortInfo[] {
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.UbicaciongridColumn, DevExpress.Data.ColumnSortOrder.Descending)});
            this.gridView1.RowStyle += new DevExpress.XtraGrid.Views.Grid.RowStyleEventHandler(this.gridView1_RowStyle);
            // 
            // IdgMaestragridColumn
            // 
            this.IdgMaestragridColumn.Caption = "Id";
            this.IdgMaestragridColumn.FieldName = "IDGMAESTRA";
            this.IdgMaestragridColumn.GroupFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.IdgMaestragridColumn.Name = "IdgMaestragridColumn";
            this.IdgMaestragridColumn.Visible = true;
            this.IdgMaestragridColumn.VisibleIndex = 0;
            // 
            // OrigengridColumn
            // 
            this.OrigengridColumn.Caption = "Origen";
            this.OrigengridColumn.FieldName = "ORIGEN";
            this.OrigengridColumn.Name = "OrigengridColumn";
            // 
            // NumEmpleadogridColumn
            // 
            this.NumEmpleadogridColumn.Caption = "N° Empleado";
            this.NumEmpleadogridColumn.FieldName = "NUMEMPLEADO";
            this.NumEmpleadogridColumn.Name = "NumEmpleadogridColumn";
            this.NumEmpleadogridColumn.Visible = true;
            this.NumEmpleadogridColumn.VisibleIndex = 3;
            // 
            // RFCgridColumn
            // 
            this.RFCgridColumn.Caption = "RFC Receptor";
            this.RFCgridColumn.FieldName = "RFCRECEPTOR";
            this.RFCgridColumn.Name = "RFCgridColumn";
            this.RFCgridColumn.Visible = true;
            this.RFCgridColumn.VisibleIndex = 4;
            // 
            // RazonSocialgridColumn
            // 
            this.RazonSocialgridColumn.Caption = "Razon Social Receptor";
            this.RazonSocialgridColumn.FieldName = "RAZONSOCIALRECEPTOR";
            this.RazonSocialgridColumn.Name = "RazonSocialgridColumn";
            this.RazonSocialgridColumn.Visible = true;
            this.RazonSocialgridColumn.VisibleIndex = 5;
            this.RazonSocialgridColumn.Width = 270;
            // 
            // DepartamentogridColumn
            // 
            this.DepartamentogridColumn.Caption = "Departamento";
            this.DepartamentogridColumn.FieldName = "DEPARTAMENTO";
            this.DepartamentogridColumn.Name = "DepartamentogridColumn";
            this.DepartamentogridColumn.Visible = true;
            this.DepartamentogridColumn.VisibleIndex = 6;
            this.DepartamentogridColumn.Width = 126;
            // 
            // SeriegridColumn
            // 
            this.SeriegridColumn.Caption = "Serie";
            this.SeriegridColumn.FieldName = "SERIE";
            this.SeriegridColumn.Name = "SeriegridColumn";
            this.SeriegridColumn.Visible = true;
            this.SeriegridColumn.VisibleIndex = 7;
            this.SeriegridColumn.Width = 50;
            // 
            // FoliogridColumn
            // 
            this.FoliogridColumn.Caption = "Folio";
            this.FoliogridColumn.FieldName = "FOLIO";
            this.FoliogridColumn.Name = "FoliogridColumn";
            this.FoliogridColumn.Visible = true;
            this.FoliogridColumn.VisibleIndex = 8;
            this.FoliogridColumn.Width = 50;
            // 
            // UUIDgridColumn
            // 
            this.UUIDgridColumn.Caption = "UUID";
            this.UUIDgridColumn.FieldName = "UUID";
            this.UUIDgridColumn.Name = "UUIDgridColumn";
            this.UUIDgridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "UUID", "{0:N0} Comprobantes")});
            this.UUIDgridColumn.Visible = true;
            this.UUIDgridColumn.VisibleIndex = 9;
            this.UUIDgridColumn.Width = 180;
            // 
            // TotalgridColumn
            // 
            this.TotalgridColumn.Caption = "Total";
            this.TotalgridColumn.DisplayFormat.FormatString = "c2";
            this.TotalgridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.TotalgridColumn.FieldName = "TOTAL";
            this.TotalgridColumn.Name = "TotalgridColumn";
            this.TotalgridColumn.OptionsColumn.ReadOnly = true;
            this.TotalgridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "TOTAL", "{0:c2}")});
            this.TotalgridColumn.Visible = true;
            this.TotalgridColumn.VisibleIndex = 18;
            this.TotalgridColumn.Width = 90;
            // 
            // FechaFacturaciongridColumn
            // 
            this.FechaFacturaciongridColumn.Caption = "FechaEmisión";
            this.FechaFacturaciongridColumn.DisplayFormat.FormatString = "d";
            this.FechaFacturaciongridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.FechaFacturaciongridColumn.FieldName = "FECHAFACTURACION";
            this.FechaFacturaciongridColumn.Name = "FechaFacturaciongridColumn";
            this.FechaFacturaciongridColumn.Visible = true;
            this.FechaFacturaciongridColumn.VisibleIndex = 10;
            this.FechaFacturaciongridColumn.Width = 120;
            // 
            // FechaTimbradogridColumn
            // 
            this.FechaTimbradogridColumn.Caption = "FechaTimbrado";
            this.FechaTimbradogridColumn.DisplayFormat.FormatString = "d";
            this.FechaTimbradogridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.FechaTimbradogridColumn.FieldName = "FECHATIMBRADO";
            this.FechaTimbradogridColumn.Name = "FechaTimbradogridColumn";
            this.FechaTimbradogridColumn.Visible = true;
            this.FechaTimbradogridColumn.VisibleIndex = 11;
            this.FechaTimbradogridColumn.Width = 120;
            // 
            // IdPDFgridColumn
            // 
            this.IdPDFgridColumn.Caption = "Id Pdf";
            this.IdPDFgridColumn.FieldName = "IDPDF";
            this.IdPDFgridColumn.Name = "IdPDFgridColumn";
            this.IdPDFgridColumn.Visible = true;
            this.IdPDFgridColumn.VisibleIndex = 13;
            // 
            // TipoNominagridColumn
            // 
            this.TipoNominagridColumn.Caption = "Tipo de Nómina";
            this.TipoNominagridColumn.FieldName = "TIPONOMINA";
            this.TipoNominagridColumn.Name = "TipoNominagridColumn";
            this.TipoNominagridColumn.Visible = true;
            this.TipoNominagridColumn.VisibleIndex = 14;
            this.TipoNominagridColumn.Width = 189;
            // 
            // PeriodicidadPagogridColumn
            // 
            this.PeriodicidadPagogridColumn.Caption = "Periodicidad de Pago";
            this.PeriodicidadPagogridColumn.FieldName = "PERIODICIDADPAGO";
            this.PeriodicidadPagogridColumn.Name = "PeriodicidadPagogridColumn";
            this.PeriodicidadPagogridColumn.Visible = true;
            this.PeriodicidadPagogridColumn.VisibleIndex = 15;
            this.PeriodicidadPagogridColumn.Width = 116;
            // 
            // FechaPagogridColumn
            // 
            this.FechaPagogridColumn.Caption = "Fecha de Pago";
            this.FechaPagogridColumn.DisplayFormat.FormatString = "d";
            this.FechaPagogridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.FechaPagogridColumn.FieldName = "FECHAPAGO";
            this.FechaPagogridColumn.Name = "FechaPagogridColumn";
            this.FechaPagogridColumn.Visible = true;
            this.FechaPagogridColumn.VisibleIndex = 12;
            this.FechaPagogridColumn.Width = 109;
            // 
            // PercepcionesgridColumn
            // 
            this.PercepcionesgridColumn.Caption = "Percepciones";
            this.PercepcionesgridColumn.DisplayFormat.FormatString = "c2";
            this.PercepcionesgridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.PercepcionesgridColumn.FieldName = "PERCEPCIONES";
            this.PercepcionesgridColumn.Name = "PercepcionesgridColumn";
            this.PercepcionesgridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "PERCEPCIONES", "{0:c2}")});
            this.PercepcionesgridColumn.Visible = true;
            this.PercepcionesgridColumn.VisibleIndex = 19;
            this.PercepcionesgridColumn.Width = 81;
            // 
            // DeduccionesgridColumn
            // 
            this.DeduccionesgridColumn.Caption = "Deducciones";
            this.DeduccionesgridColumn.DisplayFormat.FormatString = "c2";
            this.DeduccionesgridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.DeduccionesgridColumn.FieldName = "DEDUCCIONES";
            this.DeduccionesgridColumn.Name = "DeduccionesgridColumn";
            this.DeduccionesgridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "DEDUCCIONES", "{0:c2}")});
            this.DeduccionesgridColumn.Visible = true;
            this.DeduccionesgridColumn.VisibleIndex = 20;
            this.DeduccionesgridColumn.Width = 80;
            // 
            // TotalExcentogridColumn
            // 
            this.TotalExcentogridColumn.Caption = "Total Exento";
            this.TotalExcentogridColumn.DisplayFormat.FormatString = "c2";
            this.TotalExcentogridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.TotalExcentogridColumn.FieldName = "TOTALEXENTO";
            this.TotalExcentogridColumn.Name = "TotalExcentogridColumn";
            this.TotalExcentogridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "TOTALEXENTO", "{0:c2}")});
            this.TotalExcentogridColumn.Visible = true;
            this.TotalExcentogridColumn.VisibleIndex = 21;
            this.TotalExcentogridColumn.Width = 82;
            // 
            // TotalGravadogridColumn
            // 
            this.TotalGravadogridColumn.Caption = "Total Gravado";
            this.TotalGravadogridColumn.DisplayFormat.FormatString = "c2";
            this.TotalGravadogridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.TotalGravadogridColumn.FieldName = "TOTALGRAVADO";
            this.TotalGravadogridColumn.Name = "TotalGravadogridColumn";
            this.TotalGravadogridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "TOTALGRAVADO", "{0:c2}")});
            this.TotalGravadogridColumn.Visible = true;
            this.TotalGravadogridColumn.VisibleIndex = 22;
            this.TotalGravadogridColumn.Width = 90;
            // 
            // SubsidioCausadogridColumn
            // 
            this.SubsidioCausadogridColumn.Caption = "Subsidio al empleo causado";
            this.SubsidioCausadogridColumn.FieldName = "SUBSIDIOCAUSADO";
            this.SubsidioCausadogridColumn.Name = "SubsidioCausadogridColumn";
            this.SubsidioCausadogridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "SubsidioCausado", "{0:c2}")});
            this.SubsidioCausadogridColumn.Visible = true;
            this.SubsidioCausadogridColumn.VisibleIndex = 23;
            // 
            // SubsidioAlEmpleogridColumn
            // 
            this.SubsidioAlEmpleogridColumn.Caption = "Subdisio al Empleo";
            this.SubsidioAlEmpleogridColumn.FieldName = "SUBSIDIOALEMPLEADO";
            this.SubsidioAlEmpleogridColumn.Name = "SubsidioAlEmpleogridColumn";
            this.SubsidioAlEmpleogridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "SubsidioAlEmpleado", "{0:c2}")});
            this.SubsidioAlEmpleogridColumn.Visible = true;
            this.SubsidioAlEmpleogridColumn.VisibleIndex = 24;
            // 
            // EstatusSATgridColumn
            // 
            this.EstatusSATgridColumn.Caption = "SAT";
            this.EstatusSATgridColumn.FieldName = "ESTATUSSAT";
            this.EstatusSATgridColumn.Name = "EstatusSATgridColumn";
            this.EstatusSATgridColumn.Visible = true;
            this.EstatusSATgridColumn.VisibleIndex = 16;
            // 
            // EstatusEmpresagridColumn
            // 
            this.EstatusEmpresagridColumn.Caption = "Empresa";
            this.EstatusEmpresagridColumn.FieldName = "ESTATUSEMPRESA";
            this.EstatusEmpresagridColumn.Name = "EstatusEmpresagridColumn";
            this.EstatusEmpresagridColumn.Visible = true;
            this.EstatusEmpresagridColumn.VisibleIndex = 17;
            // 
            // ExistsInAuditaNetgridColumn
            // 
            this.ExistsInAuditaNetgridColumn.Caption = "Existe en AuditaNet";
            this.ExistsInAuditaNetgridColumn.FieldName = "EXISTSINAUDITANET";
            this.ExistsInAuditaNetgridColumn.Name = "ExistsInAuditaNetgridColumn";
            this.ExistsInAuditaNetgridColumn.Visible = true;
            this.ExistsInAuditaNetgridColumn.VisibleIndex = 1;
            this.ExistsInAuditaNetgridColumn.Width = 94;
            // 
            // ExistsInGuardatagridColumn
            // 
            this.ExistsInGuardatagridColumn.Caption = "Existe en Guardata";
            this.ExistsInGuardatagridColumn.FieldName = "EXISTSINGUARDATA";
            this.ExistsInGuardatagridColumn.Name = "ExistsInGuardatagridColumn";
            this.ExistsInGuardatagridColumn.Visible = true;
            this.ExistsInGuardatagridColumn.VisibleIndex = 2;
            this.ExistsInGuardatagridColumn.Width = 102;
            // 
            // UbicaciongridColumn
            // 
            this.UbicaciongridColumn.Caption = " Ubicado en";
            this.UbicaciongridColumn.FieldName = "UBICACION";
            this.UbicaciongridColumn.Name = "UbicaciongridColumn";
            this.UbicaciongridColumn.Visible = true;
            this.UbicaciongridColumn.VisibleIndex = 1;
            // 
            // ToolsribbonPage
            // 
            this.ToolsribbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ViewersribbonPageGroup,
            this.DownloadsribbonPageGroup,
            this.OptionsribbonPageGroup});
            this.ToolsribbonPage.Name = "ToolsribbonPage";
            this.ToolsribbonPage.Text = "Herramientas";
            // 
            // ViewersribbonPageGroup
            // 
            this.ViewersribbonPageGroup.ItemLinks.Add(this.ViewXMLbarButtonItem);
            this.ViewersribbonPageGroup.ItemLinks.Add(this.ViewRPTbarButtonItem);
            this.ViewersribbonPageGroup.Name = "ViewersribbonPageGroup";
            this.ViewersribbonPageGroup.Text = "Visores";
            // 
            // ViewXMLbarButtonItem
            // 
            this.ViewXMLbarButtonItem.Caption = "Ver XML";
            this.ViewXMLbarButtonItem.Id = 11;
            this.ViewXMLbarButtonItem.ImageOptions.LargeImageIndex = 0;
            this.ViewXMLbarButtonItem.Name = "ViewXMLbarButtonItem";
            this.ViewXMLbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.VewXmlbarButtonItem_ItemClick);
            // 
            // ViewRPTbarButtonItem
            // 
            this.ViewRPTbarButtonItem.Caption = "Ver Formato";
            this.ViewRPTbarButtonItem.Id = 12;
            this.ViewRPTbarButtonItem.ImageOptions.LargeImageIndex = 9;
            this.ViewRPTbarButtonItem.Name = "ViewRPTbarButtonItem";
            this.ViewRPTbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.RPTbarButtonItem_ItemClick);
            // 
            // DownloadsribbonPageGroup
            // 
            this.DownloadsribbonPageGroup.ItemLinks.Add(this.XMLbarButtonItem);
            this.DownloadsribbonPageGroup.Name = "DownloadsribbonPageGroup";
            this.DownloadsribbonPageGroup.Text = "Descargas";
            // 
            // XMLbarButtonItem
            // 
            this.XMLbarButtonItem.Caption = "Descargar XML";
            this.XMLbarButtonItem.Id = 16;
            this.XMLbarButtonItem.ImageOptions.ImageIndex = 5;
            this.XMLbarButtonItem.Name = "XMLbarButtonItem";
            this.XMLbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.XMLbarButtonItem_ItemClick);
            // 
            // OptionsribbonPageGroup
            // 
            this.OptionsribbonPageGroup.ItemLinks.Add(this.SearchbarButtonItem);
            this.OptionsribbonPageGroup.ItemLinks.Add(this.PrintPreviewbarButtonItem);
            this.OptionsribbonPageGroup.ItemLinks.Add(this.ExcelbarButtonItem);
            this.OptionsribbonPageGroup.Name = "OptionsribbonPageGroup";
            this.OptionsribbonPageGroup.Text = "Opciones";
            // 
            // SearchbarButtonItem
            // 
            this.SearchbarButtonItem.Caption = "Buscar";
            this.SearchbarButtonItem.Id = 13;
            this.SearchbarButtonItem.ImageOptions.LargeImageIndex = 3;
            this.SearchbarButtonItem.Name = "SearchbarButtonItem";
            this.SearchbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.SearchbarButtonItem_ItemClick);
            // 
            // PrintPreviewbarButtonItem
            // 
            this.PrintPreviewbarButtonItem.Caption = "Vista Previa";
            this.PrintPreviewbarButtonItem.Id = 14;
            this.PrintPreviewbarButtonItem.ImageOptions.LargeImageIndex = 1;
            this.PrintPreviewbarButtonItem.Name = "PrintPreviewbarButtonItem";
            this.PrintPreviewbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.PrintPreviewbarButtonItem_ItemClick);
            // 
            // ExcelbarButtonItem
            // 
            this.ExcelbarButtonItem.Caption = "Exportar a Excel";
            this.ExcelbarButtonItem.Id = 15;
            this.ExcelbarButtonItem.ImageOptions.LargeImageIndex = 2;
            this.ExcelbarButtonItem.Name = "ExcelbarButtonItem";
            this.ExcelbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExcelbarButtonItem_ItemClick);
            // 
            // Largeimage
            // 
            this.Largeimage.ImageSize = new System.Drawing.Size(32, 32);
            this.Largeimage.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("Largeimage.ImageStream")));
            this.Largeimage.Images.SetKeyName(0, "xml.png");
            this.Largeimage.Images.SetKeyName(1, "document_print_preview.png");
            this.Largeimage.Images.SetKeyName(2, "excel.png");
            this.Largeimage.Images.SetKeyName(3, "search.png");
            this.Largeimage.Images.SetKeyName(4, "messages-icon.png");
            this.Largeimage.Images.SetKeyName(5, "cancel.png");
            this.Largeimage.Images.SetKeyName(6, "document_cancel.png");
            this.Largeimage.Images.SetKeyName(7, "Apps-file-manager-icon.png");
            this.Largeimage.Images.SetKeyName(8, "calendar_month.png");
            this.Largeimage.Images.SetKeyName(9, "report-icon.png");
            this.Largeimage.Images.SetKeyName(10, "Editing-Compare-icon.png");
            // 
            // ComparebarButtonItem
            // 
            this.ComparebarButtonItem.Caption = "Iniciar Comparación";
            this.ComparebarButtonItem.Id = 9;
            this.ComparebarButtonItem.ImageOptions.LargeImageIndex = 10;
            this.ComparebarButtonItem.Name = "ComparebarButtonItem";
            // 
            // LabelControl2
            // 
            this.LabelControl2.Location = new System.Drawing.Point(241, 10);
            this.LabelControl2.Name = "LabelControl2";
            this.LabelControl2.Size = new System.Drawing.Size(80, 13);
            this.LabelControl2.TabIndex = 41;
            this.LabelControl2.Text = "Fecha Pago  Fin:";
            // 
            // LabelControl1
            // 
            this.LabelControl1.Location = new System.Drawing.Point(13, 10);
            this.LabelControl1.Name = "LabelControl1";
            this.LabelControl1.Size = new System.Drawing.Size(88, 13);
            this.LabelControl1.TabIndex = 40;
            this.LabelControl1.Text = "Fecha Pago Inicio:";
            // 
            // SearchSimpleButton
            // 
            this.SearchSimpleButton.Location = new System.Drawing.Point(482, 5);
            this.SearchSimpleButton.Name = "SearchSimpleButton";
            this.SearchSimpleButton.Size = new System.Drawing.Size(75, 23);
            this.SearchSimpleButton.TabIndex = 39;
            this.SearchSimpleButton.Text = "Buscar";
            this.SearchSimpleButton.Click += new System.EventHandler(this.SearchSimpleButton_Click);
            // 
            // panel1
            // 
            this.panel1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.panel1.Controls.Add(this.panel5);
            this.panel1.Controls.Add(this.panel4);
            this.panel1.Controls.Add(this.panel3);
            this.panel1.Controls.Add(this.panel2);
            this.panel1.Location = new System.Drawing.Point(2, 2);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(22, 134);
            this.panel1.TabIndex = 43;
            // 
            // panel5
            // 
            this.panel5.BackColor = System.Drawing.Color.Silver;
            this.panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel5.Location = new System.Drawing.Point(3, 83);
            this.panel5.Name = "panel5";
            this.panel5.Size = new System.Drawing.Size(15, 15);
            this.panel5.TabIndex = 3;
            // 
            // panel4
            // 
            this.panel4.BackColor = System.Drawing.Color.SpringGreen;
            this.panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel4.Location = new System.Drawing.Point(3, 35);
            this.panel4.Name = "panel4";
            this.panel4.Size = new System.Drawing.Size(15, 15);
            this.panel4.TabIndex = 2;
            // 
            // panel3
            // 
            this.panel3.BackColor = System.Drawing.Color.LightSkyBlue;
            this.panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel3.Location = new System.Drawing.Point(3, 59);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(15, 15);
            this.panel3.TabIndex = 1;
            // 
            // panel2
            // 
            this.panel2.BackColor = System.Drawing.Color.White;
            this.panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel2.Location = new System.Drawing.Point(3, 10);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(15, 15);
            this.panel2.TabIndex = 0;
            // 
            // ResumenradioGroup
            // 
            this.ResumenradioGroup.Location = new System.Drawing.Point(28, 2);
            this.ResumenradioGroup.MenuManager = this.RibbonControl;
            this.ResumenradioGroup.Name = "ResumenradioGroup";
            this.ResumenradioGroup.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Correctos"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Solo los tiene el SAT"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Solo los tiene la empresa"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Diferentes en Estatus"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Todos")});
            this.ResumenradioGroup.Size = new System.Drawing.Size(147, 134);
            this.ResumenradioGroup.StyleController = this.layoutControl1;
            this.ResumenradioGroup.TabIndex = 4;
            this.ResumenradioGroup.SelectedIndexChanged += new System.EventHandler(this.ResumenradioGroup_SelectedIndexChanged);
            // 
            // layoutControl1
            // 
            this.layoutControl1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.layoutControl1.Controls.Add(this.ResumenradioGroup);
            this.layoutControl1.Controls.Add(this.panel1);
            this.layoutControl1.Location = new System.Drawing.Point(679, 1);
            this.layoutControl1.Margin = new System.Windows.Forms.Padding(0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl1.Root = this.layoutControlGroup1;
            this.layoutControl1.Size = new System.Drawing.Size(321, 138);
            this.layoutControl1.TabIndex = 45;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.SoloEmpresasimpleLabelItem,
            this.DiferenteEstatussimpleLabelItem,
            this.TodossimpleLabelItem,
            this.PorcentajeSoloSatsimpleLabelItem,
            this.PorcentajeSoloEmpresasimpleLabelItem,
            this.PorcentajeDiferentesEstatussimpleLabelItem,
            this.PorcentajeTodossimpleLabelItem,
            this.emptySpaceItem2,
            this.layoutControlItem1,
            this.SoloSATsimpleLabelItem,
            this.CorrectossimpleLabelItem,
            this.PorcentajeCorrectossimpleLabelItem,
            this.layoutControlItem2});
            this.layoutControlGroup1.Name = "Root";
            this.layoutControlGroup1.Padding = new DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0);
            this.layoutControlGroup1.Size = new System.Drawing.Size(321, 138);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // SoloEmpresasimpleLabelItem
            // 
            this.SoloEmpresasimpleLabelItem.AllowHotTrack = false;
            this.SoloEmpresasimpleLabelItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))));
            this.SoloEmpresasimpleLabelItem.AppearanceItemCaption.Options.UseFont = true;
            this.SoloEmpresasimpleLabelItem.Location = new System.Drawing.Point(177, 54);
            this.SoloEmpresasimpleLabelItem.MinSize = new System.Drawing.Size(11, 17);
            this.SoloEmpresasimpleLabelItem.Name = "SoloEmpresasimpleLabelItem";
            this.SoloEmpresasimpleLabelItem.Size = new System.Drawing.Size(74, 28);
            this.SoloEmpresasimpleLabelItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.SoloEmpresasimpleLabelItem.Text = "0";
            this.SoloEmpresasimpleLabelItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize;
            this.SoloEmpresasimpleLabelItem.TextSize = new System.Drawing.Size(7, 13);
            // 
            // DiferenteEstatussimpleLabelItem
            // 
            this.DiferenteEstatussimpleLabelItem.AllowHotTrack = false;
            this.DiferenteEstatussimpleLabelItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))));
            this.DiferenteEstatussimpleLabelItem.AppearanceItemCaption.Options.UseFont = true;
            this.DiferenteEstatussimpleLabelItem.Location = new System.Drawing.Point(177, 82);
            this.DiferenteEstatussimpleLabelItem.MinSize = new System.Drawing.Size(11, 17);
            this.DiferenteEstatussimpleLabelItem.Name = "DiferenteEstatussimpleLabelItem";
            this.DiferenteEstatussimpleLabelItem.Size = new System.Drawing.Size(74, 21);
            this.DiferenteEstatussimpleLabelItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.DiferenteEstatussimpleLabelItem.Text = "0";
            this.DiferenteEstatussimpleLabelItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize;
            this.DiferenteEstatussimpleLabelItem.TextSize = new System.Drawing.Size(7, 13);
            // 
            // TodossimpleLabelItem
            // 
            this.TodossimpleLabelItem.AllowHotTrack = false;
            this.TodossimpleLabelItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))));
            this.TodossimpleLabelItem.AppearanceItemCaption.Options.UseFont = true;
            this.TodossimpleLabelItem.Location = new System.Drawing.Point(177, 103);
            this.TodossimpleLabelItem.MinSize = new System.Drawing.Size(11, 25);
            this.TodossimpleLabelItem.Name = "TodossimpleLabelItem";
            this.TodossimpleLabelItem.Padding = new DevExpress.XtraLayout.Utils.Padding(2, 2, 2, 10);
            this.TodossimpleLabelItem.Size = new System.Drawing.Size(74, 35);
            this.TodossimpleLabelItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.TodossimpleLabelItem.Text = "0";
            this.TodossimpleLabelItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize;
            this.TodossimpleLabelItem.TextSize = new System.Drawing.Size(7, 13);
            // 
            // PorcentajeSoloSatsimpleLabelItem
            // 
            this.PorcentajeSoloSatsimpleLabelItem.AllowHotTrack = false;
            this.PorcentajeSoloSatsimpleLabelItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Bold);
            this.PorcentajeSoloSatsimpleLabelItem.AppearanceItemCaption.Options.UseFont = true;
            this.PorcentajeSoloSatsimpleLabelItem.CustomizationFormText = "EtiquetasimpleLabelItem1";
            this.PorcentajeSoloSatsimpleLabelItem.Location = new System.Drawing.Point(259, 37);
            this.PorcentajeSoloSatsimpleLabelItem.MinSize = new System.Drawing.Size(41, 17);
            this.PorcentajeSoloSatsimpleLabelItem.Name = "PorcentajeSoloSatsimpleLabelItem";
            this.PorcentajeSoloSatsimpleLabelItem.Size = new System.Drawing.Size(62, 17);
            this.PorcentajeSoloSatsimpleLabelItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.PorcentajeSoloSatsimpleLabelItem.Text = "0.00%";
            this.PorcentajeSoloSatsimpleLabelItem.TextSize = new System.Drawing.Size(37, 13);
            // 
            // PorcentajeSoloEmpresasimpleLabelItem
            // 
            this.PorcentajeSoloEmpresasimpleLabelItem.AllowHotTrack = false;
            this.PorcentajeSoloEmpresasimpleLabelItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Bold);
            this.PorcentajeSoloEmpresasimpleLabelItem.AppearanceItemCaption.Options.UseFont = true;
            this.PorcentajeSoloEmpresasimpleLabelItem.CustomizationFormText = "EtiquetasimpleLabelItem1";
            this.PorcentajeSoloEmpresasimpleLabelItem.Location = new System.Drawing.Point(259, 54);
            this.PorcentajeSoloEmpresasimpleLabelItem.MinSize = new System.Drawing.Size(41, 17);
            this.PorcentajeSoloEmpresasimpleLabelItem.Name = "PorcentajeSoloEmpresasimpleLabelItem";
            this.PorcentajeSoloEmpresasimpleLabelItem.Size = new System.Drawing.Size(62, 28);
            this.PorcentajeSoloEmpresasimpleLabelItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.PorcentajeSoloEmpresasimpleLabelItem.Text = "0.00%";
            this.PorcentajeSoloEmpresasimpleLabelItem.TextSize = new System.Drawing.Size(37, 13);
            // 
            // PorcentajeDiferentesEstatussimpleLabelItem
            // 
            this.PorcentajeDiferentesEstatussimpleLabelItem.AllowHotTrack = false;
            this.PorcentajeDiferentesEstatussimpleLabelItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Bold);
            this.PorcentajeDiferentesEstatussimpleLabelItem.AppearanceItemCaption.Options.UseFont = true;
            this.PorcentajeDiferentesEstatussimpleLabelItem.CustomizationFormText = "EtiquetasimpleLabelItem1";
            this.PorcentajeDiferentesEstatussimpleLabelItem.Location = new System.Drawing.Point(259, 82);
            this.PorcentajeDiferentesEstatussimpleLabelItem.MinSize = new System.Drawing.Size(41, 17);
            this.PorcentajeDiferentesEstatussimpleLabelItem.Name = "PorcentajeDiferentesEstatussimpleLabelItem";
            this.PorcentajeDiferentesEstatussimpleLabelItem.Size = new System.Drawing.Size(62, 21);
            this.PorcentajeDiferentesEstatussimpleLabelItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.PorcentajeDiferentesEstatussimpleLabelItem.Text = "0.00%";
            this.PorcentajeDiferentesEstatussimpleLabelItem.TextSize = new System.Drawing.Size(37, 13);
            // 
            // PorcentajeTodossimpleLabelItem
            // 
            this.PorcentajeTodossimpleLabelItem.AllowHotTrack = false;
            this.PorcentajeTodossimpleLabelItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Bold);
            this.PorcentajeTodossimpleLabelItem.AppearanceItemCaption.Options.UseFont = true;
            this.PorcentajeTodossimpleLabelItem.CustomizationFormText = "EtiquetasimpleLabelItem1";
            this.PorcentajeTodossimpleLabelItem.Location = new System.Drawing.Point(259, 103);
            this.PorcentajeTodossimpleLabelItem.MinSize = new System.Drawing.Size(41, 25);
            this.PorcentajeTodossimpleLabelItem.Name = "PorcentajeTodossimpleLabelItem";
            this.PorcentajeTodossimpleLabelItem.Padding = new DevExpress.XtraLayout.Utils.Padding(2, 2, 2, 10);
            this.PorcentajeTodossimpleLabelItem.Size = new System.Drawing.Size(62, 35);
            this.PorcentajeTodossimpleLabelItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.PorcentajeTodossimpleLabelItem.Text = "0.00%";
            this.PorcentajeTodossimpleLabelItem.TextSize = new System.Drawing.Size(37, 13);
            // 
            // emptySpaceItem2
            // 
            this.emptySpaceItem2.AllowHotTrack = false;
            this.emptySpaceItem2.Location = new System.Drawing.Point(251, 0);
            this.emptySpaceItem2.MaxSize = new System.Drawing.Size(8, 0);
            this.emptySpaceItem2.MinSize = new System.Drawing.Size(8, 10);
            this.emptySpaceItem2.Name = "emptySpaceItem2";
            this.emptySpaceItem2.Size = new System.Drawing.Size(8, 138);
            this.emptySpaceItem2.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.emptySpaceItem2.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.ResumenradioGroup;
            this.layoutControlItem1.Location = new System.Drawing.Point(26, 0);
            this.layoutControlItem1.MaxSize = new System.Drawing.Size(151, 0);
            this.layoutControlItem1.MinSize = new System.Drawing.Size(151, 29);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(151, 138);
            this.layoutControlItem1.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // SoloSATsimpleLabelItem
            // 
            this.SoloSATsimpleLabelItem.AllowHotTrack = false;
            this.SoloSATsimpleLabelItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))));
            this.SoloSATsimpleLabelItem.AppearanceItemCaption.Options.UseFont = true;
            this.SoloSATsimpleLabelItem.Location = new System.Drawing.Point(177, 37);
            this.SoloSATsimpleLabelItem.MinSize = new System.Drawing.Size(11, 17);
            this.SoloSATsimpleLabelItem.Name = "SoloSATsimpleLabelItem";
            this.SoloSATsimpleLabelItem.Size = new System.Drawing.Size(74, 17);
            this.SoloSATsimpleLabelItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.SoloSATsimpleLabelItem.Text = "0";
            this.SoloSATsimpleLabelItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize;
            this.SoloSATsimpleLabelItem.TextSize = new System.Drawing.Size(7, 13);
            // 
            // CorrectossimpleLabelItem
            // 
            this.CorrectossimpleLabelItem.AllowHotTrack = false;
            this.CorrectossimpleLabelItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))));
            this.CorrectossimpleLabelItem.AppearanceItemCaption.Options.UseFont = true;
            this.CorrectossimpleLabelItem.Location = new System.Drawing.Point(177, 0);
            this.CorrectossimpleLabelItem.MinSize = new System.Drawing.Size(11, 20);
            this.CorrectossimpleLabelItem.Name = "CorrectossimpleLabelItem";
            this.CorrectossimpleLabelItem.Padding = new DevExpress.XtraLayout.Utils.Padding(2, 2, 5, 2);
            this.CorrectossimpleLabelItem.Size = new System.Drawing.Size(74, 37);
            this.CorrectossimpleLabelItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.CorrectossimpleLabelItem.Text = "0";
            this.CorrectossimpleLabelItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize;
            this.CorrectossimpleLabelItem.TextSize = new System.Drawing.Size(7, 13);
            // 
            // PorcentajeCorrectossimpleLabelItem
            // 
            this.PorcentajeCorrectossimpleLabelItem.AllowHotTrack = false;
            this.PorcentajeCorrectossimpleLabelItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Bold);
            this.PorcentajeCorrectossimpleLabelItem.AppearanceItemCaption.Options.UseFont = true;
            this.PorcentajeCorrectossimpleLabelItem.Location = new System.Drawing.Point(259, 0);
            this.PorcentajeCorrectossimpleLabelItem.MinSize = new System.Drawing.Size(41, 20);
            this.PorcentajeCorrectossimpleLabelItem.Name = "PorcentajeCorrectossimpleLabelItem";
            this.PorcentajeCorrectossimpleLabelItem.Padding = new DevExpress.XtraLayout.Utils.Padding(2, 2, 5, 2);
            this.PorcentajeCorrectossimpleLabelItem.Size = new System.Drawing.Size(62, 37);
            this.PorcentajeCorrectossimpleLabelItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.PorcentajeCorrectossimpleLabelItem.Text = "0.00%";
            this.PorcentajeCorrectossimpleLabelItem.TextSize = new System.Drawing.Size(37, 13);
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.panel1;
            this.layoutControlItem2.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem2.MinSize = new System.Drawing.Size(25, 24);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(26, 138);
            this.layoutControlItem2.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem2.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem2.TextVisible = false;
            // 
            // OrigenLabelControl
            // 
            this.OrigenLabelControl.Location = new System.Drawing.Point(540, 11);
            this.OrigenLabelControl.Name = "OrigenLabelControl";
            this.OrigenLabelControl.Size = new System.Drawing.Size(0, 13);
            this.OrigenLabelControl.TabIndex = 44;
            this.OrigenLabelControl.Visible = false;
            // 
            // AnioSpinEdit
            // 
            this.AnioSpinEdit.EditValue = null;
            this.AnioSpinEdit.Location = new System.Drawing.Point(107, 6);
            this.AnioSpinEdit.Name = "AnioSpinEdit";
            this.AnioSpinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.AnioSpinEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.AnioSpinEdit.Properties.EditValueChangedFiringMode = DevExpress.XtraEditors.Controls.EditValueChangedFiringMode.Buffered;
            this.AnioSpinEdit.Properties.Mask.EditMask = "";
            this.AnioSpinEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.None;
            this.AnioSpinEdit.Size = new System.Drawing.Size(123, 20);
            this.AnioSpinEdit.TabIndex = 38;
            // 
            // MonthComboBoxEdit
            // 
            this.MonthComboBoxEdit.EditValue = null;
            this.MonthComboBoxEdit.Location = new System.Drawing.Point(330, 7);
            this.MonthComboBoxEdit.Name = "MonthComboBoxEdit";
            this.MonthComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.MonthComboBoxEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.MonthComboBoxEdit.Properties.Mask.EditMask = "";
            this.MonthComboBoxEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.None;
            this.MonthComboBoxEdit.Size = new System.Drawing.Size(132, 20);
            this.MonthComboBoxEdit.TabIndex = 42;
            // 
            // xANR110115
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1002, 579);
            this.DescripcionFormulario = "Auditoría de nóminas por fecha de pago";
            this.FechaCreacionFormulario = new System.DateTime(2019, 9, 10, 0, 0, 0, 0);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANR110115.IconOptions.Icon")));
            this.KeyPreview = true;
            this.Name = "xANR110115";
            this.ProgramadorAutor = "Ing. Juan Pérez Gómez";
            this.Text = "AUDITAR NÓMINA";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.xANR110115_FormClosing);
            this.Load += new System.EventHandler(this.xANR110012_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            this.ClientPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            this.tabControl1.ResumeLayout(false);
            this.tabPage1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gridControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Largeimage)).EndInit();
            this.panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ResumenradioGroup.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SoloEmpresasimpleLabelItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DiferenteEstatussimpleLabelItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TodossimpleLabelItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PorcentajeSoloSatsimpleLabelItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PorcentajeSoloEmpresasimpleLabelItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PorcentajeDiferentesEstatussimpleLabelItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PorcentajeTodossimpleLabelItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SoloSATsimpleLabelItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.CorrectossimpleLabelItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PorcentajeCorrectossimpleLabelItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AnioSpinEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AnioSpinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonthComboBoxEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonthComboBoxEdit.Properties)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.TabControl tabControl1;
        private AuditaNET.Controls.CTRL_GeneralAgrupacion ctrL_GeneralAgrupacion;
        private System.Windows.Forms.TabPage tabPage1;
        private DevExpress.XtraGrid.GridControl gridControl1;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        private DevExpress.XtraGrid.Columns.GridColumn OrigengridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SeriegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FoliogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaFacturaciongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TotalgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn EstatusSATgridColumn;
        private LORVAVEX.MINETRA.Satelites.Guardata.CTRL_GeneralAgrupaciones ctrL_GeneralAgrupaciones;
        private DevExpress.XtraBars.Ribbon.RibbonPage ToolsribbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ViewersribbonPageGroup;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup OptionsribbonPageGroup;
        private DevExpress.Utils.ImageCollection Largeimage;
        private DevExpress.XtraBars.BarButtonItem ComparebarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ViewXMLbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ViewRPTbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem SearchbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem PrintPreviewbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ExcelbarButtonItem;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Panel panel2;
        internal DevExpress.XtraEditors.LabelControl LabelControl2;
        internal DevExpress.XtraEditors.LabelControl LabelControl1;
        internal DevExpress.XtraEditors.SimpleButton SearchSimpleButton;
        private DevExpress.XtraBars.BarButtonItem XMLbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup DownloadsribbonPageGroup;
        private DevExpress.XtraGrid.Columns.GridColumn IdgMaestragridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaTimbradogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RazonSocialgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn EstatusEmpresagridColumn;
        private DevExpress.XtraEditors.RadioGroup ResumenradioGroup;
        private System.Windows.Forms.Panel panel5;
        private DevExpress.XtraEditors.LabelControl OrigenLabelControl;
        private DevExpress.XtraEditors.DateEdit AnioSpinEdit;
        private DevExpress.XtraEditors.DateEdit MonthComboBoxEdit;
        /// <summary>
        /// Drives the wait form used by the search and filter handlers. Callers check
        /// IsSplashFormVisible before showing or closing it.
        /// </summary>
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;
        private DevExpress.XtraGrid.Columns.GridColumn ExistsInAuditaNetgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ExistsInGuardatagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn NumEmpleadogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn DepartamentogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn IdPDFgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoNominagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn PeriodicidadPagogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaPagogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn PercepcionesgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn DeduccionesgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TotalExcentogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TotalGravadogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UbicaciongridColumn;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraLayout.SimpleLabelItem SoloSATsimpleLabelItem;
        private DevExpress.XtraLayout.SimpleLabelItem SoloEmpresasimpleLabelItem;
        private DevExpress.XtraLayout.SimpleLabelItem DiferenteEstatussimpleLabelItem;
        private DevExpress.XtraLayout.SimpleLabelItem CorrectossimpleLabelItem;
        private DevExpress.XtraLayout.SimpleLabelItem TodossimpleLabelItem;
        private DevExpress.XtraLayout.SimpleLabelItem PorcentajeCorrectossimpleLabelItem;
        private DevExpress.XtraLayout.SimpleLabelItem PorcentajeSoloSatsimpleLabelItem;
        private DevExpress.XtraLayout.SimpleLabelItem PorcentajeSoloEmpresasimpleLabelItem;
        private DevExpress.XtraLayout.SimpleLabelItem PorcentajeDiferentesEstatussimpleLabelItem;
        private DevExpress.XtraLayout.SimpleLabelItem PorcentajeTodossimpleLabelItem;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraGrid.Columns.GridColumn SubsidioCausadogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SubsidioAlEmpleogridColumn;
    }
}
