/*
 * Compares, for a chosen year and month, the status each receipt has in the EstatusSAT column with
 * the one in EstatusEmpresa, and lets the user view, download or export the rows. On load it makes
 * sure a one-column table type and the audit stored procedure exist, then builds the list of
 * origins the user may query from their permissions. A search runs LoadCFDIs on a worker thread
 * through CLS_BackgroundCallBack, and every UI change is sent back as a StepCustom code that
 * EventCallBackGral applies. The grid's data source, the five count labels and dtRegistrosTemp
 * (the snapshot the Excel export reads) form the shared state that the filter handlers keep in
 * step.
 */
using System; 
using System.Data; 
using System.Drawing; 
using System.Collections; 
using System.Collections.Generic; 
using System.IO; 
using System.Linq; 
using System.Text; 
using System.Data.SqlClient; 
using System.Windows.Forms;
using System.Security.Cryptography;
using System.Threading;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.MINETRA.WinForms.eBook;
using CrystalDecisions.CrystalReports.Engine;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using System.Diagnostics;
using LORVAVEX.EVRERA.BusinessLayer;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;

namespace AuditaNET.Forms
{
    /// <summary>
    /// Most actions are guarded by the inherited bEnableEvents flag: a handler runs only while it
    /// is true and clears it for the duration, and background work restores it through the
    /// NOWAITGRID, ERROR, FINISHED or FINALLY codes.
    /// </summary>
    public class xANR110014New : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        private CLS_gMaestraBAL m_gMaestraBAL;
        CLS_BackgroundCallBack CallBack;
        private CTRL_LoadingSplash Splash;
        private string ListaUUIDs = string.Empty;
        /// <summary>
        /// Report names looked up through CLS_ReportBAL for rows that carry an EstatusSAT value and
        /// for every PDF export; rows without one use the literal names GetComprobantes and
        /// GetRecibos instead.
        /// </summary>
        private string ReportNamegComprobante = "GetComprobantesSAT";
        private string ReportNamegRecibos = "GetRecibosSAT";
        /// <summary>
        /// Current rows as last loaded or filtered: set by LOADGRID, by SETFILTER and by the origin
        /// checkboxes, and read by ExportToExcel as the rows to export.
        /// </summary>
        private DataTable dtRegistrosTemp;
        /// <summary>
        /// Checkbox column over gridView1, created in Load; every download, viewer and report
        /// action works on its selected rows and clears the selection when it finishes.
        /// </summary>
        private GridCheckBoxRowSelector TempGridCheckMarkSelection;
        /// <summary>
        /// DataView whose RowFilter the SETFILTER code sets; ResumenradioGroup_SelectedIndexChanged
        /// points it at the grid's current view before starting the filter worker.
        /// </summary>
        private DataView dtRadioOption = new DataView();
        /// <summary>
        /// Read once in Load; its TipoFecha decides whether the query filters by stamping date or
        /// by issue date.
        /// </summary>
        private CLS_GeneralConfig_Info GeneralConfigInfo;
        Stopwatch sTpW = new Stopwatch(); //Timmer para contar tiempo de ejecucion del procedimiento

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.TabControl tabControl1;
        private AuditaNET.Controls.CTRL_GeneralAgrupacion ctrL_GeneralAgrupacion;
        private System.Windows.Forms.TabPage tabPage1;
        private DevExpress.XtraGrid.GridControl gridControl1;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        private DevExpress.XtraGrid.Columns.GridColumn OrigengridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoComprobantegridColumn;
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
        internal DevExpress.XtraEditors.ComboBoxEdit MonthComboBoxEdit;
        internal DevExpress.XtraEditors.LabelControl LabelControl2;
        internal DevExpress.XtraEditors.LabelControl LabelControl1;
        internal DevExpress.XtraEditors.SimpleButton SearchSimpleButton;
        internal DevExpress.XtraEditors.SpinEdit AnioSpinEdit;
        private DevExpress.XtraBars.BarButtonItem XMLbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup DownloadsribbonPageGroup;
        private DevExpress.XtraGrid.Columns.GridColumn IdgMaestragridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaTimbradogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RazonSocialgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn EstatusEmpresagridColumn;
        private DevExpress.XtraEditors.LabelControl TodoslabelControl;
        private DevExpress.XtraEditors.LabelControl DiferenteslabelControl;
        private DevExpress.XtraEditors.LabelControl SoloEmpresalabelControl;
        private DevExpress.XtraEditors.LabelControl SoloSATlabelControl;
        private DevExpress.XtraEditors.LabelControl CorrectoslabelControl;
        private DevExpress.XtraEditors.RadioGroup ResumenradioGroup;
        private System.Windows.Forms.Panel panel5;
        private DevExpress.XtraEditors.LabelControl OrigenLabelControl;
        private DevExpress.XtraEditors.CheckEdit NominacheckEdit;
        private DevExpress.XtraEditors.CheckEdit ProveedorescheckEdit;
        private DevExpress.XtraEditors.CheckEdit ClientescheckEdit;
        private DevExpress.XtraBars.BarButtonItem DownloadPDFBarButtonItem;
        private System.Windows.Forms.Timer timer1;

        /// <summary>
        /// The layout saved under the form's Name by the FormClosing handler is restored here; any
        /// exception while restoring is swallowed, so a missing or unreadable layout leaves the
        /// designer layout in place.
        /// </summary>
        public xANR110014New()
        {
            InitializeComponent();
            FormClosing += xANR110014_FormClosing;
            try
            {
                var dxLayout = new CLS_xtraGridControl();
                dxLayout.RestoreDevexpressLayout(Name, null, gridView1);
                
            }
            catch
            {
            }
            
        }

        public int SesionId { get; set; }
        public bool m_IsCancelledVisible { get; set; }

        /// <summary>
        /// Defaults the search period to today; the month list is zero-based, so for example March,
        /// Month 3, selects index 2, "Marzo".
        /// </summary>
        private void loadActualDate()
        {
            AnioSpinEdit.EditValue = DateTime.Now.Year;
            MonthComboBoxEdit.SelectedIndex = DateTime.Now.Month - 1;
            
            bEnableEvents = true;
            bEnableEvents = false;
        }

        /// <summary>
        /// Worker-thread body of a search; it never touches controls directly and sends each UI
        /// step to EventCallBackGral as a StepCustom code. _origen is the comma-separated text
        /// built by LoadUserPermissions, for example "Clientes,Proveedores".
        /// </summary>
        private void LoadCFDIs(int anio, int mes, string _origen, string TipoFecha)
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROGRAMMESSAGE", MssgGral = "Obteniendo los datos de comprobantes..." });

                // Clearing the grid first means that if the filtered branch below finds no rows,
                // the grid stays empty instead of showing the previous period.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LOADGRID", TableValue = null});
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "WAITGRID", StrValue = "Obteniendo los datos de comprobantes..."});
                var gMaestraBAL = new CLS_MAESTRA();
                var dtValues = new DataTable();
                dtValues.Columns.Add("Origen", typeof(string));

                // Each origin becomes one row of the table-valued @Porigen parameter, so
                // "Clientes,Proveedores" gives two rows; an empty _origen still gives one row
                // holding an empty string.
                var arr = _origen.Split(',');
                foreach (var item in arr)
                {
                    dtValues.Rows.Add(item);
                }


                Hashtable hash = new Hashtable();
                hash.Add("@ANIO", anio);
                hash.Add("@MES", mes);
                // Only the exact text "Fecha de Timbrado" selects filtering by stamping date (1);
                // any other TipoFecha, including null, sends 0.
                hash.Add("@PORFECHATIMBRADO", TipoFecha == "Fecha de Timbrado" ? 1 : 0);
                // The parameter table has a single Origen column, the same shape as the
                // dbo.TablaConValores type that VerifyIfTypeTableOrigen creates before this
                // procedure is ever called.
                hash.Add("@Porigen", dtValues);

                // Starts the stopwatch and timer1, whose ticks show the elapsed query time on the
                // splash until STOPTIMER or ERROR resets them.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "STARTTIMER" });
                DataTable dtSource = SqlHelper.GetTableFromStoredProcedure("usp_RPT_AUDITANET_AUDITORIA_NEW_opt", hash, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString, 900);
                // This unmasked copy is only held until the LOADGRID handler runs, which replaces
                // dtRegistrosTemp with the table actually bound.
                dtRegistrosTemp = dtSource.Copy();

                var _permissionBal = new CLS_PermissionBAL();
                var permisos = _permissionBal.GetUserPermissionsOverAuditaNet();
                if (permisos != null)
                {
                    // Masking only runs when the user lacks at least one of the first three flags.
                    // It rewrites RFC and RazonSocial with "*****" in place. Other handlers use
                    // that exact text to refuse viewing or downloading the row.
                    if (!permisos[0] || !permisos[1] || !permisos[2])
                    {
                        // Flags 0, 1 and 2 govern masking for Clientes, Proveedores and Recibos de
                        // Nómina in that order; a row of any other origin is never masked.
                        foreach (DataRow dr in dtSource.Rows)
                        {
                            var origen = dr["Origen"].ToString();
                            if (!permisos[0] && origen == "Clientes")
                            {
                                dr["RFC"] = "*****";
                                dr["RazonSocial"] = "*****";
                            }
                            if (!permisos[1] && origen == "Proveedores")
                            {
                                dr["RFC"] = "*****";
                                dr["RazonSocial"] = "*****";
                            }
                            if (!permisos[2] && origen == "Recibos de Nómina")
                            {
                                dr["RFC"] = "*****";
                                dr["RazonSocial"] = "*****";
                            }
                        }
                    }
                }
                // With no permission data, or with neither flag 5 nor flag 2, the Select keeps
                // only rows whose Origen is not payroll and binds a copy of them; if every row is
                // payroll, no LOADGRID is sent and the grid stays cleared.
                if (permisos == null || (!permisos[5] && !permisos[2]))
                {
                    var dtRowsToRemove = dtSource.Select("Origen<>'Recibos de Nómina'");
                    if (dtRowsToRemove.Length > 0)
                    {                            
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LOADGRID", TableValue = dtRowsToRemove.CopyToDataTable() });
                    }
                }
                else
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LOADGRID", TableValue = dtSource});
                }

                // Closes the splash opened by WAITGRID and re-enables the guarded handlers.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "NOWAITGRID"});

                // A new data set invalidates any checked rows, so the selection is cleared before
                // totals are counted.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CLEARSELECTION"});

                // Totals are only recounted when the user holds at least one of the four origin
                // flags; otherwise the labels keep their previous values.
                if (permisos != null && (permisos[0] || permisos[1] || permisos[2] || permisos[5]))
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "GETTOTALS"});
                }

                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "STOPTIMER" });
            }
            catch (Exception ex)
            {
                // Only the message is reported; the ERROR handler hides the splash, stops the
                // timer and re-enables events, standing in for NOWAITGRID and STOPTIMER on this
                // path.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", StrValue = ex.Message});
            }
            finally
            {   
                // Runs on both paths so the status bar text set at the start is always cleared.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROGRAMMESSAGE", MssgGral = string.Empty});
            }
        }

        /// <summary>
        /// Turns a layout XML string into a UTF-8 memory stream rewound to position 0 and applies
        /// it to the given view.
        /// </summary>
        private void restoreFromStream(string resource, GridView view)
        {
            Stream stream = new MemoryStream(Encoding.UTF8.GetBytes(resource));
            stream.Seek(0, SeekOrigin.Begin);
            view.RestoreLayoutFromStream(stream); 
        }

        /// <summary>
        /// Counts come from the bound DataTable, not from the view, so a radio-group RowFilter does
        /// not change them, while the origin checkboxes do because GetComprobantesFiltrados
        /// reapplies them. With 10 rows where 6 match, 2 have only EstatusSAT, 1 has only
        /// EstatusEmpresa and 1 differs, the labels read 6, 2, 1, 1 and 10. An empty or missing
        /// table leaves the labels untouched.
        /// </summary>
        private void GetTotals()
        {
            var dtData = (DataTable)gridControl1.DataSource;
            if (dtData != null && dtData.Rows.Count > 0)
            {
                var dtSource = GetComprobantesFiltrados(dtData);
                // A comparison with a null value is not true in a DataTable expression, so rows
                // missing either status never count as correct; string comparison follows the
                // table's CaseSensitive setting.
                object iCorrectosRows = dtSource.Compute("count(uuid)", "EstatusSAT = EstatusEmpresa");
                if (iCorrectosRows != null && iCorrectosRows != DBNull.Value)
                CorrectoslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(iCorrectosRows));

                object iSoloSAtRows = dtSource.Compute("Count(uuid)", "EstatusSAT is not null and EstatusEmpresa is null");
                if (iSoloSAtRows != null && iSoloSAtRows != DBNull.Value)
                SoloSATlabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(iSoloSAtRows));

                object iSoloEmpresaRows = dtSource.Compute("Count(uuid)", "EstatusSAT is null and EstatusEmpresa is not null");
                if (iSoloEmpresaRows != null && iSoloEmpresaRows != DBNull.Value)
                SoloEmpresalabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(iSoloEmpresaRows));

                object iDeferenteRows = dtSource.Compute("Count(uuid)", "EstatusSAT is not null and EstatusEmpresa is not null and EstatusSAT <> EstatusEmpresa");
                if (iDeferenteRows != null && iDeferenteRows != DBNull.Value)
                DiferenteslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(iDeferenteRows));

                object iTotalRows = dtSource.Compute("Count(uuid)","");
                if (iTotalRows != null && iTotalRows != DBNull.Value)
                TodoslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(iTotalRows));
                // The filtered copy is a temporary table built only for these counts, so it is
                // disposed here.
                dtSource.Dispose();
            }
        }

        /// <summary>
        /// Runs once from Load while bEnableEvents is false, so unchecking a box here does not
        /// trigger OrigencheckEdit_CheckedChanged. Clientes and Proveedores use flags 0 and 1, and
        /// the payroll checkbox and origin use flag 5, not the flag 2 that LoadCFDIs uses for
        /// masking.
        /// </summary>
        private void LoadUserPermissions()
        {
            try
            {
                var _permissionBal = new CLS_PermissionBAL();
                var permisos = _permissionBal.GetUserPermissionsOverAuditaNet();
                if (permisos != null)
                {
                    if (!permisos[0])
                    {
                        ClientescheckEdit.Checked = false;
                        ClientescheckEdit.Enabled = false;
                    }
                    if (!permisos[1])
                    {
                        ProveedorescheckEdit.Checked = false;
                        ProveedorescheckEdit.Enabled = false;
                    }
                    if (!permisos[5])
                    {
                        NominacheckEdit.Checked = false;
                        NominacheckEdit.Enabled = false;
                    }
                    // Builds the origin list LoadCFDIs sends to the procedure; for example flags 0
                    // and 5 give "Clientes,Recibos de Nómina". The text is appended, so a second
                    // call would duplicate the entries.
                    if (permisos[0])
                    {
                        OrigenLabelControl.Text += (OrigenLabelControl.Text != string.Empty ? ",Clientes" : "Clientes");
                        
                    }
                    if (permisos[1])
                    {
                        OrigenLabelControl.Text += (OrigenLabelControl.Text != string.Empty ? ",Proveedores" : "Proveedores");
                    }
                    if (permisos[5])
                    {
                        OrigenLabelControl.Text += (OrigenLabelControl.Text != string.Empty ? ",Recibos de Nómina" : "Recibos de Nómina");
                    }
                }
                
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("LoadUserPermissions: {0}", ex.Message));
            }
        }

        /// <summary>
        /// UUIDProce is inserted as-is between the parentheses of an IN list, so the caller must
        /// supply values already quoted and comma-separated, for example 'a','b'.
        /// </summary>
        private void GetTotalesSeleccionados(string UUIDProce)
        {
            try
            {
                if (TempGridCheckMarkSelection.SelectedCount > 0)
                {
                    var dtData = (DataTable)gridControl1.DataSource;
                    object iCorrectosRows = dtData.Compute("count(uuid)", string.Format("EstatusSAT = 'EstatusEmpresa' and UUID in ({0})",UUIDProce));
                    if (iCorrectosRows != null && iCorrectosRows != DBNull.Value)
                        CorrectoslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(iCorrectosRows));

                    object iSoloSAtRows = dtData.Compute("Count(uuid)", string.Format("EstatusSAT is not null and EstatusEmpresa is null and UUID in ({0})", UUIDProce));
                    if (iSoloSAtRows != null && iSoloSAtRows != DBNull.Value)
                        SoloSATlabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(iSoloSAtRows));

                    object iSoloEmpresaRows = dtData.Compute("Count(uuid)", string.Format("EstatusSAT is null and EstatusEmpresa is not null and UUID in ({0})", UUIDProce));
                    if (iSoloEmpresaRows != null && iSoloEmpresaRows != DBNull.Value)
                        SoloEmpresalabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(iSoloEmpresaRows));

                    object iDeferenteRows = dtData.Compute("Count(uuid)", string.Format("EstatusSAT is not null and EstatusEmpresa is not null and EstatusSAT <> EstatusEmpresa and UUID in ({0})", UUIDProce));
                    if (iDeferenteRows != null && iDeferenteRows != DBNull.Value)
                        DiferenteslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(iDeferenteRows));

                    object iTotalRows = dtData.Compute("Count(uuid)", string.Format("UUID in ({0})", UUIDProce));

                    if (iTotalRows != null && iTotalRows != DBNull.Value)
                        TodoslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(iTotalRows));
                }
                else
                {
                    ResumenradioGroup.SelectedIndex = 4;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + System.Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            finally
            {
                
            }
        }

        /// <summary>
        /// Clone copies only the schema, so the result starts empty and gains the rows of each
        /// checked origin in the order Clientes, Proveedores, payroll; with no box checked an empty
        /// table of the same shape is returned.
        /// </summary>
        private DataTable GetComprobantesFiltrados(DataTable dtComprobantes)
        {
            var dt = dtComprobantes.Clone();

            if (ClientescheckEdit.Checked)
            {
                var rows = dtComprobantes.Select("Origen = 'Clientes'");
                if (rows != null && rows.Length > 0)
                    rows.CopyToDataTable(dt, LoadOption.PreserveChanges);
            }
            if (ProveedorescheckEdit.Checked)
            {
                var rows = dtComprobantes.Select("Origen = 'Proveedores'");
                if (rows != null && rows.Length > 0)
                    rows.CopyToDataTable(dt, LoadOption.PreserveChanges);
            }
            if (NominacheckEdit.Checked)
            {
                var rows = dtComprobantes.Select("Origen = 'Recibos de Nómina'");
                if (rows != null && rows.Length > 0)
                    rows.CopyToDataTable(dt, LoadOption.PreserveChanges);
            }

            return dt;
        }

        /// <summary>
        /// Worker-thread body for the summary radio group; dgvSource is the same DataView the
        /// SETFILTER handler filters, so the filter strings here are only text sent back to the UI
        /// thread.
        /// </summary>
        private void getResumenRadioGroup(DataView dgvSource,int RadioButtonOption)
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROGRAMMESSAGE", StrValue = "Guardando los datos modificados..." });

                // With no view or no rows nothing is filtered, but the finally block still sends
                // FINALLY so the guard and cursor are restored.
                if (dgvSource != null && dgvSource.Table.Rows.Count > 0)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "WAITGRID", StrValue = "Filtrando los datos..." });

                    switch (RadioButtonOption)
                    {
                        case 0:
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SETFILTER", StrValue = "EstatusSAT = EstatusEmpresa" });
                            break;
                        case 1:
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SETFILTER", StrValue = "EstatusEmpresa is null" });
                            break;
                        case 2:
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SETFILTER", StrValue = "EstatusSAT is null" });
                            break;
                        case 3:
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SETFILTER", StrValue = "EstatusEmpresa is not null and EstatusSAT is not null and EstatusEmpresa <> EstatusSAT" });
                            break;
                        case 4:
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SETFILTER", StrValue = "" });
                            break;
                        default:
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SETFILTER", StrValue = "" });
                            break;
                    }
                    // Filtering changes which rows are visible, so the checked rows are cleared
                    // before GETTOTALS recounts.
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CLEARSELECTION"});
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "GETTOTALS" });
                }
            }
            catch (Exception ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", StrValue = ex.Message + System.Environment.NewLine + ex.StackTrace });
            }
            finally
            {
                // FINALLY hides the splash opened by WAITGRID and re-enables events, since no
                // NOWAITGRID is sent on this path.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINALLY" });
            }
        }

        private void CreateProcedure()
        {
            try
            {
                var exist = verifyIfStoredExists("usp_RPT_AUDITANET_AUDITORIA_NEW_opt");
                if (exist == false)
                {
                    var _gMaestraTAbleName = new CLS_MAESTRA();
                    string gMaestraTableName = _gMaestraTAbleName.GetHeaderTableName("gMaestra");
                    var SQLPROCEDURE = Resources.AuditoriaNuevo_OPT;
                    SQLPROCEDURE = SQLPROCEDURE.Replace("@gMaestra@", gMaestraTableName);
                    SqlHelper.ExecuteScalar(SQLPROCEDURE.ToString(), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString, 900);
                }
            }
            catch (Exception ex)
            {
                // Prefixing the message lets the message box shown by Load tell which setup step
                // failed.
                throw new Exception(string.Format("CreateProcedure:{0}", ex.Message));
            }
        }

        /// <summary>
        /// Looks the name up in sysobjects regardless of object type and returns the 1 or 0 the
        /// batch selects as a bool; single quotes are doubled and a null name is searched as an
        /// empty one.
        /// </summary>
        private bool verifyIfStoredExists(string StoredName)
        {
            try
            {
                var consulta = new StringBuilder();
                consulta.AppendLine("IF EXISTS (SELECT * FROM sysobjects WHERE name='" + (StoredName ?? string.Empty).Replace("'", "''") + "') BEGIN");
                consulta.AppendLine("SELECT 1");
                consulta.AppendLine("END");
                consulta.AppendLine("ELSE BEGIN");
                consulta.AppendLine("SELECT 0");
                consulta.AppendLine("END");
                return Convert.ToBoolean(SqlHelper.ExecuteScalar(consulta.ToString(), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString, 900));
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Creates the one-column table type only when TYPE_ID finds none, so repeated loads leave
        /// an existing type alone; Load runs it before CreateProcedure.
        /// </summary>
        private void VerifyIfTypeTableOrigen()
        {
            try
            {
                var consulta = new StringBuilder();
                consulta.AppendLine("IF TYPE_ID(N'TablaConValores') IS NULL BEGIN");
                consulta.AppendLine("CREATE TYPE dbo.TablaConValores as table (");
                consulta.AppendLine("Origen varchar(50) )");
                consulta.AppendLine("END");
                SqlHelper.ExecuteScalar(consulta.ToString(), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString, 900);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Setup order matters: the splash and configuration come first, then the database objects
        /// the search needs, then the default date, the row selector, the permission-driven origins
        /// and finally the callback wiring. An exception skips every remaining step, including the
        /// CallBack that all background actions rely on.
        /// </summary>
        private void xANR110012_Load(object sender, EventArgs e)
        {
            if (bEnableEvents == true)
            {
                bEnableEvents = false;

                try
                {
                    Splash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.Progressive, DevExpress.Utils.HorzAlignment.Default);
                    FormNameBarStaticItem.Caption = Name;
                    SetProgramMessage("Cargando información");
                    CLS_GeneralConfig_BAL _GeneralConfig_BAL = new CLS_GeneralConfig_BAL();
                    GeneralConfigInfo = _GeneralConfig_BAL.GetGeneralConfigInfo();
                    
                    VerifyIfTypeTableOrigen();
                    CreateProcedure();
                    loadActualDate();
                    TempGridCheckMarkSelection = new GridCheckBoxRowSelector(gridView1);
                    LoadUserPermissions();

                    CallBack = new CLS_BackgroundCallBack();
                    CallBack.GralCallBack += this.EventCallBackGral;
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + System.Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally { bEnableEvents = true; SetProgramMessage(""); }
            }
        }

        /// <summary>
        /// Validates the period, asks for confirmation and then queries on a worker thread; the
        /// year must be 2011 or later.
        /// </summary>
        private void SearchSimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents == true)
            {
                
                try
                {
                    if (Convert.ToInt32(AnioSpinEdit.EditValue) < 2011) throw new Exception("Debe establecer un año superior al 2010");
                    if (string.IsNullOrEmpty(MonthComboBoxEdit.SelectedItem.ToString())) throw new Exception("Debe establecer un mes");
                    if (MessageBox.Show(string.Format("Debido al volumen de información el proceso de consulta tomara aproximadamente 00:01:30 minutos, ¿Desea continuar?"), "Seleccione una opción", MessageBoxButtons.YesNo) == DialogResult.No)
                    {
                        return;
                    }
                    ResumenradioGroup.SelectedIndex = 4;
                    // The period, origins and date type are read into locals here so that the
                    // worker thread only receives plain values; mes is the one-based month, so
                    // index 0 becomes 1.
                    var anio = Convert.ToInt32(AnioSpinEdit.EditValue);
                    var mes = MonthComboBoxEdit.SelectedIndex + 1;
                    var origen = OrigenLabelControl.Text;
                    var tipoFecha = GeneralConfigInfo.TipoFecha;

                    CallBack.RunMethod(new Thread(new ThreadStart(() => LoadCFDIs(anio, mes, origen, tipoFecha))));
                    
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + System.Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
            }
        }

        /// <summary>
        /// UI-side dispatcher for every StepCustom code the worker methods send; codes it does not
        /// list are ignored. WAITGRID and NOWAITGRID bracket background work by clearing and
        /// setting bEnableEvents, while ERROR, FINISHED and FINALLY restore it on their paths.
        /// </summary>
        private void EventCallBackGral(object sender, CLS_BackgroundResponse e)
        {
            if (e.Response != null)
            {
                switch (e.Response.StepCustom)
                {
                    case "LOADGRID":
                        gridControl1.DataSource = e.Response.TableValue;
                        // The bound table and the export snapshot become the same object here, so
                        // later origin or radio filters replace this reference with a new table
                        // rather than changing it.
                        dtRegistrosTemp = e.Response.TableValue;
                        break;
                    case "WAITGRID":
                        bEnableEvents = false;
                        Splash.Show("Espere un momento", e.Response.StrValue);
                        break;
                    case "NOWAITGRID":
                        bEnableEvents = true;
                        Splash.Hide();
                        break;
                    case "CLEARSELECTION":
                        TempGridCheckMarkSelection.ClearSelection();
                        break;
                    case "PROGRAMMESSAGE":
                        SetProgramMessage(e.Response.MssgGral);
                        break;
                    case "SHOWMSSG":
                        SetProgramMessage(e.Response.MssgGral);
                        MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        break;
                    case "GETTOTALS":
                        GetTotals();
                        break;
                    case "GETDATAVIEW":
                        dtRadioOption = (DataView)e.Response.Obj;
                        break;
                    case "SETFILTER":
                        dtRadioOption.RowFilter = e.Response.StrValue;
                        // ToTable copies only the rows passing the new filter, so the Excel export
                        // sees exactly what the radio option shows.
                        dtRegistrosTemp = dtRadioOption.ToTable();
                        break;
                    case "ERROR":
                        bEnableEvents = true;
                        Splash.Hide();
                        sTpW.Reset();
                        timer1.Enabled = false;
                        MessageBox.Show(e.Response.StrValue, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        break;
                    case "SHOWSPLASH":
                        Splash.Show(e.Response.MssgGral, e.Response.MssgDet);
                        break;
                    case "HIDESPLASH":
                        Splash.Hide();
                        break;
                    case "SHOWLOADING":
                        bEnableEvents = true;
                        Cursor = Cursors.WaitCursor;
                        Splash.SetProgressValue(0);
                        Splash.Show("Espere un momento", "Procesando...");
                        break;
                    case "PROGRESS":
                        Splash.SetDescription(string.Format("Procesando registros del {0}", e.Response.StrValue));

                        break;
                    case "FINISHED":
                        bEnableEvents = true;
                        Cursor = Cursors.Default;
                        sTpW.Reset();
                        timer1.Enabled = false;
                        Splash.Hide();
                        break;
                    case "STARTTIMER":
                        sTpW.Start();

                        timer1.Enabled = true;
                        break;
                    case "STOPTIMER":
                        sTpW.Reset();
                        timer1.Enabled = false;
                        break;
                    case "FINALLY":
                        bEnableEvents = true;
                        Splash.Hide();
                        Cursor = Cursors.Default;
                        SetProgramMessage("");
                        break;


                }
            }
        }
        
        private void SearchbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (gridView1.IsFindPanelVisible) gridView1.HideFindPanel(); else gridView1.ShowFindPanel();
        }

        private void PrintPreviewbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            gridView1.ShowPrintPreview();
        }

  
    
        /// <summary>
        /// Exports the month currently selected in the editors: for February 2024 the range is 1 to
        /// 29 February. Cancelling the save dialog gives an empty name and stops here; the finally
        /// block re-enables events as soon as the worker thread has been started, not when the
        /// export ends.
        /// </summary>
        private void ExcelbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents == true)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {
                    if (gridView1.RowCount <= 0) throw new Exception("El periodo y los filtros establecidos no cuentan con ningún registro");
                    int Anio = Convert.ToInt32(AnioSpinEdit.EditValue);
                    int Mes = MonthComboBoxEdit.SelectedIndex + 1;
                    DateTime FirstDate, LastDate;
                    FirstDate = new DateTime(Anio, Mes, 1);
                    LastDate = LastDay(FirstDate);
                    string FinalFileName = CreateNameAndSelectPathFile();
                    if (string.IsNullOrEmpty(FinalFileName)) return;
                    

                    CallBack.RunMethod(new Thread(new ThreadStart(() => ExportToExcel(Mes, Anio, FirstDate, LastDate, FinalFileName))));
                    
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información");
                }
                finally
                {
                    bEnableEvents = true; Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Worker-thread body that writes dtRegistrosTemp to a workbook with one sheet per day of
        /// the range that has rows, after a first Totales sheet. Rows are matched to a day by
        /// FechaFacturacion being from that day's date up to, but not including, the next day's,
        /// both given as yyyy-MM-dd text. Days without rows add no sheet.
        /// </summary>
        public void ExportToExcel(int Anio,int Mes, DateTime DateInicio, DateTime DateFin, string FinalFileName)
        {
            try
            {
                var mssgError = string.Empty;
                int contadorHojas = 0;
                SpreadsheetGear.IWorkbook workbook = SpreadsheetGear.Factory.GetWorkbook();

                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING" });

                // Buffer for one part of a day with more than 50000 rows; it is replaced by a
                // fresh clone after each part is written.
                DataTable auxDt = dtRegistrosTemp.Clone();//este dt toma los datos y los pasa a la hoja del exvel

                for (DateTime Fecha = DateInicio; Fecha <= DateFin; Fecha = Fecha.AddDays(1))
                {
                    DateTime auxFecha = Fecha;
                    DataTable ComprobantesTemp = new DataTable();
                    ComprobantesTemp = dtRegistrosTemp.Clone();
                    var foundRows = dtRegistrosTemp.Select(string.Format("FechaFacturacion >= '{0}' AND FechaFacturacion<'{1}'",Fecha.Date.ToString("yyyy-MM-dd"),(Fecha.Date.AddDays(1)).ToString("yyyy-MM-dd")));

                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROGRESS", StrValue = Fecha.Day + "-" +Fecha.ToString("MMMM") + "-" + Fecha.Year});

                    foreach (DataRow row in foundRows)
                    {
                        ComprobantesTemp.ImportRow(row);
                    }
                    foundRows = null;

                    if (ComprobantesTemp != null && ComprobantesTemp.Rows.Count > 0)
                    {
                        // Sheet size cap: a day with 120000 rows is written as parts of 50000,
                        // 50000 and 20000 rows, named for example "5-marzo_Parte1" to "_Parte3",
                        // with the month name in the current culture.
                        int limite = 50000;

                        if (ComprobantesTemp.Rows.Count > limite)
                        {
                            int contador = 0;
                            int filaReco = 1;
                            int parte = 1;

                            ComprobantesTemp.AsEnumerable().ToList().ForEach(dtrow =>
                            {
                                auxDt.ImportRow(dtrow);
                                // A part is flushed when it reaches the cap or when the last row
                                // of the day is reached; with exactly 100000 rows both conditions
                                // meet on the last row and it is flushed once.
                                if (++contador == limite || filaReco == ComprobantesTemp.Rows.Count)
                                {
                                    // The very first data write puts the totals on Worksheets[0],
                                    // which the code expects the new workbook to have, and
                                    // SetTotalsTab adds the sheet the data goes to, so only later
                                    // writes add their own sheet.
                                    if (contadorHojas != 0)
                                    {
                                        workbook.Worksheets.Add(); // agregando otra hoja
                                    }
                                    if(contadorHojas == 0)
                                    {
                                        SetTotalsTab(workbook, contadorHojas);
                                        contadorHojas++;
                                    }

                                    SpreadsheetGear.IWorksheet worksheet = workbook.Worksheets[contadorHojas];
                                    SpreadsheetGear.IRange cell = worksheet.Cells["A1"];   
                                    cell.CopyFromDataTable(auxDt, SpreadsheetGear.Data.SetDataFlags.AllAsString);
                                    worksheet.UsedRange.Columns.AutoFit();
                                   
                                    string t1 = string.Format("{0}-{1}_Parte{2}", Fecha.Day, Fecha.ToString("MMMM"), parte);
                                    worksheet.Name = t1;

                                    auxDt = new DataTable();
                                    auxDt = dtRegistrosTemp.Clone();

                                    contador = 0;//cuenta cuantos registros lleva del dtComprobante
                                    parte++;// para ponerlo al final del nombre de la pestaña
                                    contadorHojas++;// para aumentar las pestañas despues de pasar las liimtes de renglones
                                }
                                filaReco++;
                            });
                        }
                        else
                        {

                            if (contadorHojas != 0)
                            {
                                workbook.Worksheets.Add(); // agregando otra hoja
                            }
                            int auxContHojas = contadorHojas;
                            if (contadorHojas == 0)
                            {
                                SetTotalsTab(workbook, contadorHojas);
                                contadorHojas++;
                            }
                            SpreadsheetGear.IWorksheet worksheet = workbook.Worksheets[contadorHojas];
                            SpreadsheetGear.IRange cell = worksheet.Cells["A1"];
                            cell.CopyFromDataTable(ComprobantesTemp, SpreadsheetGear.Data.SetDataFlags.AllAsString);

                            string t1 = Convert.ToString(Fecha.Day + "-" +Fecha.ToString("MMMM"));
                            worksheet.Name = t1;
                            worksheet.UsedRange.Columns.AutoFit();
                            contadorHojas++;
                        }

                    }
                }

                // No sheet was written for any day, so the file saved below is deleted again after
                // saving and ShowFileExport then finds nothing to offer.
                if (contadorHojas == 0)
                {
                    mssgError = "No se encontró información en el periodo seleccionado.";
                }
                // An older file with the same name is removed before saving; a failure to delete
                // it is ignored.
                if (File.Exists(FinalFileName)) // Verificar que el archivo no exista
                {
                    try
                    { File.Delete(FinalFileName); }
                    catch (Exception Lf)
                    { }
                }


                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROGRESS", StrValue = "Guardando Información en disco" });

                // The workbook is saved as Excel 97-2003 for .xls and as Open XML when the
                // extension chosen in the dialog is .xlsx.
                workbook.SaveAs(FinalFileName, string.Equals(Path.GetExtension(FinalFileName), ".xlsx", StringComparison.OrdinalIgnoreCase) ? SpreadsheetGear.FileFormat.OpenXMLWorkbook : SpreadsheetGear.FileFormat.Excel8);
                workbook.Close();
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
                
                if (contadorHojas == 0)
                {
                    if (File.Exists(FinalFileName)) // Verificar que el archivo no exista
                    {
                        try
                        { File.Delete(FinalFileName); }
                        catch (Exception Lf)
                        { }
                    }
                }

            }
            catch (Exception Ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", StrValue = string.Format("ExportToExcel: {0}",Ex.Message) });
            }
            finally
            {
                // Runs after success or failure: the splash is hidden first, then the open prompt
                // appears only if the file exists on disk, and a failure while opening is reported
                // as ERROR.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "HIDESPLASH" });
                try
                {
                    ShowFileExport(FinalFileName);
                }
                catch (Exception Ex)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", StrValue = string.Format("ExportToExcel: {0}", Ex.Message) });
                }


            }
        }

        /// <summary>
        /// Writes the summary table at C7 of the given sheet, names it Totales and then adds a new
        /// worksheet, which is the sheet ExportToExcel writes the first day's data to.
        /// </summary>
        public void SetTotalsTab(SpreadsheetGear.IWorkbook workbook, int contadorHojas)
        {
            try
            {
                SpreadsheetGear.IWorksheet worksheet = workbook.Worksheets[contadorHojas];
                SpreadsheetGear.IRange cell = worksheet.Cells["C7"];


                cell.CopyFromDataTable(dtTotalesFiltro(), SpreadsheetGear.Data.SetDataFlags.AllAsString);
                worksheet.UsedRange.Columns.AutoFit();
                worksheet.Name = "Totales";
                //Posición de celdas de información
                cell[0, 0, 0, 1].Interior.Color = Color.FromArgb(37, 133, 158);
                cell[0, 0, 0, 1].Font.Size = 12;
                cell[0, 0, 0, 1].Font.Bold = true;

                worksheet.UsedRange.Columns.AutoFit();
                workbook.Worksheets.Add();

            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Builds a two-column table with one row per radio item, pairing each description with the
        /// text of the matching count label, so it reflects whatever counts the labels last showed;
        /// a description that matches none gets an empty value. The column names, spaces included,
        /// become the header text on the Totales sheet.
        /// </summary>
        public DataTable dtTotalesFiltro()
        {
            try
            {
                DataColumn dc;
                DataRow dr;
                DataTable dtTotales = new DataTable();

                dc = new DataColumn();
                dc.DataType = System.Type.GetType("System.String");
                dc.ColumnName = " Filtrado ";
                dtTotales.Columns.Add(dc);

                dc = new DataColumn();
                dc.DataType = System.Type.GetType("System.String");
                dc.ColumnName = " Cantidad de Registros  ";
                dtTotales.Columns.Add(dc);

                for (int i = 0; i < ResumenradioGroup.Properties.Items.Count; i++)
                {
                    dr = dtTotales.NewRow();
                    var filtro = ResumenradioGroup.Properties.Items[i].Description;
                    dr[" Filtrado "] = filtro;
                    dr[" Cantidad de Registros  "] = filtro == "Correctos" ? CorrectoslabelControl.Text
                                    : filtro == "Solo los tiene el SAT" ? SoloSATlabelControl.Text
                                    : filtro == "Solo los tiene la empresa" ? SoloEmpresalabelControl.Text
                                    : filtro == "Diferentes en Estatus" ? DiferenteslabelControl.Text
                                    : filtro == "Todos" ? TodoslabelControl.Text
                                    : "";

                    dtTotales.Rows.Add(dr);
                }

                return dtTotales;
            }
            catch (Exception ex)
            {

                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Asks before opening and does nothing when the file does not exist; an error from the
        /// opener is rethrown with its message.
        /// </summary>
        public void ShowFileExport(string FinalFileName)
        {
            if (File.Exists(FinalFileName))
            {
                if (MessageBox.Show(string.Format("Información exportada, ¿Desea abrir el archivo Excel?\n"), "Seleccione una opción", MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    try
                    {
                        LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.OpenExcelFile(FinalFileName);
                    }
                    catch (Exception ex)
                    {
                        throw new Exception(ex.Message);
                    }
                }
            }
        }

        /// <summary>
        /// Moves to day 1, adds a month and steps back one day: for 10 February 2024 that is 1
        /// March less one day, 29 February.
        /// </summary>
        public DateTime LastDay(DateTime dateTime)
        {
            DateTime FirstDay = new DateTime(dateTime.Year, dateTime.Month, 1);
            return FirstDay.AddMonths(1).AddDays(-1);
        }

        /// <summary>
        /// Offers .xls first (FilterIndex is one-based) and .xlsx second; the dialog result is not
        /// checked, so a cancelled dialog returns the empty FileName the caller treats as cancel.
        /// The chosen extension later decides the save format.
        /// </summary>
        public string CreateNameAndSelectPathFile()
        {
            try
            {
                SaveFileDialog sfd = new SaveFileDialog();
                sfd.Filter = "Documentos de Excel 97(*.xls)|*.xls|Documentos de Excel(*.xlsx)|*.xlsx";
                sfd.FilterIndex = 1;
                sfd.RestoreDirectory = true;
                sfd.Title = "Ingrese el nombre del archivo";
                sfd.ShowDialog();
                return sfd.FileName;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Shows one Crystal report for all checked rows; each row is checked first, and a masked
        /// row or a second origin stops the action before anything is fetched. The report and the
        /// QR data come from the first checked row only.
        /// </summary>
        private void RPTbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents == true)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        string origenDiferente = null;
                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            DataRowView Row = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i);
                            if (Row["RFC"].ToString() == "*****")
                            {
                                MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                // Returning from inside the try still runs the finally block, so
                                // the selection is cleared and events are re-enabled.
                                return;
                            }
                            if (string.IsNullOrEmpty(origenDiferente)) origenDiferente = Row["Origen"].ToString();
                            else if (string.Compare(origenDiferente, Row["Origen"].ToString(), true) != 0)
                            {
                                MessageBox.Show("Unicamente debe seleccionar comprobantes del mismo origen.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                return;
                            }
                        }
                        var reportBal = new CLS_ReportBAL();
                        CLS_ReportInfo _identifiedReport = null;
                        CLS_gMaestraInfo gMaestraInfo = null;
                        var Row1 = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0);

                        // A row with an EstatusSAT value is loaded through the SAT-side business
                        // object and uses the SAT report names; a row without one uses
                        // CLS_gMaestraBAL and the plain report names. The payroll test compares
                        // the trimmed Origen exactly with "Recibos de Nómina".
                        if (!string.IsNullOrEmpty(Row1["EstatusSAT"].ToString()))
                        {
                            var gMaestraBal = new CLS_gMaestraSAT_BAL();
                            gMaestraInfo = gMaestraBal.GetEntityObjects(Convert.ToInt32(Row1["IdgMaestra"]));

                            if (string.Equals(gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                                _identifiedReport = reportBal.GetReport(ReportNamegRecibos);
                            else
                                _identifiedReport = reportBal.GetReport(ReportNamegComprobante);
                        }
                        else
                        {
                            var gmaestrabal = new CLS_gMaestraBAL();
                            gMaestraInfo = gmaestrabal.GetEntityObjects(Convert.ToInt32(Row1["IdgMaestra"]));

                            if (string.Equals(gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                                _identifiedReport = reportBal.GetReport("GetRecibos");
                            else
                                _identifiedReport = reportBal.GetReport("GetComprobantes");
                        }

                        if (_identifiedReport == null) throw new Exception("No se ha encontrado el reporte.");
                        var arrIds = new ArrayList();
                        var gMaestraIds = string.Empty;
                        // All checked ids are joined into one comma-separated string, for example
                        // "15,22,31", and passed as the single element of arrIds.
                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            DataRowView drSelected = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i);
                            gMaestraIds = string.IsNullOrEmpty(gMaestraIds) ? drSelected["IdgMaestra"].ToString() : string.Format("{0},{1}", gMaestraIds, drSelected["IdgMaestra"].ToString());
                        }
                        arrIds.Add(gMaestraIds);
                        //Código añadido 12.08.2020
                        var QRCodeBal = new CLS_QRCodeBAL();
                        var gComprobanteInfo = new CLS_gComprobanteInfo();
                        var gComproanteBal = new CLS_gComproanteSAT_BAL();

                        gComprobanteInfo = gComproanteBal.GetEntityObject(Convert.ToInt32(gMaestraInfo.ID));

                        if (gComprobanteInfo != null)
                        {
                            // The QR record is stored under key 99 for the first row's ID only,
                            // and the finally block below deletes it even when PerformReport
                            // throws.
                            QRCodeBal.BuildAndInsertQRCode(99, gMaestraInfo.ID, gMaestraInfo.Total, gMaestraInfo.TipoDeCambio,
                             gMaestraInfo.VersionCFDI, gComprobanteInfo.SelloCFD, gMaestraInfo.RFCEmisor, gMaestraInfo.RFCReceptor, gMaestraInfo.uuid, 2);
                        }
                        //Fin de código añadido 12.08.2020

                        var rpt = new CLS_Report();
                        try
                        {
                            rpt.PerformReport(_identifiedReport.Id, arrIds, 0);
                        }
                        finally
                        {
                            //Código añadido 12.08.2020
                            QRCodeBal.DeleteQRCode(99, gMaestraInfo.ID);
                            //Fin de código añadido 12.08.2020
                        }


                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    // The selection is cleared on every path, including the early returns and
                    // errors above.
                    TempGridCheckMarkSelection.ClearSelection();
                    bEnableEvents = true; Cursor = Cursors.Default;
                }
            }
        }
    
        /// <summary>
        /// Opens the viewer form for the first checked row only; a masked row shows the refusal
        /// message instead. The row's EstatusSAT decides which business object loads it, as in the
        /// report action.
        /// </summary>
        private void VewXmlbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents == true)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        CLS_gMaestraInfo gMaestraInfo = null;
                        var Row = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0);
                        if (Row["RFC"].ToString() != "*****"){
                            if (!string.IsNullOrEmpty(Row["EstatusSAT"].ToString()))
                            {
                                var gMaestraBal = new CLS_gMaestraSAT_BAL();
                                gMaestraInfo = gMaestraBal.GetEntityObjects(Convert.ToInt32(Row["IdgMaestra"]));
                                // A hyphenated UUID is 36 characters, so only a longer uuid value
                                // has its XML fetched separately through GetGenericXML.
                                if (gMaestraInfo.uuid.Length > 36)
                                {
                                    gMaestraInfo.XML = gMaestraBal.GetGenericXML(gMaestraInfo.uuid);
                                }
                            }
                            else
                            {
                                var gmaestrabal = new CLS_gMaestraBAL();
                                gMaestraInfo = gmaestrabal.GetEntityObjects(Convert.ToInt32(Row["IdgMaestra"]));
                                if (gMaestraInfo.uuid.Length > 36)
                                {
                                    gMaestraInfo.XML = gmaestrabal.GetGenericXML(gMaestraInfo.uuid);
                                }
                            }

                            if (gMaestraInfo != null)
                            {
                                // The viewer is shown modally and disposed by the using block when
                                // it closes.
                                using (xANV100010 FORM = new xANV100010())
                                {
                                    FORM.gMaestraInfo = gMaestraInfo;

                                    FORM.ShowDialog();
                                }
                            }
                        }
                        else MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                                               
                            
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    TempGridCheckMarkSelection.ClearSelection();
                    bEnableEvents = true; Cursor = Cursors.Default;
                }

               
            }
        }

        private void gridView1_RowCellStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs e)
        {
            
        }

        /// <summary>
        /// Colors each data row to match the legend panels: no EstatusSAT is LightSkyBlue, no
        /// EstatusEmpresa is SpringGreen, and two statuses that differ ignoring case are Silver;
        /// equal statuses keep the default. Negative handles are group rows and are skipped, a
        /// DBNull value reads as an empty string, and any exception leaves the default style.
        /// </summary>
        private void gridView1_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e)
        {
            try
            {
                if (e.RowHandle >= 0)
                    if (string.IsNullOrEmpty(gridView1.GetRowCellValue(e.RowHandle, EstatusSATgridColumn).ToString().Trim()))
                        e.Appearance.BackColor = Color.LightSkyBlue;
                    else if (string.IsNullOrEmpty(gridView1.GetRowCellValue(e.RowHandle, EstatusEmpresagridColumn).ToString().Trim()))
                        e.Appearance.BackColor = Color.SpringGreen;
                    else if (string.Compare(gridView1.GetRowCellValue(e.RowHandle, EstatusEmpresagridColumn).ToString(), gridView1.GetRowCellValue(e.RowHandle, EstatusSATgridColumn).ToString(), true) != 0)
                        e.Appearance.BackColor = Color.Silver;
            }
            catch (Exception ex)
            {
                
            }
        }

        /// <summary>
        /// Writes one XML file per checked row into the chosen folder, named by uuid, and records
        /// each download in the bitácora with Serie-Folio. A masked row stops the loop with a
        /// message, leaving the files already written in place.
        /// </summary>
        private void XMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents == true)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        var folder = new FolderBrowserDialog();
                        folder.ShowDialog();
                        if (!string.IsNullOrEmpty(folder.SelectedPath))
                        {
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                CLS_gMaestraInfo gMaestraInfo = null;
                                DataRowView Row = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i);                                

                                if (Row["RFC"].ToString() == "*****")
                                {
                                    MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    return;
                                }
                                if (!string.IsNullOrEmpty(Row["EstatusSAT"].ToString()))
                                {
                                    var gMaestraBal = new CLS_gMaestraSAT_BAL();
                                    gMaestraInfo = gMaestraBal.GetEntityObjects(Convert.ToInt32(Row["IdgMaestra"]));
                                    if (gMaestraInfo.uuid.Length > 36)
                                    {
                                        gMaestraInfo.XML = gMaestraBal.GetGenericXML(gMaestraInfo.uuid);
                                    }
                                }
                                else
                                {
                                    var gmaestrabal = new CLS_gMaestraBAL();
                                    gMaestraInfo = gmaestrabal.GetEntityObjects(Convert.ToInt32(Row["IdgMaestra"]));
                                    if (gMaestraInfo.uuid.Length > 36)
                                    {
                                        gMaestraInfo.XML = gmaestrabal.GetGenericXML(gMaestraInfo.uuid);
                                    }
                                }

                                if (gMaestraInfo != null)
                                {
                                    var XMLString = gMaestraInfo.XML.Trim();
                                    // Whitespace between tags is removed, so "<a>" followed by a
                                    // newline and "<b>" becomes "<a><b>"; text inside elements is
                                    // untouched.
                                    XMLString = System.Text.RegularExpressions.Regex.Replace(XMLString, ">\\s+<", "><");
                                    // StreamWriter replaces a file with the same name and writes
                                    // UTF-8 text.
                                    var writer = new StreamWriter(Path.Combine(folder.SelectedPath, string.Format("{0}.xml", gMaestraInfo.uuid)));
                                    writer.Write(XMLString);
                                    writer.Close();
                                    CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", string.Format("{0}-{1}.xml", gMaestraInfo.Serie, gMaestraInfo.Folio), "", 0, "Descarga OK", gMaestraInfo.Origen, "");
                                }
                            }
                        }
                        MessageBox.Show("Archivos descargados.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    }

                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    TempGridCheckMarkSelection.ClearSelection();
                    bEnableEvents = true; Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Re-filters the grid on a worker thread for the chosen summary option; bEnableEvents
        /// stays false until the FINALLY code sent by getResumenRadioGroup, and only the catch
        /// below restores it directly.
        /// </summary>
        private void ResumenradioGroup_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (bEnableEvents == true)
            {
                bEnableEvents = false;
                try
                {
                    
                    Cursor = Cursors.WaitCursor;
                    // The grid's current view is stored in dtRadioOption so the SETFILTER handler
                    // later filters that same view.
                    dtRadioOption = (DataView)gridView1.DataSource;
                    var RadioButtonOption = ResumenradioGroup.SelectedIndex;
                    // Lets pending UI messages, such as the cursor change, be processed before the
                    // worker starts.
                    Application.DoEvents();
                    CallBack.RunMethod(new Thread(new ThreadStart(() => getResumenRadioGroup(dtRadioOption, RadioButtonOption))));
                    
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + System.Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                    SetProgramMessage("");
                }
            }
        }

        private void TempGridCheckMarkSelection_CheckValueChanged(object sender, int rowHandle)
        {
        }

        /// <summary>
        /// Shared handler for the three origin checkboxes: it rebuilds the view's RowFilter as an
        /// OR of the checked origins, for example "Origen = 'Clientes' Or Origen = 'Recibos de
        /// Nómina'", refreshes the export snapshot and recounts the totals. Exceptions are
        /// swallowed.
        /// </summary>
        private void OrigencheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                if (bEnableEvents == true)
                {
                    bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;
                    if (gridView1.DataSource != null)
                    {
                        DataView dv = (DataView)gridView1.DataSource;
                        if (dv != null && dv.Table.Rows.Count > 0)
                        {
                            string xFilter = string.Empty;
                            xFilter = ClientescheckEdit.Checked ? "Origen = 'Clientes'" : "";
                            xFilter += ProveedorescheckEdit.Checked ? string.IsNullOrEmpty(xFilter) ? "Origen = 'Proveedores'" : " Or Origen = 'Proveedores'" : "" ;
                            xFilter += NominacheckEdit.Checked ? string.IsNullOrEmpty(xFilter) ? "Origen = 'Recibos de Nómina'" : " Or Origen = 'Recibos de Nómina'" : "";
                            // With no box checked the filter becomes Origen = '', which shows only
                            // rows with an empty Origen instead of every row.
                            xFilter += string.IsNullOrEmpty(xFilter) ? "Origen = ''":"";

                            // Assigning RowFilter replaces whatever filter the view had, including
                            // one set from the summary radio group.
                            dv.RowFilter = xFilter;
                            dtRegistrosTemp = dv.ToTable();
                            TempGridCheckMarkSelection.ClearSelection();
                            GetTotals();
                        }
                    }
                }
            }
            catch
            { }
            finally
            {
                bEnableEvents = true;
                this.Cursor = Cursors.Default;

            }
        }

        private void gridView1_CustomRowFilter(object sender, DevExpress.XtraGrid.Views.Base.RowFilterEventArgs e)
        {
        }

        /// <summary>
        /// Exports one PDF per checked row into the chosen folder, named by uuid; both report
        /// templates are loaded once before the loop and closed after it. Unlike the viewers, every
        /// row is loaded through the SAT-side business object.
        /// </summary>
        private void DownloadPDFBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents == true)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        var folder = new FolderBrowserDialog();
                        folder.ShowDialog();
                        if (!string.IsNullOrEmpty(folder.SelectedPath))
                        {
                            Splash.Show("Espere un momento", "Exportando PDF");
                            var reportBal = new CLS_ReportBAL();
                            CLS_ReportInfo ComproReportInfo, RecibosReportInfo;
                            ComproReportInfo = reportBal.GetReport(ReportNamegComprobante);
                            RecibosReportInfo = reportBal.GetReport(ReportNamegRecibos);
                            string rptFilePathCompro = reportBal.GetRPTFilePath(Path.Combine(Application.StartupPath, "RPT"), ComproReportInfo.Id);
                            string rptFilePathRecibos = reportBal.GetRPTFilePath(Path.Combine(Application.StartupPath, "RPT"), RecibosReportInfo.Id);
                            ReportDocument rptTaxesCompro = CLS_Report.LoadRPT(rptFilePathCompro, null);
                            ReportDocument rptTaxesRecibos = CLS_Report.LoadRPT(rptFilePathRecibos, null);

                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                // Progress is shown as "i de n", starting at 1.
                                Splash.SetDescription(string.Format("{0} de {1}", (i+1), TempGridCheckMarkSelection.SelectedCount));

                                DataRowView Row = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i);

                                if (Row["RFC"].ToString() == "*****")
                                {
                                    MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                    return;
                                }
                                var gMaestraBal = new CLS_gMaestraSAT_BAL();
                                Splash.SetDescription(string.Format("{0} de {1}", (i+1), TempGridCheckMarkSelection.SelectedCount));
                                var gMaestraInfo = gMaestraBal.GetEntityObjects(Convert.ToInt32(Row["IdgMaestra"]));
                                var mPDFFilename = string.Format("{0}.PDF", gMaestraInfo.uuid);
                                var filepath = Path.Combine(folder.SelectedPath, mPDFFilename);

                                var QRCodeBal = new CLS_QRCodeBAL();
                                var gComprobanteInfo = new CLS_gComprobanteInfo();
                                var gComproanteBal = new CLS_gComproanteSAT_BAL();

                                gComprobanteInfo = gComproanteBal.GetEntityObject(gMaestraInfo.ID);

                                // The QR record under key 99 is built only when the receipt row
                                // exists, and the delete after the branch runs for every row.
                                if(gComprobanteInfo != null)
                                 QRCodeBal.BuildAndInsertQRCode(99, gMaestraInfo.ID, gMaestraInfo.Total, gMaestraInfo.TipoDeCambio, 
                                     gMaestraInfo.VersionCFDI, gComprobanteInfo.SelloCFD, gMaestraInfo.RFCEmisor, gMaestraInfo.RFCReceptor, gMaestraInfo.uuid, 2);

                                // A stored PDF attachment is written as it is; only rows without
                                // one are rendered with the template for their origin. When IdPDF
                                // is set but no attachment is found, no file is written for that
                                // row.
                                if (gMaestraInfo.IdPDF > 0)
                                {

                                    var fileAttachInfo = new CLS_FileAttachInfo();
                                    var fileAttachBal = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach();
                                    fileAttachInfo = fileAttachBal.GetFileAttach(gMaestraInfo.IdPDF, true);
                                    if (fileAttachInfo != null && fileAttachInfo.Id > 0)
                                    {
                                        LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(filepath, fileAttachInfo.FileData);

                                        CLS_BitacoraBAL.PushBitacora("Descargas de PDF", string.Format("{0}{1}.pdf", gMaestraInfo.Serie, gMaestraInfo.Folio), "", 0,
                                             "Descarga OK", gMaestraInfo.Origen, "");
                                    }                                    
                                }
                                else
                                {
                                    ReportDocument rptReport=null;
                                    if (string.Equals(gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                                        rptReport = rptTaxesRecibos;
                                    else rptReport =rptTaxesCompro;

                                    
                                    // The shared template is re-parameterised with this row's ID
                                    // before each export, so each file holds exactly one receipt.
                                    rptReport.SetParameterValue("@gMaestraIds", gMaestraInfo.ID.ToString());
                                    rptReport.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, filepath);
                                }
                                //Codigo llamado para eliminar los QR de la tabla.
                                QRCodeBal.DeleteQRCode(99, gMaestraInfo.ID);
                            }

                            rptTaxesCompro.Close();
                            rptTaxesCompro.Dispose();
                            rptTaxesCompro = null;
                            rptTaxesRecibos.Close();
                            rptTaxesRecibos.Dispose();
                            rptTaxesRecibos = null;
                            Splash.Hide();

                            MessageBox.Show("Archivos descargados.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                    }
                }
                catch (Exception ex)
                {
                    Splash.Hide();
                    MessageBox.Show(string.Format("DownloadPDFbarButtonItem_ItemClick: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                finally
                {
                    Cursor = Cursors.Default;
                    bEnableEvents = true;
                }
            }
        }

        

        /// <summary>
        /// Saves the grid layout under the form's Name, the key the constructor restores from;
        /// failures are ignored so closing always proceeds.
        /// </summary>
        private void xANR110014_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                SetProgramMessage("Guardando el layout del grid principal...");
                var dxLayout = new CLS_xtraGridControl();
                dxLayout.SaveDevexpressLayout(Name, null, gridView1);
            }
            catch
            {
            }
            finally
            {
                SetProgramMessage(string.Empty);
            }
        }

        private void panel1_Paint(object sender, PaintEventArgs e)
        {

        }

        /// <summary>
        /// Shows the elapsed query time on the splash as two-digit hours, minutes and seconds, for
        /// example 83000 ms as 00:01:23; the interval is not set here, so the Timer's default
        /// applies.
        /// </summary>
        private void timer1_Tick(object sender, EventArgs e)
        {
            TimeSpan elapsedObj = new TimeSpan(0, 0, 0, 0, (int)sTpW.ElapsedMilliseconds);

            string horas = elapsedObj.Hours.ToString().Length < 2 ? String.Format("0{0}", elapsedObj.Hours.ToString()) : elapsedObj.Hours.ToString();
            string minutos = elapsedObj.Minutes.ToString().Length < 2 ? string.Format("0{0}", elapsedObj.Minutes.ToString()) : elapsedObj.Minutes.ToString();
            string segundos = elapsedObj.Seconds.ToString().Length < 2 ? string.Format("0{0}", elapsedObj.Seconds.ToString()) : elapsedObj.Seconds.ToString();

            Splash.SetDescription(string.Format("Tiempo transcurrido: {0}:{1}:{2} -Consultando...", horas, minutos, segundos));
            // Processes pending messages so the splash text repaints between ticks.
            Application.DoEvents();
        }

        /// <summary>
        /// Disposes the designer container, which owns the large image collection and timer1.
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
        /// Designer layout. The grid is read-only, grouped and sorted by Origen then
        /// TipoComprobante, with count and sum group summaries. The radio items are in the order
        /// getResumenRadioGroup and dtTotalesFiltro rely on, the legend panels use the colors
        /// gridView1_RowStyle applies, and all three origin checkboxes start checked and share
        /// OrigencheckEdit_CheckedChanged. OrigenLabelControl starts with no text, which
        /// LoadUserPermissions depends on.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANR110014New));
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.gridControl1 = new DevExpress.XtraGrid.GridControl();
            this.gridView1 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.IdgMaestragridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.UUIDgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.OrigengridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TipoComprobantegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SeriegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FoliogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaFacturaciongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaTimbradogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RazonSocialgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TotalgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.EstatusSATgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.EstatusEmpresagridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ToolsribbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ViewersribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ViewXMLbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ViewRPTbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.DownloadsribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.XMLbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.DownloadPDFBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.OptionsribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.SearchbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.PrintPreviewbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ExcelbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.Largeimage = new DevExpress.Utils.ImageCollection(this.components);
            this.ComparebarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.MonthComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.LabelControl2 = new DevExpress.XtraEditors.LabelControl();
            this.LabelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.SearchSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.AnioSpinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.panel1 = new System.Windows.Forms.Panel();
            this.TodoslabelControl = new DevExpress.XtraEditors.LabelControl();
            this.DiferenteslabelControl = new DevExpress.XtraEditors.LabelControl();
            this.SoloEmpresalabelControl = new DevExpress.XtraEditors.LabelControl();
            this.SoloSATlabelControl = new DevExpress.XtraEditors.LabelControl();
            this.CorrectoslabelControl = new DevExpress.XtraEditors.LabelControl();
            this.ResumenradioGroup = new DevExpress.XtraEditors.RadioGroup();
            this.panel5 = new System.Windows.Forms.Panel();
            this.panel4 = new System.Windows.Forms.Panel();
            this.panel3 = new System.Windows.Forms.Panel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.OrigenLabelControl = new DevExpress.XtraEditors.LabelControl();
            this.ClientescheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.ProveedorescheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.NominacheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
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
            ((System.ComponentModel.ISupportInitialize)(this.MonthComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AnioSpinEdit.Properties)).BeginInit();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ResumenradioGroup.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientescheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProveedorescheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.NominacheckEdit.Properties)).BeginInit();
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
            this.XMLbarButtonItem,
            this.DownloadPDFBarButtonItem});
            this.RibbonControl.LargeImages = this.Largeimage;
            this.RibbonControl.MaxItemId = 18;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ToolsribbonPage});
            this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
            this.RibbonControl.SearchEditItem.EditWidth = 150;
            this.RibbonControl.SearchEditItem.Id = -5000;
            this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.RibbonControl.Size = new System.Drawing.Size(1002, 141);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.NominacheckEdit);
            this.ClientPanel.Controls.Add(this.ProveedorescheckEdit);
            this.ClientPanel.Controls.Add(this.ClientescheckEdit);
            this.ClientPanel.Controls.Add(this.OrigenLabelControl);
            this.ClientPanel.Controls.Add(this.panel1);
            this.ClientPanel.Controls.Add(this.MonthComboBoxEdit);
            this.ClientPanel.Controls.Add(this.LabelControl2);
            this.ClientPanel.Controls.Add(this.LabelControl1);
            this.ClientPanel.Controls.Add(this.SearchSimpleButton);
            this.ClientPanel.Controls.Add(this.AnioSpinEdit);
            this.ClientPanel.Controls.Add(this.tabControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 141);
            this.ClientPanel.Size = new System.Drawing.Size(1002, 414);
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
            this.tabControl1.Location = new System.Drawing.Point(0, 129);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new System.Drawing.Size(1002, 285);
            this.tabControl1.TabIndex = 34;
            // 
            // tabPage1
            // 
            this.tabPage1.Controls.Add(this.gridControl1);
            this.tabPage1.Location = new System.Drawing.Point(4, 22);
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage1.Size = new System.Drawing.Size(994, 259);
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
            this.gridControl1.Size = new System.Drawing.Size(988, 253);
            this.gridControl1.TabIndex = 0;
            this.gridControl1.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridView1});
            // 
            // gridView1
            // 
            this.gridView1.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.IdgMaestragridColumn,
            this.UUIDgridColumn,
            this.OrigengridColumn,
            this.TipoComprobantegridColumn,
            this.SeriegridColumn,
            this.FoliogridColumn,
            this.FechaFacturaciongridColumn,
            this.FechaTimbradogridColumn,
            this.RFCgridColumn,
            this.RazonSocialgridColumn,
            this.TotalgridColumn,
            this.EstatusSATgridColumn,
            this.EstatusEmpresagridColumn});
            this.gridView1.GridControl = this.gridControl1;
            this.gridView1.GroupCount = 2;
            this.gridView1.GroupSummary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Count, "Comprobantes", this.UUIDgridColumn, "{0:N0}"),
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", this.TotalgridColumn, "{0:c2}")});
            this.gridView1.Name = "gridView1";
            this.gridView1.OptionsBehavior.Editable = false;
            this.gridView1.OptionsBehavior.ReadOnly = true;
            this.gridView1.OptionsView.ColumnAutoWidth = false;
            this.gridView1.OptionsView.ShowFooter = true;
            this.gridView1.SortInfo.AddRange(new DevExpress.XtraGrid.Columns.GridColumnSortInfo[] {
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.OrigengridColumn, DevExpress.Data.ColumnSortOrder.Ascending),
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.TipoComprobantegridColumn, DevExpress.Data.ColumnSortOrder.Ascending)});
            this.gridView1.RowCellStyle += new DevExpress.XtraGrid.Views.Grid.RowCellStyleEventHandler(this.gridView1_RowCellStyle);
            this.gridView1.RowStyle += new DevExpress.XtraGrid.Views.Grid.RowStyleEventHandler(this.gridView1_RowStyle);
            this.gridView1.CustomRowFilter += new DevExpress.XtraGrid.Views.Base.RowFilterEventHandler(this.gridView1_CustomRowFilter);
            // 
            // IdgMaestragridColumn
            // 
            this.IdgMaestragridColumn.Caption = "Id";
            this.IdgMaestragridColumn.FieldName = "IdgMaestra";
            this.IdgMaestragridColumn.Name = "IdgMaestragridColumn";
            this.IdgMaestragridColumn.Visible = true;
            this.IdgMaestragridColumn.VisibleIndex = 0;
            // 
            // UUIDgridColumn
            // 
            this.UUIDgridColumn.Caption = "UUID";
            this.UUIDgridColumn.FieldName = "UUID";
            this.UUIDgridColumn.Name = "UUIDgridColumn";
            this.UUIDgridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "UUID", "{0:N0} Comprobantes")});
            this.UUIDgridColumn.Visible = true;
            this.UUIDgridColumn.VisibleIndex = 1;
            this.UUIDgridColumn.Width = 180;
            // 
            // OrigengridColumn
            // 
            this.OrigengridColumn.Caption = "Origen";
            this.OrigengridColumn.FieldName = "Origen";
            this.OrigengridColumn.Name = "OrigengridColumn";
            this.OrigengridColumn.Visible = true;
            this.OrigengridColumn.VisibleIndex = 0;
            // 
            // TipoComprobantegridColumn
            // 
            this.TipoComprobantegridColumn.Caption = "TipoComprobante";
            this.TipoComprobantegridColumn.FieldName = "TipoComprobante";
            this.TipoComprobantegridColumn.Name = "TipoComprobantegridColumn";
            this.TipoComprobantegridColumn.Visible = true;
            this.TipoComprobantegridColumn.VisibleIndex = 0;
            // 
            // SeriegridColumn
            // 
            this.SeriegridColumn.Caption = "Serie";
            this.SeriegridColumn.FieldName = "Serie";
            this.SeriegridColumn.Name = "SeriegridColumn";
            this.SeriegridColumn.Visible = true;
            this.SeriegridColumn.VisibleIndex = 2;
            this.SeriegridColumn.Width = 50;
            // 
            // FoliogridColumn
            // 
            this.FoliogridColumn.Caption = "Folio";
            this.FoliogridColumn.FieldName = "Folio";
            this.FoliogridColumn.Name = "FoliogridColumn";
            this.FoliogridColumn.Visible = true;
            this.FoliogridColumn.VisibleIndex = 3;
            this.FoliogridColumn.Width = 50;
            // 
            // FechaFacturaciongridColumn
            // 
            this.FechaFacturaciongridColumn.Caption = "FechaEmisión";
            this.FechaFacturaciongridColumn.DisplayFormat.FormatString = "G";
            this.FechaFacturaciongridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.FechaFacturaciongridColumn.FieldName = "FechaFacturacion";
            this.FechaFacturaciongridColumn.Name = "FechaFacturaciongridColumn";
            this.FechaFacturaciongridColumn.Visible = true;
            this.FechaFacturaciongridColumn.VisibleIndex = 4;
            this.FechaFacturaciongridColumn.Width = 120;
            // 
            // FechaTimbradogridColumn
            // 
            this.FechaTimbradogridColumn.Caption = "FechaTimbrado";
            this.FechaTimbradogridColumn.DisplayFormat.FormatString = "G";
            this.FechaTimbradogridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.FechaTimbradogridColumn.FieldName = "FechaTimbrado";
            this.FechaTimbradogridColumn.Name = "FechaTimbradogridColumn";
            this.FechaTimbradogridColumn.Visible = true;
            this.FechaTimbradogridColumn.VisibleIndex = 5;
            this.FechaTimbradogridColumn.Width = 120;
            // 
            // RFCgridColumn
            // 
            this.RFCgridColumn.Caption = "RFC";
            this.RFCgridColumn.FieldName = "RFC";
            this.RFCgridColumn.Name = "RFCgridColumn";
            this.RFCgridColumn.Visible = true;
            this.RFCgridColumn.VisibleIndex = 6;
            // 
            // RazonSocialgridColumn
            // 
            this.RazonSocialgridColumn.Caption = "RazonSocial";
            this.RazonSocialgridColumn.FieldName = "RazonSocial";
            this.RazonSocialgridColumn.Name = "RazonSocialgridColumn";
            this.RazonSocialgridColumn.Visible = true;
            this.RazonSocialgridColumn.VisibleIndex = 7;
            this.RazonSocialgridColumn.Width = 270;
            // 
            // TotalgridColumn
            // 
            this.TotalgridColumn.Caption = "Total";
            this.TotalgridColumn.DisplayFormat.FormatString = "c2";
            this.TotalgridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.TotalgridColumn.FieldName = "Total";
            this.TotalgridColumn.Name = "TotalgridColumn";
            this.TotalgridColumn.OptionsColumn.ReadOnly = true;
            this.TotalgridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", "{0:c2}"),
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "Total", "Total Comprobantes: {0}")});
            this.TotalgridColumn.Visible = true;
            this.TotalgridColumn.VisibleIndex = 8;
            this.TotalgridColumn.Width = 110;
            // 
            // EstatusSATgridColumn
            // 
            this.EstatusSATgridColumn.Caption = "SAT";
            this.EstatusSATgridColumn.FieldName = "EstatusSAT";
            this.EstatusSATgridColumn.Name = "EstatusSATgridColumn";
            this.EstatusSATgridColumn.Visible = true;
            this.EstatusSATgridColumn.VisibleIndex = 9;
            // 
            // EstatusEmpresagridColumn
            // 
            this.EstatusEmpresagridColumn.Caption = "Empresa";
            this.EstatusEmpresagridColumn.FieldName = "EstatusEmpresa";
            this.EstatusEmpresagridColumn.Name = "EstatusEmpresagridColumn";
            this.EstatusEmpresagridColumn.Visible = true;
            this.EstatusEmpresagridColumn.VisibleIndex = 10;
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
            this.DownloadsribbonPageGroup.ItemLinks.Add(this.DownloadPDFBarButtonItem);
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
            // DownloadPDFBarButtonItem
            // 
            this.DownloadPDFBarButtonItem.Caption = "Descargar PDF";
            this.DownloadPDFBarButtonItem.Id = 17;
            this.DownloadPDFBarButtonItem.ImageOptions.ImageIndex = 5;
            this.DownloadPDFBarButtonItem.Name = "DownloadPDFBarButtonItem";
            this.DownloadPDFBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.DownloadPDFBarButtonItem_ItemClick);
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
            // MonthComboBoxEdit
            // 
            this.MonthComboBoxEdit.Location = new System.Drawing.Point(189, 7);
            this.MonthComboBoxEdit.Name = "MonthComboBoxEdit";
            this.MonthComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.MonthComboBoxEdit.Properties.Items.AddRange(new object[] {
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
            this.MonthComboBoxEdit.Size = new System.Drawing.Size(100, 20);
            this.MonthComboBoxEdit.TabIndex = 42;
            // 
            // LabelControl2
            // 
            this.LabelControl2.Location = new System.Drawing.Point(160, 10);
            this.LabelControl2.Name = "LabelControl2";
            this.LabelControl2.Size = new System.Drawing.Size(23, 13);
            this.LabelControl2.TabIndex = 41;
            this.LabelControl2.Text = "Mes:";
            // 
            // LabelControl1
            // 
            this.LabelControl1.Location = new System.Drawing.Point(6, 10);
            this.LabelControl1.Name = "LabelControl1";
            this.LabelControl1.Size = new System.Drawing.Size(23, 13);
            this.LabelControl1.TabIndex = 40;
            this.LabelControl1.Text = "Año:";
            // 
            // SearchSimpleButton
            // 
            this.SearchSimpleButton.Location = new System.Drawing.Point(315, 6);
            this.SearchSimpleButton.Name = "SearchSimpleButton";
            this.SearchSimpleButton.Size = new System.Drawing.Size(75, 23);
            this.SearchSimpleButton.TabIndex = 39;
            this.SearchSimpleButton.Text = "Buscar";
            this.SearchSimpleButton.Click += new System.EventHandler(this.SearchSimpleButton_Click);
            // 
            // AnioSpinEdit
            // 
            this.AnioSpinEdit.EditValue = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.AnioSpinEdit.Location = new System.Drawing.Point(38, 7);
            this.AnioSpinEdit.Name = "AnioSpinEdit";
            this.AnioSpinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.AnioSpinEdit.Properties.DisplayFormat.FormatString = "{0:F0}";
            this.AnioSpinEdit.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.AnioSpinEdit.Properties.IsFloatValue = false;
            this.AnioSpinEdit.Properties.Mask.EditMask = "F00";
            this.AnioSpinEdit.Size = new System.Drawing.Size(100, 20);
            this.AnioSpinEdit.TabIndex = 38;
            // 
            // panel1
            // 
            this.panel1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.panel1.Controls.Add(this.TodoslabelControl);
            this.panel1.Controls.Add(this.DiferenteslabelControl);
            this.panel1.Controls.Add(this.SoloEmpresalabelControl);
            this.panel1.Controls.Add(this.SoloSATlabelControl);
            this.panel1.Controls.Add(this.CorrectoslabelControl);
            this.panel1.Controls.Add(this.ResumenradioGroup);
            this.panel1.Controls.Add(this.panel5);
            this.panel1.Controls.Add(this.panel4);
            this.panel1.Controls.Add(this.panel3);
            this.panel1.Controls.Add(this.panel2);
            this.panel1.Location = new System.Drawing.Point(669, 3);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(329, 137);
            this.panel1.TabIndex = 43;
            this.panel1.Paint += new System.Windows.Forms.PaintEventHandler(this.panel1_Paint);
            // 
            // TodoslabelControl
            // 
            this.TodoslabelControl.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.TodoslabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))));
            this.TodoslabelControl.Appearance.Options.UseFont = true;
            this.TodoslabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
            this.TodoslabelControl.Location = new System.Drawing.Point(189, 103);
            this.TodoslabelControl.Name = "TodoslabelControl";
            this.TodoslabelControl.Size = new System.Drawing.Size(132, 17);
            this.TodoslabelControl.TabIndex = 9;
            this.TodoslabelControl.Text = "0";
            // 
            // DiferenteslabelControl
            // 
            this.DiferenteslabelControl.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.DiferenteslabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))));
            this.DiferenteslabelControl.Appearance.Options.UseFont = true;
            this.DiferenteslabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
            this.DiferenteslabelControl.Location = new System.Drawing.Point(189, 80);
            this.DiferenteslabelControl.Name = "DiferenteslabelControl";
            this.DiferenteslabelControl.Size = new System.Drawing.Size(132, 17);
            this.DiferenteslabelControl.TabIndex = 8;
            this.DiferenteslabelControl.Text = "0";
            // 
            // SoloEmpresalabelControl
            // 
            this.SoloEmpresalabelControl.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.SoloEmpresalabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))));
            this.SoloEmpresalabelControl.Appearance.Options.UseFont = true;
            this.SoloEmpresalabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
            this.SoloEmpresalabelControl.Location = new System.Drawing.Point(189, 57);
            this.SoloEmpresalabelControl.Name = "SoloEmpresalabelControl";
            this.SoloEmpresalabelControl.Size = new System.Drawing.Size(132, 17);
            this.SoloEmpresalabelControl.TabIndex = 7;
            this.SoloEmpresalabelControl.Text = "0";
            // 
            // SoloSATlabelControl
            // 
            this.SoloSATlabelControl.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.SoloSATlabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))));
            this.SoloSATlabelControl.Appearance.Options.UseFont = true;
            this.SoloSATlabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
            this.SoloSATlabelControl.Location = new System.Drawing.Point(189, 34);
            this.SoloSATlabelControl.Name = "SoloSATlabelControl";
            this.SoloSATlabelControl.Size = new System.Drawing.Size(132, 17);
            this.SoloSATlabelControl.TabIndex = 6;
            this.SoloSATlabelControl.Text = "0";
            // 
            // CorrectoslabelControl
            // 
            this.CorrectoslabelControl.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.CorrectoslabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))));
            this.CorrectoslabelControl.Appearance.Options.UseFont = true;
            this.CorrectoslabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
            this.CorrectoslabelControl.Location = new System.Drawing.Point(189, 11);
            this.CorrectoslabelControl.Name = "CorrectoslabelControl";
            this.CorrectoslabelControl.Size = new System.Drawing.Size(132, 17);
            this.CorrectoslabelControl.TabIndex = 5;
            this.CorrectoslabelControl.Text = "0";
            // 
            // ResumenradioGroup
            // 
            this.ResumenradioGroup.Location = new System.Drawing.Point(33, 0);
            this.ResumenradioGroup.MenuManager = this.RibbonControl;
            this.ResumenradioGroup.Name = "ResumenradioGroup";
            this.ResumenradioGroup.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Correctos"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Solo los tiene el SAT"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Solo los tiene la empresa"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Diferentes en Estatus"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Todos")});
            this.ResumenradioGroup.Size = new System.Drawing.Size(150, 134);
            this.ResumenradioGroup.TabIndex = 4;
            this.ResumenradioGroup.SelectedIndexChanged += new System.EventHandler(this.ResumenradioGroup_SelectedIndexChanged);
            // 
            // panel5
            // 
            this.panel5.BackColor = System.Drawing.Color.Silver;
            this.panel5.Location = new System.Drawing.Point(12, 80);
            this.panel5.Name = "panel5";
            this.panel5.Size = new System.Drawing.Size(15, 17);
            this.panel5.TabIndex = 3;
            // 
            // panel4
            // 
            this.panel4.BackColor = System.Drawing.Color.SpringGreen;
            this.panel4.Location = new System.Drawing.Point(12, 32);
            this.panel4.Name = "panel4";
            this.panel4.Size = new System.Drawing.Size(15, 15);
            this.panel4.TabIndex = 2;
            // 
            // panel3
            // 
            this.panel3.BackColor = System.Drawing.Color.LightSkyBlue;
            this.panel3.Location = new System.Drawing.Point(12, 59);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(15, 15);
            this.panel3.TabIndex = 1;
            // 
            // panel2
            // 
            this.panel2.BackColor = System.Drawing.Color.White;
            this.panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel2.Location = new System.Drawing.Point(12, 11);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(15, 15);
            this.panel2.TabIndex = 0;
            // 
            // OrigenLabelControl
            // 
            this.OrigenLabelControl.Location = new System.Drawing.Point(467, 10);
            this.OrigenLabelControl.Name = "OrigenLabelControl";
            this.OrigenLabelControl.Size = new System.Drawing.Size(0, 13);
            this.OrigenLabelControl.TabIndex = 44;
            // 
            // ClientescheckEdit
            // 
            this.ClientescheckEdit.EditValue = true;
            this.ClientescheckEdit.Location = new System.Drawing.Point(13, 30);
            this.ClientescheckEdit.MenuManager = this.RibbonControl;
            this.ClientescheckEdit.Name = "ClientescheckEdit";
            this.ClientescheckEdit.Properties.Caption = "Clientes";
            this.ClientescheckEdit.Size = new System.Drawing.Size(75, 20);
            this.ClientescheckEdit.TabIndex = 45;
            this.ClientescheckEdit.CheckedChanged += new System.EventHandler(this.OrigencheckEdit_CheckedChanged);
            // 
            // ProveedorescheckEdit
            // 
            this.ProveedorescheckEdit.EditValue = true;
            this.ProveedorescheckEdit.Location = new System.Drawing.Point(94, 30);
            this.ProveedorescheckEdit.MenuManager = this.RibbonControl;
            this.ProveedorescheckEdit.Name = "ProveedorescheckEdit";
            this.ProveedorescheckEdit.Properties.Caption = "Proveedores";
            this.ProveedorescheckEdit.Size = new System.Drawing.Size(89, 20);
            this.ProveedorescheckEdit.TabIndex = 46;
            this.ProveedorescheckEdit.CheckedChanged += new System.EventHandler(this.OrigencheckEdit_CheckedChanged);
            // 
            // NominacheckEdit
            // 
            this.NominacheckEdit.EditValue = true;
            this.NominacheckEdit.Location = new System.Drawing.Point(189, 30);
            this.NominacheckEdit.MenuManager = this.RibbonControl;
            this.NominacheckEdit.Name = "NominacheckEdit";
            this.NominacheckEdit.Properties.Caption = "Nomina";
            this.NominacheckEdit.Size = new System.Drawing.Size(75, 20);
            this.NominacheckEdit.TabIndex = 47;
            this.NominacheckEdit.CheckedChanged += new System.EventHandler(this.OrigencheckEdit_CheckedChanged);
            // 
            // timer1
            // 
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // xANR110014New
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1002, 579);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANR110014New.IconOptions.Icon")));
            this.Name = "xANR110014New";
            this.Text = "Auditar";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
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
            ((System.ComponentModel.ISupportInitialize)(this.MonthComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AnioSpinEdit.Properties)).EndInit();
            this.panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ResumenradioGroup.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientescheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProveedorescheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.NominacheckEdit.Properties)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }   

}
