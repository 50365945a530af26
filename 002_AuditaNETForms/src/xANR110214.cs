/*
 * Loads the documents of one year and month from a stored procedure and shows them in a grid with
 * two status columns, EstatusSAT and EstatusEmpresa. It counts how many rows agree, have only one
 * status, or differ, and offers viewing, report, XML download and export actions on checked rows.
 * The Load handler reads the general configuration, sets the date pickers, creates the check-mark
 * selector, builds the quoted origin lists from the user's permissions and wires CallBack to
 * EventCallBackGral. A search copies its inputs and runs LoadCFDIs inside a Thread passed to
 * CallBack.RunMethod; LoadCFDIs changes the grid only through StepCustom events such as LOADGRID,
 * WAITGRID and GETTOTALS. The search, action and filter handlers all check the shared
 * bEnableEvents flag, so clicks are ignored while a load or another action is running.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA.BackgroundTask;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;

namespace AuditaNET.Forms
{
    public class xANR110214 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        CLS_gMaestraBAL m_gMaestraBAL;
        string ListaUUIDs = string.Empty;
        /// <summary>
        /// Holds the same origins as OrigenLabelControl.Text, but with every single quote doubled,
        /// e.g. ''Clientes'',''Proveedores''. LoadUserPermissions builds it once and it is passed
        /// unchanged to GetComprobantesRechazados.
        /// </summary>
        string OrigenesValidos = string.Empty;

        /// <summary>
        /// Created and subscribed in the Load handler. LoadCFDIs reports each step through it, and
        /// EventCallBackGral turns each reported step into a change on the form.
        /// </summary>
        LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack CallBack;
        /// <summary>
        /// Check-mark row selector over gridView1, created in Load. The view, report and download
        /// actions read checked rows from it by index and clear it in their finally blocks;
        /// reloading or refiltering the grid also clears it.
        /// </summary>
        LORVAVEX.MINETRA.WinForms.Common.GridCheckBoxRowSelector TempGridCheckMarkSelection;

        CLS_GeneralConfig_Info GeneralConfigInfo;

        private System.ComponentModel.IContainer components;

        private DevExpress.XtraBars.BarButtonItem ViewXMLbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ViewRPTbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem XMLbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem SearchbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem PrintPreviewbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ExcelbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage ToolsribbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ViewersribbonPageGroup;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup DowloadsribbonPageGroup;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup OptionsribbonPageGroup;
        private DevExpress.XtraEditors.CheckEdit NominacheckEdit;
        private DevExpress.XtraEditors.CheckEdit ProveedorescheckEdit;
        private DevExpress.XtraEditors.CheckEdit ClientescheckEdit;
        private DevExpress.XtraEditors.LabelControl OrigenLabelControl;
        private System.Windows.Forms.Panel panel1;
        private DevExpress.XtraEditors.LabelControl TodoslabelControl;
        private DevExpress.XtraEditors.LabelControl DiferenteslabelControl;
        private DevExpress.XtraEditors.LabelControl SoloEmpresalabelControl;
        private DevExpress.XtraEditors.LabelControl SoloSATlabelControl;
        private DevExpress.XtraEditors.LabelControl CorrectoslabelControl;
        private DevExpress.XtraEditors.RadioGroup ResumenradioGroup;
        private System.Windows.Forms.Panel panel5;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Panel panel2;

        internal DevExpress.XtraEditors.ComboBoxEdit MonthComboBoxEdit;
        internal DevExpress.XtraEditors.LabelControl LabelControl2;
        internal DevExpress.XtraEditors.LabelControl LabelControl1;
        internal DevExpress.XtraEditors.SimpleButton SearchSimpleButton;
        internal DevExpress.XtraEditors.SpinEdit AnioSpinEdit;
        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage tabPage1;
        private DevExpress.XtraGrid.GridControl gridControl1;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        private DevExpress.XtraGrid.Columns.GridColumn IdgMaestragridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn OrigengridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoComprobantegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SeriegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FoliogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaFacturaciongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaTimbradogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RazonSocialgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TotalgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn EstatusSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn EstatusEmpresagridColumn;
        private DevExpress.Utils.ImageCollection Largeimage;
        private DevExpress.XtraGrid.Columns.GridColumn EstatusInternoColumn;
        private DevExpress.XtraBars.BarButtonItem VisorRechazadosbarButtonItem;
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;
        private DevExpress.XtraGrid.Columns.GridColumn Calendario_PgridColumn;

        #region Constructors
        public xANR110214()
        {
            InitializeComponent();

        }

        #endregion

        public int SesionId { get; set; }

        public bool m_IsCancelledVisible { get; set; }

        /// <summary>
        /// Puts the current year into AnioSpinEdit and the current month into MonthComboBoxEdit.
        /// SelectedIndex is zero-based, so in March Month is 3, the index is 2 and the combo shows
        /// its third entry, "Marzo".
        /// </summary>
        private void loadActualDate()
        {
            AnioSpinEdit.EditValue = DateTime.Now.Year;
            MonthComboBoxEdit.SelectedIndex = DateTime.Now.Month - 1;
            bEnableEvents = true;
            bEnableEvents = false;
        }

        /// <summary>
        /// Synchronous form of the search. It validates the inputs, runs the same stored procedure,
        /// masks and filters rows by the same rules as LoadCFDIs, then sets the grid source and
        /// totals directly instead of through CallBack events. Any rule changed here has a twin in
        /// LoadCFDIs.
        /// </summary>
        private void getData()
        {
            // Years before 2011 are refused; the year is the spin edit's EditValue converted to
            // int.
            if (Convert.ToInt32(AnioSpinEdit.EditValue) < 2011)
            {
                throw new System.Exception("Debe establecer un año superior al 2010");
            }

            if (String.IsNullOrEmpty(MonthComboBoxEdit.SelectedItem.ToString()) == true)
            {
                throw new System.Exception("Debe establecer un mes");
            }

            string nombreMes = MonthComboBoxEdit.SelectedItem.ToString();
            int Anio = Convert.ToInt32(AnioSpinEdit.EditValue);

            splashScreenManager1.SetWaitFormDescription("Obteniendo los datos de comprobantes...");

            Hashtable args = new Hashtable();
            args.Add("@ANIO", Anio);
            // Month is the one-based position in the combo: "Enero" at index 0 sends 1, and
            // "Diciembre" at index 11 sends 12.
            args.Add("@MES", MonthComboBoxEdit.SelectedIndex + 1);
            args.Add("@PORFECHATIMBRADO", GeneralConfigInfo.TipoFecha == "Fecha de Timbrado" ? 1 : 0);

            // @ORIGEN receives the quoted list built by LoadUserPermissions, such as
            // 'Clientes','Recibos de Nómina'. The text is empty when the user holds no origin
            // permission or the permissions could not be read.
            args.Add("@ORIGEN", OrigenLabelControl.Text);
            
            // The table is bound to the grid before masking. The masking below edits this same
            // DataTable instance, so the bound rows change in place.
            DataTable dtComprobantes = LORVAVEX.EVRERA.DataAccess.SqlHelper.GetTableFromStoredProcedure("usp_RPT_AUDITANET_AUDITORIA_FENREVIK", args, CONFIG.SystemConnectionString, 900);
            gridControl1.DataSource = dtComprobantes;

            // Permissions are read again on every call. Index 0 covers Clientes, 1 Proveedores and
            // 2 Recibos de Nómina, as both the masking and LoadUserPermissions show. Index 5 is
            // consulted only in the payroll filter and in the totals guard.
            CLS_PermissionBAL PermissionBAL = new CLS_PermissionBAL();
            LORVAVEX.EVRERA.Classes.CLS_PERMISOS _PERMISOS = PermissionBAL.GetUserPermissionsOverAuditaNet();
            // With no permissions object, no row is masked, but the payroll filter below still
            // applies.
            if (!ReferenceEquals(_PERMISOS, null))
            {
                // A user who lacks at least one origin permission gets RFC and RazonSocial replaced by
                // "*****" on rows of the origins they lack. The view, download and report actions
                // refuse any row whose RFC is exactly "*****", so the marker text must stay
                // identical in every place.
                if (!_PERMISOS[0] || !_PERMISOS[1] || !_PERMISOS[2])
                {
                    foreach(DataRow dataRow in dtComprobantes.Rows)
                    {
                        string _origenCFDI = dataRow["Origen"].ToString();

                        if (!_PERMISOS[0] && _origenCFDI == "Clientes")
                        {
                            dataRow["RFC"] = "*****";
                            dataRow["RazonSocial"] = "*****";
                        }
                        if (!_PERMISOS[1] && _origenCFDI == "Proveedores")
                        {
                            dataRow["RFC"] = "*****";
                            dataRow["RazonSocial"] = "*****";
                        }
                        if (!_PERMISOS[2] && _origenCFDI == "Recibos de Nómina")
                        {
                            dataRow["RFC"] = "*****";
                            dataRow["RazonSocial"] = "*****";
                        }
                    }
                }
            }

            // Payroll rows are dropped unless the user holds permission 2 or 5, and they are
            // always dropped when permissions are null. The surviving rows are copied into a new
            // table, so the grid is rebound to that copy.
            if(ReferenceEquals(_PERMISOS, null) || (!_PERMISOS[5] && !_PERMISOS[2]))
            {
                DataRow[] dataRows = dtComprobantes.Select("Origen<>'Recibos de Nómina'");
                // CopyToDataTable throws on an empty row array, hence the length check.
                if(dataRows.Length > 0)
                {
                    gridControl1.DataSource = dataRows.CopyToDataTable();
                }
            }

            // Counters are refreshed only when permissions exist and at least one of indexes 0, 1,
            // 2 or 5 is granted. Otherwise the labels keep their previous values.
            if (!ReferenceEquals(_PERMISOS, null) && (_PERMISOS[0] || _PERMISOS[1] || _PERMISOS[2] || _PERMISOS[5]))
            {
                GetTotals();
            }
        }

        /// <summary>
        /// Background form of getData. It takes year, month, origin list and date type as plain
        /// arguments, never touches controls, and reports each step through CallBack.FireEvent with
        /// a StepCustom code that EventCallBackGral applies. The event order matters: the grid is
        /// emptied and locked, the new table is bound, then the lock is released, the selection is
        /// cleared and totals are computed from the newly bound source.
        /// </summary>
        private void LoadCFDIs(int anio, int mes, string _origen, string TipoFecha)
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROGRAMMESSAGE", MssgGral = "Obteniendo los datos de comprobantes..." });
                // Binding null first clears the previous rows. WAITGRID then shows the loading
                // panel and sets bEnableEvents to false, so the search, action and filter handlers
                // ignore clicks until NOWAITGRID arrives.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LOADGRID", TableValue = null });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "WAITGRID" });

                Hashtable args = new Hashtable();
                args.Add("@ANIO", anio);
                args.Add("@MES", mes);
                args.Add("@PORFECHATIMBRADO", TipoFecha == "Fecha de Timbrado" ? 1 : 0);

                args.Add("@ORIGEN", _origen);

                // The code below reads the Origen, RFC and RazonSocial columns by name, so the
                // procedure's result must carry them.
                DataTable dtComprobantes = LORVAVEX.EVRERA.DataAccess.SqlHelper.GetTableFromStoredProcedure("usp_RPT_AUDITANET_AUDITORIA_FENREVIK", args, CONFIG.SystemConnectionString, 900);

                //aplicar permisos de consulta
                CLS_PermissionBAL PermissionBAL = new CLS_PermissionBAL();
                LORVAVEX.EVRERA.Classes.CLS_PERMISOS _PERMISOS = PermissionBAL.GetUserPermissionsOverAuditaNet();
                if (!ReferenceEquals(_PERMISOS, null))
                {
                    // Masking mirrors getData: rows of an origin the user lacks keep all their
                    // data except RFC and RazonSocial.
                    if (!_PERMISOS[0] || !_PERMISOS[1] || !_PERMISOS[2])
                    {
                        foreach (DataRow dataRow in dtComprobantes.Rows)
                        {
                            string _origenCFDI = dataRow["Origen"].ToString();

                            if (!_PERMISOS[0] && _origenCFDI == "Clientes")
                            {
                                dataRow["RFC"] = "*****";
                                dataRow["RazonSocial"] = "*****";
                            }
                            if (!_PERMISOS[1] && _origenCFDI == "Proveedores")
                            {
                                dataRow["RFC"] = "*****";
                                dataRow["RazonSocial"] = "*****";
                            }
                            if (!_PERMISOS[2] && _origenCFDI == "Recibos de Nómina")
                            {
                                dataRow["RFC"] = "*****";
                                dataRow["RazonSocial"] = "*****";
                            }
                        }
                    }
                }

                // Payroll rows are removed unless permission 2 or 5 is held, and always when
                // permissions are null. The remaining rows are copied into a new table before
                // being sent with LOADGRID.
                if (ReferenceEquals(_PERMISOS, null) || (!_PERMISOS[5] && !_PERMISOS[2]))
                {
                    DataRow[] dataRows = dtComprobantes.Select("Origen<>'Recibos de Nómina'");
                    // CopyToDataTable throws on an empty array, hence the length check. When every
                    // row is payroll, no LOADGRID follows and the grid keeps the null source bound
                    // at the start.
                    if (dataRows.Length > 0)
                    {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LOADGRID", TableValue = dataRows.CopyToDataTable() });
                    }
                }
                else
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LOADGRID", TableValue = dtComprobantes });
                }

                // NOWAITGRID must come after LOADGRID so handlers are re-enabled only once the new
                // rows are bound. CLEARSELECTION then drops checks that referred to the old rows.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "NOWAITGRID" });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CLEARSELECTION" });

                // GETTOTALS is sent last because GetTotals reads gridControl1.DataSource, which
                // LOADGRID has just replaced.
                if (!ReferenceEquals(_PERMISOS, null) && (_PERMISOS[0] || _PERMISOS[1] || _PERMISOS[2] || _PERMISOS[5]))
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "GETTOTALS" });
                }
            }
            catch (Exception ex)
            {
                // NOWAITGRID is still sent on failure so the loading panel hides and bEnableEvents
                // returns to true; without it every gated handler would stay disabled. SHOWMSSG
                // then puts the error text in the status bar and in a message box.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "NOWAITGRID" });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWMSSG", MssgGral = ex.Message });
            }
            finally
            {
                // Runs on both success and failure and blanks the program message set at the
                // start.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROGRAMMESSAGE", MssgGral = string.Empty });
            }
        }

        /// <summary>
        /// Wraps the layout text in a UTF-8 MemoryStream and lets the grid view restore its layout
        /// from it. A new MemoryStream is already at position zero, so the Seek only makes the
        /// start position explicit.
        /// </summary>
        private void restoreFromStream(string resource, DevExpress.XtraGrid.Views.Grid.GridView view)
        {
            Stream stream = new MemoryStream(Encoding.UTF8.GetBytes(resource));
            stream.Seek(0, SeekOrigin.Begin);
            view.RestoreLayoutFromStream(stream);
        }

        /// <summary>
        /// Fills the five counter labels from the DataTable bound to gridControl1, after narrowing
        /// it to the origins whose check boxes are ticked. It reads the table, not the grid's
        /// DataView, so the summary radio filter does not change these counts, while the origin
        /// check boxes do. Example: ticked origins with 10 rows, of which 6 have equal statuses, 2
        /// have only EstatusSAT, 1 has only EstatusEmpresa and 1 has two different statuses, give
        /// 6, 2, 1, 1 and 10.
        /// </summary>
        private void GetTotals()
        {
            DataTable dtComprobantes = (DataTable)gridControl1.DataSource;
            // Nothing is bound before the first search or after a LOADGRID with null; in that case
            // the labels are left untouched.
            if (ReferenceEquals(dtComprobantes, null))
            {
                return;
            }
            // An empty table also leaves the labels with their previous numbers.
            if (dtComprobantes.Rows.Count > 0)
            {
                DataTable dtComprobantesFiltrados = GetComprobantesFiltrados(dtComprobantes);

                // In a DataColumn expression, a comparison with a null value does not match, so a
                // row missing either status is never counted as equal.
                object Totales = dtComprobantesFiltrados.Compute("count(uuid)", "EstatusSAT = EstatusEmpresa");
                if (!ReferenceEquals(Totales, null) && !ReferenceEquals(Totales, DBNull.Value))
                {
                    CorrectoslabelControl.Text = String.Format("{0:N0}", Convert.ToInt32(Totales));
                }

                Totales = dtComprobantesFiltrados.Compute("Count(uuid)", "EstatusSAT is not null and EstatusEmpresa is null");
                if (!ReferenceEquals(Totales, null) && !ReferenceEquals(Totales, DBNull.Value))
                {
                    SoloSATlabelControl.Text = String.Format("{0:N0}", Convert.ToInt32(Totales));
                }

                Totales = dtComprobantesFiltrados.Compute("Count(uuid)", "EstatusSAT is null and EstatusEmpresa is not null");
                if (!ReferenceEquals(Totales, null) && !ReferenceEquals(Totales, DBNull.Value))
                {
                    SoloEmpresalabelControl.Text = String.Format("{0:N0}", Convert.ToInt32(Totales));
                }

                // The explicit not-null checks keep rows with a single status out of this count;
                // the two counters above already count those rows.
                Totales = dtComprobantesFiltrados.Compute("Count(uuid)", "EstatusSAT is not null and EstatusEmpresa is not null and EstatusSAT <> EstatusEmpresa");
                if (!ReferenceEquals(Totales, null) && !ReferenceEquals(Totales, DBNull.Value))
                {
                    DiferenteslabelControl.Text = String.Format("{0:N0}", Convert.ToInt32(Totales));
                }

                // An empty filter counts every row of the origin-filtered copy. Rows with both
                // statuses null therefore appear only in this total.
                Totales = dtComprobantesFiltrados.Compute("Count(uuid)", "");
                if (!ReferenceEquals(Totales, null) && !ReferenceEquals(Totales, DBNull.Value))
                {
                    TodoslabelControl.Text = String.Format("{0:N0}", Convert.ToInt32(Totales));
                }

                // The copy is a temporary table made by GetComprobantesFiltrados and is dropped
                // once counted.
                dtComprobantesFiltrados.Dispose();
            }
        }

        /// <summary>
        /// Disables the check box of each origin the user lacks and builds two comma-separated
        /// origin lists in the fixed order Clientes, Proveedores, Recibos de Nómina.
        /// OrigenLabelControl.Text uses single quotes and goes to the search procedure;
        /// OrigenesValidos uses doubled quotes and goes to the rejected-documents lookup. Both
        /// lists only grow, and Load calls this once.
        /// </summary>
        private void LoadUserPermissions()
        {
            try
            {
                CLS_PermissionBAL PermissionBAL = new CLS_PermissionBAL();
                LORVAVEX.EVRERA.Classes.CLS_PERMISOS _PERMISOS = PermissionBAL.GetUserPermissionsOverAuditaNet();

                if (!ReferenceEquals(_PERMISOS, null))
                {
                    // A disabled check box keeps its designer value of checked, so
                    // GetComprobantesFiltrados still includes that origin.
                    if (!_PERMISOS[0])
                    {
                        ClientescheckEdit.Enabled = false;
                    }
                    if (!_PERMISOS[1])
                    {
                        ProveedorescheckEdit.Enabled = false;
                    }
                    if (!_PERMISOS[2])
                    {
                        NominacheckEdit.Enabled = false;
                    }

                    // Example: permissions 0 and 2 granted and 1 denied give 'Clientes','Recibos
                    // de Nómina'. The comma is added only when the text is already non-empty.
                    if (_PERMISOS[0])
                    {
                        OrigenLabelControl.Text += OrigenLabelControl.Text != string.Empty ? ",'Clientes'" : "'Clientes'";
                    }
                    if (_PERMISOS[1])
                    {
                        OrigenLabelControl.Text += OrigenLabelControl.Text != string.Empty ? ",'Proveedores'"  : "'Proveedores'";
                    }
                    if (_PERMISOS[2])
                    {
                        OrigenLabelControl.Text += OrigenLabelControl.Text != string.Empty ? ",'Recibos de Nómina'" : "'Recibos de Nómina'";
                    }

                    // Same order and comma rule, with each quote doubled: the example above
                    // becomes ''Clientes'',''Recibos de Nómina''.
                    if (_PERMISOS[0])
                    {
                        OrigenesValidos += OrigenesValidos != string.Empty ? ",''Clientes''" : "''Clientes''";
                    }
                    if (_PERMISOS[1])
                    {
                        OrigenesValidos += OrigenesValidos != string.Empty ? ",''Proveedores''" : "''Proveedores''";
                    }
                    if (_PERMISOS[2])
                    {
                        OrigenesValidos += OrigenesValidos != string.Empty ? ",''Recibos de Nómina''" : "''Recibos de Nómina''";
                    }
                }

            }
            catch (Exception exception)
            {
                // The error is shown but not rethrown, so Load continues with whatever lists were
                // built so far.
                System.Windows.Forms.MessageBox.Show(string.Format("LoadUserPermissions: {0}", exception.Message));
            }
        }

        /// <summary>
        /// Computes the five counters over chosen UUIDs of the bound table. UUIDProce is placed
        /// verbatim inside an IN list, so it must already be a comma-separated list of quoted
        /// values such as 'a','b'. Unlike GetTotals, no origin filtering is applied.
        /// </summary>
        private void GetTotalesSeleccionados(string UUIDProce)
        {
            try
            {
                if (this.TempGridCheckMarkSelection.SelectedCount > 0)
                {
                    DataTable dtComprobantes = (DataTable)gridControl1.DataSource;

                    // Each count adds UUID in (...) to the same condition that GetTotals uses for
                    // that label.
                    object Totales = dtComprobantes.Compute("count(uuid)", string.Format("EstatusSAT = EstatusEmpresa and UUID in ({0})", UUIDProce));
                    if (!ReferenceEquals(Totales, null) && !ReferenceEquals(Totales, DBNull.Value))
                    {
                        CorrectoslabelControl.Text = String.Format("{0:N0}", Convert.ToInt32(Totales));
                    }

                    Totales = dtComprobantes.Compute("Count(uuid)", string.Format("EstatusSAT is not null and EstatusEmpresa is null and UUID in ({0})", UUIDProce));
                    if (!ReferenceEquals(Totales, null) && !ReferenceEquals(Totales, DBNull.Value))
                    {
                        SoloSATlabelControl.Text = String.Format("{0:N0}", Convert.ToInt32(Totales));
                    }

                    Totales = dtComprobantes.Compute("Count(uuid)", string.Format("EstatusSAT is null and EstatusEmpresa is not null and UUID in ({0})", UUIDProce));
                    if (!ReferenceEquals(Totales, null) && !ReferenceEquals(Totales, DBNull.Value))
                    {
                        SoloEmpresalabelControl.Text = String.Format("{0:N0}", Convert.ToInt32(Totales));
                    }

                    Totales = dtComprobantes.Compute("Count(uuid)", string.Format("EstatusSAT is not null and EstatusEmpresa is not null and EstatusSAT <> EstatusEmpresa and UUID in ({0})", UUIDProce));
                    if (!ReferenceEquals(Totales, null) && !ReferenceEquals(Totales, DBNull.Value))
                    {
                        DiferenteslabelControl.Text = String.Format("{0:N0}", Convert.ToInt32(Totales));
                    }

                    Totales = dtComprobantes.Compute("Count(uuid)", string.Format("UUID in ({0})", UUIDProce));
                    if (!ReferenceEquals(Totales, null) && !ReferenceEquals(Totales, DBNull.Value))
                    {
                        TodoslabelControl.Text = String.Format("{0:N0}", Convert.ToInt32(Totales));
                    }
                }
                else
                {
                    ResumenradioGroup.SelectedIndex = 4;
                }
            }
            catch (System.Exception exc)
            {
                System.Windows.Forms.MessageBox.Show(exc.Message + Environment.NewLine + exc.StackTrace, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Returns a new table with the same schema, holding the rows of each ticked origin in the
        /// order Clientes, Proveedores, Recibos de Nómina. Rows with any other Origen value are
        /// never copied. Example: 5 Clientes rows and 3 Proveedores rows, with Proveedores
        /// unticked, give a 5-row table. The caller owns and disposes the result.
        /// </summary>
        private DataTable GetComprobantesFiltrados(DataTable dtComprobantes)
        {
            // Clone copies only columns and constraints, not rows.
            DataTable dtComprobantesFiltrados = dtComprobantes.Clone();

            if (ClientescheckEdit.Checked)
            {
                DataRow[] drRowClientes = dtComprobantes.Select("Origen = 'Clientes'");

                // CopyToDataTable throws when the source has no rows, hence the length checks.
                // This overload loads the rows into the given target table rather than creating a
                // new one.
                if (!ReferenceEquals(drRowClientes, null) && drRowClientes.Length > 0)
                {
                    drRowClientes.CopyToDataTable(dtComprobantesFiltrados, LoadOption.PreserveChanges);
                }
            }
            if (ProveedorescheckEdit.Checked)
            {
                DataRow[] drRowProveedores = dtComprobantes.Select("Origen = 'Proveedores'");

                if (!ReferenceEquals(drRowProveedores, null) && drRowProveedores.Length > 0)
                {
                    drRowProveedores.CopyToDataTable(dtComprobantesFiltrados, LoadOption.PreserveChanges);
                }
            }
            if (NominacheckEdit.Checked)
            {
                DataRow[] drRowNomina = dtComprobantes.Select("Origen = 'Recibos de Nómina'");

                if (!ReferenceEquals(drRowNomina, null) && drRowNomina.Length > 0)
                {
                    drRowNomina.CopyToDataTable(dtComprobantesFiltrados, LoadOption.PreserveChanges);
                }
            }

            return dtComprobantesFiltrados;
        }

        /// <summary>
        /// Runs its body only if bEnableEvents is true on entry, and holds it false while running.
        /// The order matters for later handlers: GeneralConfigInfo must exist before a search reads
        /// TipoFecha, the selector before an action reads checked rows, LoadUserPermissions before
        /// a search uses OrigenLabelControl.Text, and CallBack must be subscribed before LoadCFDIs
        /// fires events.
        /// </summary>
        private void xANR110214_Load(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    FormNameBarStaticItem.Caption = this.Name;
                    SetProgramMessage("Cargando información");
                    CLS_GeneralConfig_BAL GeneralConfigBAL = new CLS_GeneralConfig_BAL();
                    GeneralConfigInfo = GeneralConfigBAL.GetGeneralConfigInfo();
                    loadActualDate();
                    TempGridCheckMarkSelection = new LORVAVEX.MINETRA.WinForms.Common.GridCheckBoxRowSelector(this.gridView1);
                    LoadUserPermissions();
                    CallBack = new CLS_BackgroundCallBack();
                    CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(EventCallBackGral);
                }
                catch (System.Exception exc)
                {
                    System.Windows.Forms.MessageBox.Show(exc.Message + Environment.NewLine + exc.StackTrace, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                }
                finally
                {
                    // Re-enables handlers even after a failure, so the form stays usable with
                    // whatever was set up.
                    bEnableEvents = true;
                    SetProgramMessage("");
                }
            }
        }

        private void SearchSimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                try
                {
                    if (Convert.ToInt32(AnioSpinEdit.EditValue) < 2011)
                    {
                        throw new System.Exception("Debe establecer un año superior al 2010");
                    }

                    if (String.IsNullOrEmpty(MonthComboBoxEdit.SelectedItem.ToString()) == true)
                    {
                        throw new System.Exception("Debe establecer un mes");
                    }

                    // Setting index 4 while bEnableEvents is true triggers
                    // ResumenradioGroup_SelectedIndexChanged if the index changes, which clears
                    // the row filter on the current data before the new load starts.
                    ResumenradioGroup.SelectedIndex = 4;

                    int _anio = Convert.ToInt32(AnioSpinEdit.EditValue);
                    int _mes = MonthComboBoxEdit.SelectedIndex + 1;
                    string _origen = OrigenLabelControl.Text;
                    string _tipoFecha = GeneralConfigInfo.TipoFecha;

                    CallBack.RunMethod(new Thread(() => { this.LoadCFDIs(_anio, _mes, _origen, _tipoFecha); }));
                }
                catch (System.Exception exc)
                {
                    System.Windows.Forms.MessageBox.Show(exc.Message + Environment.NewLine + exc.StackTrace, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                }
            }
        }

        /// <summary>
        /// Applies one step reported by LoadCFDIs; a null response or an unknown StepCustom is
        /// ignored. The case strings must match the codes LoadCFDIs sends exactly. WAITGRID and
        /// NOWAITGRID pair the loading panel with bEnableEvents, so the gating flag and the panel
        /// change together.
        /// </summary>
        private void EventCallBackGral(object sender, CLS_BackgroundResponse e)
        {
            if (!ReferenceEquals(e.Response, null))
            {
                switch (e.Response.StepCustom)
                {
                    case "LOADGRID":
                        {
                            this.gridControl1.DataSource = e.Response.TableValue; ;
                        }
                        break;

                    case "WAITGRID":
                        {
                            bEnableEvents = false;
                            this.gridView1.ShowLoadingPanel();
                        }
                        break;

                    case "NOWAITGRID":
                        {
                            bEnableEvents = true;
                            this.gridView1.HideLoadingPanel();
                        }
                        break;

                    case "CLEARSELECTION":
                        {
                            this.TempGridCheckMarkSelection.ClearSelection();
                        }
                        break;

                    case "PROGRAMMESSAGE":
                        {
                            this.SetProgramMessage(e.Response.MssgGral);
                        }
                        break;

                    case "SHOWMSSG":
                        {
                            this.SetProgramMessage(e.Response.MssgGral);
                            System.Windows.Forms.MessageBox.Show(e.Response.MssgGral, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                        }
                        break;

                    case "GETTOTALS":
                        {
                            this.GetTotals();
                        }
                        break;
                }

            }
        }

        /// <summary>
        /// Toggles the grid's find panel. It has no bEnableEvents check, so it works during a load.
        /// </summary>
        private void SearchbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (this.gridView1.IsFindPanelVisible)
            {
                this.gridView1.HideFindPanel();
            }
            else
            {
                this.gridView1.ShowFindPanel();
            }
        }

        /// <summary>
        /// Opens a viewer for the first checked row only; other checked rows are ignored. A
        /// non-empty EstatusSAT selects CLS_gMaestraSAT_BAL, otherwise CLS_gMaestraBAL is used;
        /// both look the row up by IdgMaestra.
        /// </summary>
        private void ViewXMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;

                try
                {
                    if (this.TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        CLS_gMaestraInfo _gMaestraInfo = null;
                        DataRowView dataRowView = (DataRowView)this.TempGridCheckMarkSelection.GetSelectedRow(0);

                        if (dataRowView["RFC"].ToString() != "*****")
                        {
                            if (!string.IsNullOrEmpty(dataRowView["EstatusSAT"].ToString()))
                            {
                                CLS_gMaestraSAT_BAL _gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                                _gMaestraInfo = _gMaestraSAT_BAL.GetEntityObjects(Convert.ToInt32(dataRowView["IdgMaestra"]));

                                // The extra GetGenericXML lookup happens only for a uuid longer
                                // than 36 characters, the length of a standard textual UUID. For a
                                // 36-character uuid, XML keeps whatever the loaded object already
                                // carries.
                                if (!ReferenceEquals(_gMaestraInfo, null) && _gMaestraInfo.uuid.Length > 36)
                                {
                                    _gMaestraInfo.XML = _gMaestraSAT_BAL.GetGenericXML(_gMaestraInfo.uuid);
                                }
                            }
                            else
                            {
                                CLS_gMaestraBAL gMaestraBAL = new CLS_gMaestraBAL();
                                _gMaestraInfo = gMaestraBAL.GetEntityObjects(Convert.ToInt32(dataRowView["IdgMaestra"]));

                                if (!ReferenceEquals(_gMaestraInfo, null) && _gMaestraInfo.uuid.Length > 36)
                                {
                                    _gMaestraInfo.XML = gMaestraBAL.GetGenericXML(_gMaestraInfo.uuid);
                                }
                            }

                            // A missing object and an empty XML string both lead to the no-XML
                            // message rather than an empty viewer.
                            if (!ReferenceEquals(_gMaestraInfo, null) && !string.IsNullOrEmpty(_gMaestraInfo.XML))
                            {
                                using (xANV100010 _xANV100010 = new xANV100010())
                                {
                                    _xANV100010.gMaestraInfo = _gMaestraInfo;
                                    _xANV100010.ShowDialog();
                                }
                            }
                            else
                            {
                                System.Windows.Forms.MessageBox.Show("No se encontro XML para Visualizar.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                            }
                        }
                        else
                        {
                            System.Windows.Forms.MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                        }
                    }
                }
                catch (System.Exception exc)
                {
                    System.Windows.Forms.MessageBox.Show(exc.Message, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                }
                finally
                {
                    // The selection is cleared even after an error, so the user must check rows
                    // again before the next action.
                    this.TempGridCheckMarkSelection.ClearSelection();
                    bEnableEvents = true;
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Runs one report over every checked row. The first pass aborts on any masked row and
        /// requires all rows to share the same Origen. A return inside the try still runs finally,
        /// which clears the selection and re-enables events. The report choice and the QR code data
        /// come from the first checked row alone.
        /// </summary>
        private void ViewRPTbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                try
                {
                    // Unlike the other actions, this one also tolerates a selector that was never
                    // created.
                    if (this.TempGridCheckMarkSelection != null && this.TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        string origen = null;

                        for (int i = 0; i < this.TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            DataRowView dataRowView = (DataRowView)this.TempGridCheckMarkSelection.GetSelectedRow(i);

                            if (dataRowView["RFC"].ToString() == "*****")
                            {
                                System.Windows.Forms.MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.", "Importante", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                                return;
                            }

                            // origen is taken from the first row, and later rows are compared with
                            // it ignoring case, so "Clientes" and "clientes" pass together.
                            if (string.IsNullOrEmpty(origen))
                            {
                                origen = dataRowView["Origen"].ToString();
                            }
                            else
                            {
                                if (string.Compare(origen, dataRowView["Origen"].ToString(), true) != 0)
                                {
                                    System.Windows.Forms.MessageBox.Show("Unicamente debe seleccionar comprobantes del mismo origen.", "Importante", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                                    return;
                                }
                            }
                        }

                        CLS_ReportBAL _ReportBAL = new CLS_ReportBAL();
                        CLS_ReportInfo _ReportInfo = null;
                        CLS_gMaestraInfo _gMaestraInfo = null;

                        // The report is chosen from the first row: a non-empty EstatusSAT selects
                        // GetRecibosSAT or GetComprobantesSAT, otherwise GetRecibos or
                        // GetComprobantes. The Recibos variant is used when the loaded Origen
                        // equals "Recibos de Nómina" after trimming. A null object here throws and
                        // is shown by the catch.
                        DataRowView _DataRowView = (DataRowView)this.TempGridCheckMarkSelection.GetSelectedRow(0);
                        if (!string.IsNullOrEmpty(_DataRowView["EstatusSAT"].ToString()))
                        {
                            CLS_gMaestraSAT_BAL _gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                            _gMaestraInfo = _gMaestraSAT_BAL.GetEntityObjects(Convert.ToInt32(_DataRowView["IdgMaestra"]));

                            if (string.Equals(_gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                            {
                                _ReportInfo = _ReportBAL.GetReport("GetRecibosSAT");
                            }
                            else
                            {
                                _ReportInfo = _ReportBAL.GetReport("GetComprobantesSAT");
                            }
                        }
                        else
                        {
                            CLS_gMaestraBAL gMaestraBAL = new CLS_gMaestraBAL();
                            _gMaestraInfo = gMaestraBAL.GetEntityObjects(Convert.ToInt32(_DataRowView["IdgMaestra"]));

                            if (string.Equals(_gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                            {
                                _ReportInfo = _ReportBAL.GetReport("GetRecibos");
                            }
                            else
                            {
                                _ReportInfo = _ReportBAL.GetReport("GetComprobantes");
                            }
                        }

                        if (ReferenceEquals(_ReportInfo, null))
                        {
                            throw new System.Exception("No se ha encontrado el reporte.");
                        }

                        ArrayList arrayList = new ArrayList();
                        string idsGMaestra = string.Empty;

                        // All checked IdgMaestra values are joined with commas into one string and
                        // passed as a single ArrayList element; rows 12, 15 and 20 give
                        // "12,15,20".
                        for (int i = 0; i < this.TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            DataRowView dataRowView = (DataRowView)this.TempGridCheckMarkSelection.GetSelectedRow(i);
                            idsGMaestra = string.IsNullOrEmpty(idsGMaestra) ? dataRowView["IdgMaestra"].ToString() : string.Format("{0},{1}", idsGMaestra, dataRowView["IdgMaestra"].ToString());
                        }
                        arrayList.Add(idsGMaestra);

                        //BUSCAR Y ASIGNAR VALOR DE QRCODE PARA EL REPORTE//
                        CLS_QRCodeBAL _QRCodeBAL = new CLS_QRCodeBAL();
                        CLS_gComprobanteInfo _gComprobanteInfo = new CLS_gComprobanteInfo();

                        LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gComproanteSAT_BAL _gComprobanteBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gComproanteSAT_BAL();
                        LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gComprobanteBAL gComprobanteBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gComprobanteBAL();
                        // The comprobante record is read from the same side as the report, chosen
                        // by the first row's EstatusSAT, and only its SelloCFD is used below.
                        if (!string.IsNullOrEmpty(_DataRowView["EstatusSAT"].ToString()))
                        {
                            _gComprobanteInfo = _gComprobanteBAL.GetEntityObject(_gMaestraInfo.ID);
                        }
                        else
                        {
                            _gComprobanteInfo = gComprobanteBAL.GetEntityObject(_gMaestraInfo.ID);
                        }

                        // When no comprobante record is found, no QR code is inserted, but the
                        // report still runs.
                        if (!ReferenceEquals(_gComprobanteInfo, null))
                        {
                            _QRCodeBAL.BuildAndInsertQRCode(99, _gMaestraInfo.ID,
                                            _gMaestraInfo.Total,
                                            _gMaestraInfo.TipoDeCambio,
                                            _gMaestraInfo.VersionCFDI,
                                            _gComprobanteInfo.SelloCFD,
                                            _gMaestraInfo.RFCEmisor,
                                            _gMaestraInfo.RFCReceptor,
                                            _gMaestraInfo.uuid, 2);
                        }

                        CLS_Report standarReport = new CLS_Report();
                        standarReport.connectionString = CONFIG.SystemConnectionString;
                        // The first row's QR record is deleted in finally with the same 99
                        // argument used to insert it, so it is removed whether PerformReport
                        // succeeds or throws.
                        try
                        {
                            standarReport.PerformReport(_ReportInfo.Id, arrayList, 0);
                        }
                        finally
                        {
                            _QRCodeBAL.DeleteQRCode(99, _gMaestraInfo.ID);
                        }
                    }
                }
                catch (System.Exception exc)
                {
                    System.Windows.Forms.MessageBox.Show(exc.Message, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                }
                finally
                {
                    this.TempGridCheckMarkSelection.ClearSelection();
                    bEnableEvents = true;
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Writes the XML of every checked row into a folder the user picks, one file per row,
        /// named after the uuid. Each row is resolved as in ViewXMLbarButtonItem_ItemClick, by
        /// EstatusSAT side and IdgMaestra, and one download entry is logged per written file. Rows
        /// without XML are skipped silently.
        /// </summary>
        private void XMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;

                try
                {
                    if (this.TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        using (System.Windows.Forms.FolderBrowserDialog FolderBrowserDialog = new System.Windows.Forms.FolderBrowserDialog())
                        {
                        // The dialog result is not read; a non-empty SelectedPath is the only test
                        // that a folder was chosen.
                        FolderBrowserDialog.ShowDialog();

                        if (!string.IsNullOrEmpty(FolderBrowserDialog.SelectedPath))
                        {
                            for (int i = 0; i < this.TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo _gMaestraInfo = null;
                                DataRowView dataRowView = (DataRowView)this.TempGridCheckMarkSelection.GetSelectedRow(i);

                                // A masked row stops the loop at that point: files already written
                                // stay, later rows are not processed and the completion message is
                                // not shown.
                                if (dataRowView["RFC"].ToString() == "*****")
                                {
                                    System.Windows.Forms.MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.", "Importante", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                                    return;
                                }

                                if (!string.IsNullOrEmpty(dataRowView["EstatusSAT"].ToString()))
                                {
                                    CLS_gMaestraSAT_BAL _gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                                    _gMaestraInfo = _gMaestraSAT_BAL.GetEntityObjects(Convert.ToInt32(dataRowView["IdgMaestra"]));

                                    if (!ReferenceEquals(_gMaestraInfo, null))
                                    {
                                        if (_gMaestraInfo.uuid.Length > 36)
                                            _gMaestraInfo.XML = _gMaestraSAT_BAL.GetGenericXML(_gMaestraInfo.uuid);
                                    }
                                }
                                else
                                {
                                    CLS_gMaestraBAL gMaestraBAL = new CLS_gMaestraBAL();
                                    _gMaestraInfo = gMaestraBAL.GetEntityObjects(Convert.ToInt32(dataRowView["IdgMaestra"]));

                                    if (!ReferenceEquals(_gMaestraInfo, null))
                                    {
                                        if (_gMaestraInfo.uuid.Length > 36)
                                            _gMaestraInfo.XML = gMaestraBAL.GetGenericXML(_gMaestraInfo.uuid);
                                    }
                                }

                                if (!ReferenceEquals(_gMaestraInfo, null) && !string.IsNullOrEmpty(_gMaestraInfo.XML))
                                {
                                    // Trims the text and removes whitespace between adjacent tags,
                                    // so "<a>", a newline and spaces, then "<b>" is written as
                                    // "<a><b>". Whitespace inside text that contains other
                                    // characters is kept.
                                    string strResult = _gMaestraInfo.XML.Trim();
                                    string pattern = @">\s+<";
                                    string replacement = "><";
                                    System.Text.RegularExpressions.Regex regex = new System.Text.RegularExpressions.Regex(pattern);
                                    strResult = regex.Replace(strResult, replacement);

                                    // StreamWriter with a path creates the file or overwrites an
                                    // existing one, so downloading the same uuid again replaces
                                    // the earlier file. The text is written in StreamWriter's
                                    // default UTF-8 encoding.
                                    using (System.IO.StreamWriter StreamWriter = new System.IO.StreamWriter(System.IO.Path.Combine(FolderBrowserDialog.SelectedPath, string.Format("{0}.xml", _gMaestraInfo.uuid))))
                                    {
                                        StreamWriter.Write(strResult);
                                    }

                                    // The log entry names the file as Serie-Folio, e.g. A-123.xml,
                                    // even though the written file is named by uuid.
                                    CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", string.Format("{0}-{1}.xml", _gMaestraInfo.Serie, _gMaestraInfo.Folio), "", 0, "Descarga OK", _gMaestraInfo.Origen, "");
                                }
                            }
                        }

                        System.Windows.Forms.MessageBox.Show("Archivos descargados.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                        }
                    }
                }
                catch (System.Exception exc)
                {
                    System.Windows.Forms.MessageBox.Show(exc.Message, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                }
                finally
                {
                    this.TempGridCheckMarkSelection.ClearSelection();
                    bEnableEvents = true;
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                }
            }
        }

        private void PrintPreviewbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            this.gridControl1.ShowPrintPreview();
        }

        private void ExcelbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(this.gridControl1);
        }

        /// <summary>
        /// Colours each data row by its two statuses, matching the legend squares beside the
        /// summary options. Rows are LightSkyBlue when EstatusSAT is empty, SpringGreen when only
        /// EstatusEmpresa is empty, and Silver when both exist and differ ignoring case; equal
        /// statuses keep the default colour. Negative handles belong to group rows and are skipped.
        /// The empty catch leaves a row uncoloured if reading a cell fails.
        /// </summary>
        private void gridView1_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e)
        {
            try
            {
                if (e.RowHandle >= 0)
                {
                    string estatusSAT = gridView1.GetRowCellValue(e.RowHandle, EstatusSATgridColumn).ToString().Trim();

                    if (string.IsNullOrEmpty(estatusSAT))
                    {
                        e.Appearance.BackColor = Color.LightSkyBlue;
                    }
                    else
                    {
                        string estatusEmpresa = gridView1.GetRowCellValue(e.RowHandle, EstatusEmpresagridColumn).ToString().Trim();

                        if (string.IsNullOrEmpty(estatusEmpresa))
                        {
                            e.Appearance.BackColor = Color.SpringGreen;
                        }
                        else
                        {

                            if (string.Compare(gridView1.GetRowCellValue(e.RowHandle, EstatusEmpresagridColumn).ToString(), gridView1.GetRowCellValue(e.RowHandle, EstatusSATgridColumn).ToString(), true) != 0)
                            {
                                e.Appearance.BackColor = Color.Silver;
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Applies the chosen summary option as the RowFilter of the grid's DataView, then clears
        /// checks and recomputes the counters. Option 0 shows equal statuses, 1 a null
        /// EstatusEmpresa, 2 a null EstatusSAT, 3 both present and different, and 4 or any other
        /// index no filter. Options 1 and 2 do not require the other status, so a row with both
        /// statuses null is listed under each, unlike in the counters of GetTotals.
        /// </summary>
        private void ResumenradioGroup_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                    this.SetProgramMessage("Guardando los datos modificados...");

                    // The cast expects the view's DataSource to be a DataView. Setting its
                    // RowFilter replaces any origin filter set by OrigencheckEdit_CheckedChanged,
                    // because both handlers write the same property.
                    DataView dvComprobantes = (DataView)gridView1.DataSource;
                    if (!ReferenceEquals(dvComprobantes, null) && dvComprobantes.Table.Rows.Count > 0)
                    {
                        if (!splashScreenManager1.IsSplashFormVisible)
                            splashScreenManager1.ShowWaitForm();

                        splashScreenManager1.SetWaitFormDescription("Filtrando los datos...");

                        switch (ResumenradioGroup.SelectedIndex)
                        {
                            case 0:
                                dvComprobantes.RowFilter = "EstatusSAT = EstatusEmpresa";
                                break;
                            case 1:
                                dvComprobantes.RowFilter = "EstatusEmpresa is null";
                                break;
                            case 2:
                                dvComprobantes.RowFilter = "EstatusSAT is null";
                                break;
                            case 3:
                                dvComprobantes.RowFilter = "EstatusEmpresa is not null and EstatusSAT is not null and EstatusEmpresa <> EstatusSAT";
                                break;
                            case 4:
                                dvComprobantes.RowFilter = "";
                                break;
                            default:
                                dvComprobantes.RowFilter = "";
                                break;
                        }

                        this.TempGridCheckMarkSelection.ClearSelection();
                        // GetTotals reads the DataTable, not this view, so the counters do not
                        // shrink to the chosen option.
                        GetTotals();
                    }
                }
                catch (System.Exception exc)
                {
                    System.Windows.Forms.MessageBox.Show(exc.Message + Environment.NewLine + exc.StackTrace, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                    this.SetProgramMessage("");

                    if (splashScreenManager1.IsSplashFormVisible)
                        splashScreenManager1.CloseWaitForm();
                }
            }
        }

        /// <summary>
        /// Shared handler of the three origin check boxes. It rebuilds the DataView RowFilter as an
        /// Or of the ticked origins, then clears checks and recomputes the counters, which
        /// GetComprobantesFiltrados limits to the same origins. Example: with Clientes unticked,
        /// the filter becomes "Origen = 'Proveedores' Or Origen = 'Recibos de Nómina'".
        /// </summary>
        private void OrigencheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    this.Cursor = System.Windows.Forms.Cursors.WaitCursor;

                    if (!ReferenceEquals(gridView1.DataSource, null))
                    {
                        DataView dvComprobantes = (DataView)gridView1.DataSource;
                        if (!ReferenceEquals(dvComprobantes, null) && dvComprobantes.Table.Rows.Count > 0)
                        {
                            string filtro = string.Empty;

                            filtro = ClientescheckEdit.Checked ? "Origen = 'Clientes'" : "";
                            filtro += ProveedorescheckEdit.Checked ? string.IsNullOrEmpty(filtro) ? "Origen = 'Proveedores'" : " Or Origen = 'Proveedores'" : "";
                            filtro += NominacheckEdit.Checked ? string.IsNullOrEmpty(filtro) ? "Origen = 'Recibos de Nómina'" : " Or Origen = 'Recibos de Nómina'" : "";
                            // With nothing ticked, the filter Origen = '' is used, which matches
                            // only rows whose Origen is an empty string; an empty RowFilter would
                            // show every row instead.
                            filtro += string.IsNullOrEmpty(filtro) ? "Origen = ''" : "";

                            dvComprobantes.RowFilter = filtro;
                            this.TempGridCheckMarkSelection.ClearSelection();
                            GetTotals();
                        }
                    }
                }
            }
            catch
            {

            }
            finally
            {
                bEnableEvents = true;
                this.Cursor = System.Windows.Forms.Cursors.Default;
            }
        }

        #region gridView events
        private void gridView1_CustomRowFilter(object sender, DevExpress.XtraGrid.Views.Base.RowFilterEventArgs e)
        {

        }
        #endregion

        /// <summary>
        /// Opens the rejected-documents dialog for the selected year and month. It passes
        /// OrigenesValidos and the timbrado flag to GetComprobantesRechazados and hands the splash
        /// manager to the dialog. The designer sets this button's visibility to OnlyInCustomizing.
        /// </summary>
        private void VisorRechazadosbarButtonItem_ItemClick_1(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                try
                {
                    // Month, year and date type are read from the controls at click time, so they
                    // can differ from the data shown if the user changed year or month without
                    // searching again.
                    int Mes = MonthComboBoxEdit.SelectedIndex + 1;
                    int Anio = Convert.ToInt32(AnioSpinEdit.EditValue);
                    int PorFechaTimbrado = GeneralConfigInfo.TipoFecha == "Fecha de Timbrado" ? 1 : 0;
                    string Origen = OrigenLabelControl.Text;

                    if (!splashScreenManager1.IsSplashFormVisible)
                        splashScreenManager1.ShowWaitForm();

                    splashScreenManager1.SetWaitFormCaption("Por favor espere...");
                    splashScreenManager1.SetWaitFormDescription("Recuperando información de los comprobantes.");
                    // DoEvents lets the wait form paint its caption and description before the
                    // blocking data call in the using initialiser.
                    Application.DoEvents();

                    CLS_gMaestraSAT_BAL _gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();

                    // The data is fetched while the dialog is being built, so a failure there
                    // skips ShowDialog and lands in the catch. The finally then closes the wait
                    // form if it is still open.
                    using (xANR170010 _xANR170010 = new xANR170010()
                    {
                        SP = splashScreenManager1,
                        Dt = _gMaestraSAT_BAL.GetComprobantesRechazados(Anio, Mes, PorFechaTimbrado, OrigenesValidos)
                    })
                    {
                        _xANR170010.ShowDialog();
                    }
                }
                catch (System.Exception exc)
                {
                    System.Windows.Forms.MessageBox.Show(exc.Message + Environment.NewLine + exc.StackTrace, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                }
                finally
                {
                    if (splashScreenManager1.IsSplashFormVisible)
                        splashScreenManager1.CloseWaitForm();

                    bEnableEvents = true;
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Disposes the designer's component container, which holds the image collection, before
        /// the base form disposes its controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANR110214));
            this.ToolsribbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ViewersribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ViewXMLbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ViewRPTbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.DowloadsribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.XMLbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.OptionsribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.SearchbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.VisorRechazadosbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.PrintPreviewbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ExcelbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.NominacheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.ProveedorescheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.ClientescheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.OrigenLabelControl = new DevExpress.XtraEditors.LabelControl();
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
            this.MonthComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.LabelControl2 = new DevExpress.XtraEditors.LabelControl();
            this.LabelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.SearchSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.AnioSpinEdit = new DevExpress.XtraEditors.SpinEdit();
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
            this.EstatusInternoColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Largeimage = new DevExpress.Utils.ImageCollection(this.components);
            this.splashScreenManager1 = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(WaitForm1), true, true);
            this.Calendario_PgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.NominacheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProveedorescheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientescheckEdit.Properties)).BeginInit();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ResumenradioGroup.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonthComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AnioSpinEdit.Properties)).BeginInit();
            this.tabControl1.SuspendLayout();
            this.tabPage1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Largeimage)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.ViewXMLbarButtonItem,
            this.ViewRPTbarButtonItem,
            this.XMLbarButtonItem,
            this.SearchbarButtonItem,
            this.PrintPreviewbarButtonItem,
            this.ExcelbarButtonItem,
            this.VisorRechazadosbarButtonItem});
            this.RibbonControl.LargeImages = this.Largeimage;
            this.RibbonControl.MaxItemId = 17;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ToolsribbonPage});
            this.RibbonControl.Size = new System.Drawing.Size(1002, 130);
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
            // 
            // ToolsribbonPage
            // 
            this.ToolsribbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ViewersribbonPageGroup,
            this.DowloadsribbonPageGroup,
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
            this.ViewXMLbarButtonItem.Id = 9;
            this.ViewXMLbarButtonItem.ImageOptions.LargeImageIndex = 0;
            this.ViewXMLbarButtonItem.Name = "ViewXMLbarButtonItem";
            this.ViewXMLbarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.ViewXMLbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ViewXMLbarButtonItem_ItemClick);
            // 
            // ViewRPTbarButtonItem
            // 
            this.ViewRPTbarButtonItem.Caption = "Ver Formato";
            this.ViewRPTbarButtonItem.Id = 10;
            this.ViewRPTbarButtonItem.ImageOptions.LargeImageIndex = 9;
            this.ViewRPTbarButtonItem.Name = "ViewRPTbarButtonItem";
            this.ViewRPTbarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.ViewRPTbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ViewRPTbarButtonItem_ItemClick);
            // 
            // DowloadsribbonPageGroup
            // 
            this.DowloadsribbonPageGroup.ItemLinks.Add(this.XMLbarButtonItem);
            this.DowloadsribbonPageGroup.Name = "DowloadsribbonPageGroup";
            this.DowloadsribbonPageGroup.Text = "Descargas";
            // 
            // XMLbarButtonItem
            // 
            this.XMLbarButtonItem.Caption = "Descargar XML";
            this.XMLbarButtonItem.Id = 11;
            this.XMLbarButtonItem.ImageOptions.LargeImageIndex = 11;
            this.XMLbarButtonItem.Name = "XMLbarButtonItem";
            this.XMLbarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.XMLbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.XMLbarButtonItem_ItemClick);
            // 
            // OptionsribbonPageGroup
            // 
            this.OptionsribbonPageGroup.ItemLinks.Add(this.SearchbarButtonItem);
            this.OptionsribbonPageGroup.ItemLinks.Add(this.VisorRechazadosbarButtonItem);
            this.OptionsribbonPageGroup.ItemLinks.Add(this.PrintPreviewbarButtonItem);
            this.OptionsribbonPageGroup.ItemLinks.Add(this.ExcelbarButtonItem);
            this.OptionsribbonPageGroup.Name = "OptionsribbonPageGroup";
            this.OptionsribbonPageGroup.Text = "Opciones";
            // 
            // SearchbarButtonItem
            // 
            this.SearchbarButtonItem.Caption = "Buscar";
            this.SearchbarButtonItem.Id = 12;
            this.SearchbarButtonItem.ImageOptions.LargeImageIndex = 3;
            this.SearchbarButtonItem.Name = "SearchbarButtonItem";
            this.SearchbarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.SearchbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.SearchbarButtonItem_ItemClick);
            // 
            // VisorRechazadosbarButtonItem
            // 
            this.VisorRechazadosbarButtonItem.Caption = "Visualizar Rechazados";
            this.VisorRechazadosbarButtonItem.Id = 16;
            this.VisorRechazadosbarButtonItem.ImageOptions.LargeImageIndex = 12;
            this.VisorRechazadosbarButtonItem.Name = "VisorRechazadosbarButtonItem";
            this.VisorRechazadosbarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.VisorRechazadosbarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInCustomizing;
            this.VisorRechazadosbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.VisorRechazadosbarButtonItem_ItemClick_1);
            // 
            // PrintPreviewbarButtonItem
            // 
            this.PrintPreviewbarButtonItem.Caption = "Vista Previa";
            this.PrintPreviewbarButtonItem.Id = 13;
            this.PrintPreviewbarButtonItem.ImageOptions.LargeImageIndex = 1;
            this.PrintPreviewbarButtonItem.Name = "PrintPreviewbarButtonItem";
            this.PrintPreviewbarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.PrintPreviewbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.PrintPreviewbarButtonItem_ItemClick);
            // 
            // ExcelbarButtonItem
            // 
            this.ExcelbarButtonItem.Caption = "Exportar a Excel";
            this.ExcelbarButtonItem.Id = 14;
            this.ExcelbarButtonItem.ImageOptions.LargeImageIndex = 2;
            this.ExcelbarButtonItem.Name = "ExcelbarButtonItem";
            this.ExcelbarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.ExcelbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExcelbarButtonItem_ItemClick);
            // 
            // NominacheckEdit
            // 
            this.NominacheckEdit.EditValue = true;
            this.NominacheckEdit.Location = new System.Drawing.Point(189, 29);
            this.NominacheckEdit.Name = "NominacheckEdit";
            this.NominacheckEdit.Properties.Caption = "Nomina";
            this.NominacheckEdit.Size = new System.Drawing.Size(75, 19);
            this.NominacheckEdit.TabIndex = 58;
            this.NominacheckEdit.CheckedChanged += new System.EventHandler(this.OrigencheckEdit_CheckedChanged);
            // 
            // ProveedorescheckEdit
            // 
            this.ProveedorescheckEdit.EditValue = true;
            this.ProveedorescheckEdit.Location = new System.Drawing.Point(94, 29);
            this.ProveedorescheckEdit.Name = "ProveedorescheckEdit";
            this.ProveedorescheckEdit.Properties.Caption = "Proveedores";
            this.ProveedorescheckEdit.Size = new System.Drawing.Size(89, 19);
            this.ProveedorescheckEdit.TabIndex = 57;
            this.ProveedorescheckEdit.CheckedChanged += new System.EventHandler(this.OrigencheckEdit_CheckedChanged);
            // 
            // ClientescheckEdit
            // 
            this.ClientescheckEdit.EditValue = true;
            this.ClientescheckEdit.Location = new System.Drawing.Point(13, 29);
            this.ClientescheckEdit.Name = "ClientescheckEdit";
            this.ClientescheckEdit.Properties.Caption = "Clientes";
            this.ClientescheckEdit.Size = new System.Drawing.Size(75, 19);
            this.ClientescheckEdit.TabIndex = 56;
            this.ClientescheckEdit.CheckedChanged += new System.EventHandler(this.OrigencheckEdit_CheckedChanged);
            // 
            // OrigenLabelControl
            // 
            this.OrigenLabelControl.Location = new System.Drawing.Point(467, 9);
            this.OrigenLabelControl.Name = "OrigenLabelControl";
            this.OrigenLabelControl.Size = new System.Drawing.Size(0, 13);
            this.OrigenLabelControl.TabIndex = 55;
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
            this.panel1.Location = new System.Drawing.Point(732, 2);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(266, 96);
            this.panel1.TabIndex = 54;
            // 
            // TodoslabelControl
            // 
            this.TodoslabelControl.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.TodoslabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))));
            this.TodoslabelControl.Appearance.Options.UseFont = true;
            this.TodoslabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal;
            this.TodoslabelControl.Location = new System.Drawing.Point(180, 71);
            this.TodoslabelControl.Name = "TodoslabelControl";
            this.TodoslabelControl.Size = new System.Drawing.Size(83, 17);
            this.TodoslabelControl.TabIndex = 9;
            this.TodoslabelControl.Text = "0";
            // 
            // DiferenteslabelControl
            // 
            this.DiferenteslabelControl.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.DiferenteslabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))));
            this.DiferenteslabelControl.Appearance.Options.UseFont = true;
            this.DiferenteslabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal;
            this.DiferenteslabelControl.Location = new System.Drawing.Point(180, 54);
            this.DiferenteslabelControl.Name = "DiferenteslabelControl";
            this.DiferenteslabelControl.Size = new System.Drawing.Size(83, 17);
            this.DiferenteslabelControl.TabIndex = 8;
            this.DiferenteslabelControl.Text = "0";
            // 
            // SoloEmpresalabelControl
            // 
            this.SoloEmpresalabelControl.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.SoloEmpresalabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))));
            this.SoloEmpresalabelControl.Appearance.Options.UseFont = true;
            this.SoloEmpresalabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal;
            this.SoloEmpresalabelControl.Location = new System.Drawing.Point(180, 37);
            this.SoloEmpresalabelControl.Name = "SoloEmpresalabelControl";
            this.SoloEmpresalabelControl.Size = new System.Drawing.Size(83, 17);
            this.SoloEmpresalabelControl.TabIndex = 7;
            this.SoloEmpresalabelControl.Text = "0";
            // 
            // SoloSATlabelControl
            // 
            this.SoloSATlabelControl.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.SoloSATlabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))));
            this.SoloSATlabelControl.Appearance.Options.UseFont = true;
            this.SoloSATlabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal;
            this.SoloSATlabelControl.Location = new System.Drawing.Point(180, 20);
            this.SoloSATlabelControl.Name = "SoloSATlabelControl";
            this.SoloSATlabelControl.Size = new System.Drawing.Size(83, 17);
            this.SoloSATlabelControl.TabIndex = 6;
            this.SoloSATlabelControl.Text = "0";
            // 
            // CorrectoslabelControl
            // 
            this.CorrectoslabelControl.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.CorrectoslabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))));
            this.CorrectoslabelControl.Appearance.Options.UseFont = true;
            this.CorrectoslabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal;
            this.CorrectoslabelControl.Location = new System.Drawing.Point(180, 3);
            this.CorrectoslabelControl.Name = "CorrectoslabelControl";
            this.CorrectoslabelControl.Size = new System.Drawing.Size(83, 17);
            this.CorrectoslabelControl.TabIndex = 5;
            this.CorrectoslabelControl.Text = "0";
            // 
            // ResumenradioGroup
            // 
            this.ResumenradioGroup.Location = new System.Drawing.Point(24, 0);
            this.ResumenradioGroup.Name = "ResumenradioGroup";
            this.ResumenradioGroup.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Correctos"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Solo los tiene el SAT"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Solo los tiene la empresa"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Diferentes en Estatus"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Todos")});
            this.ResumenradioGroup.Size = new System.Drawing.Size(150, 96);
            this.ResumenradioGroup.TabIndex = 4;
            this.ResumenradioGroup.SelectedIndexChanged += new System.EventHandler(this.ResumenradioGroup_SelectedIndexChanged);
            // 
            // panel5
            // 
            this.panel5.BackColor = System.Drawing.Color.Silver;
            this.panel5.Location = new System.Drawing.Point(7, 57);
            this.panel5.Name = "panel5";
            this.panel5.Size = new System.Drawing.Size(15, 15);
            this.panel5.TabIndex = 3;
            // 
            // panel4
            // 
            this.panel4.BackColor = System.Drawing.Color.SpringGreen;
            this.panel4.Location = new System.Drawing.Point(7, 23);
            this.panel4.Name = "panel4";
            this.panel4.Size = new System.Drawing.Size(15, 15);
            this.panel4.TabIndex = 2;
            // 
            // panel3
            // 
            this.panel3.BackColor = System.Drawing.Color.LightSkyBlue;
            this.panel3.Location = new System.Drawing.Point(7, 40);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(15, 15);
            this.panel3.TabIndex = 1;
            // 
            // panel2
            // 
            this.panel2.BackColor = System.Drawing.Color.White;
            this.panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel2.Location = new System.Drawing.Point(7, 6);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(15, 15);
            this.panel2.TabIndex = 0;
            // 
            // MonthComboBoxEdit
            // 
            this.MonthComboBoxEdit.Location = new System.Drawing.Point(189, 6);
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
            this.MonthComboBoxEdit.TabIndex = 53;
            // 
            // LabelControl2
            // 
            this.LabelControl2.Location = new System.Drawing.Point(160, 9);
            this.LabelControl2.Name = "LabelControl2";
            this.LabelControl2.Size = new System.Drawing.Size(23, 13);
            this.LabelControl2.TabIndex = 52;
            this.LabelControl2.Text = "Mes:";
            // 
            // LabelControl1
            // 
            this.LabelControl1.Location = new System.Drawing.Point(6, 9);
            this.LabelControl1.Name = "LabelControl1";
            this.LabelControl1.Size = new System.Drawing.Size(23, 13);
            this.LabelControl1.TabIndex = 51;
            this.LabelControl1.Text = "Año:";
            // 
            // SearchSimpleButton
            // 
            this.SearchSimpleButton.Location = new System.Drawing.Point(315, 5);
            this.SearchSimpleButton.Name = "SearchSimpleButton";
            this.SearchSimpleButton.Size = new System.Drawing.Size(75, 23);
            this.SearchSimpleButton.TabIndex = 50;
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
            this.AnioSpinEdit.Location = new System.Drawing.Point(38, 6);
            this.AnioSpinEdit.Name = "AnioSpinEdit";
            this.AnioSpinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.AnioSpinEdit.Properties.DisplayFormat.FormatString = "{0:F0}";
            this.AnioSpinEdit.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.AnioSpinEdit.Properties.IsFloatValue = false;
            this.AnioSpinEdit.Properties.Mask.EditMask = "F00";
            this.AnioSpinEdit.Size = new System.Drawing.Size(100, 20);
            this.AnioSpinEdit.TabIndex = 49;
            // 
            // tabControl1
            // 
            this.tabControl1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tabControl1.Controls.Add(this.tabPage1);
            this.tabControl1.Location = new System.Drawing.Point(0, 82);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new System.Drawing.Size(1002, 335);
            this.tabControl1.TabIndex = 48;
            // 
            // tabPage1
            // 
            this.tabPage1.Controls.Add(this.gridControl1);
            this.tabPage1.Location = new System.Drawing.Point(4, 22);
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage1.Size = new System.Drawing.Size(994, 309);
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
            this.gridControl1.Size = new System.Drawing.Size(988, 303);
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
            this.EstatusEmpresagridColumn,
            this.EstatusInternoColumn,
            this.Calendario_PgridColumn});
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
            this.gridView1.RowStyle += new DevExpress.XtraGrid.Views.Grid.RowStyleEventHandler(this.gridView1_RowStyle);
            this.gridView1.CustomRowFilter += new DevExpress.XtraGrid.Views.Base.RowFilterEventHandler(this.gridView1_CustomRowFilter);
            // 
            // IdgMaestragridColumn
            // 
            this.IdgMaestragridColumn.Caption = "Id";
            this.IdgMaestragridColumn.FieldName = "IdgMaestra";
            this.IdgMaestragridColumn.Name = "IdgMaestragridColumn";
            this.IdgMaestragridColumn.OptionsColumn.AllowEdit = false;
            this.IdgMaestragridColumn.Visible = true;
            this.IdgMaestragridColumn.VisibleIndex = 0;
            // 
            // UUIDgridColumn
            // 
            this.UUIDgridColumn.Caption = "UUID";
            this.UUIDgridColumn.FieldName = "UUID";
            this.UUIDgridColumn.Name = "UUIDgridColumn";
            this.UUIDgridColumn.OptionsColumn.AllowEdit = false;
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
            this.OrigengridColumn.OptionsColumn.AllowEdit = false;
            this.OrigengridColumn.Visible = true;
            this.OrigengridColumn.VisibleIndex = 0;
            // 
            // TipoComprobantegridColumn
            // 
            this.TipoComprobantegridColumn.Caption = "TipoComprobante";
            this.TipoComprobantegridColumn.FieldName = "TipoComprobante";
            this.TipoComprobantegridColumn.Name = "TipoComprobantegridColumn";
            this.TipoComprobantegridColumn.OptionsColumn.AllowEdit = false;
            this.TipoComprobantegridColumn.Visible = true;
            this.TipoComprobantegridColumn.VisibleIndex = 0;
            // 
            // SeriegridColumn
            // 
            this.SeriegridColumn.Caption = "Serie";
            this.SeriegridColumn.FieldName = "Serie";
            this.SeriegridColumn.Name = "SeriegridColumn";
            this.SeriegridColumn.OptionsColumn.AllowEdit = false;
            this.SeriegridColumn.Visible = true;
            this.SeriegridColumn.VisibleIndex = 2;
            this.SeriegridColumn.Width = 50;
            // 
            // FoliogridColumn
            // 
            this.FoliogridColumn.Caption = "Folio";
            this.FoliogridColumn.FieldName = "Folio";
            this.FoliogridColumn.Name = "FoliogridColumn";
            this.FoliogridColumn.OptionsColumn.AllowEdit = false;
            this.FoliogridColumn.Visible = true;
            this.FoliogridColumn.VisibleIndex = 3;
            this.FoliogridColumn.Width = 50;
            // 
            // FechaFacturaciongridColumn
            // 
            this.FechaFacturaciongridColumn.Caption = "FechaEmisión";
            this.FechaFacturaciongridColumn.DisplayFormat.FormatString = "yyyy-MM-dd";
            this.FechaFacturaciongridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.FechaFacturaciongridColumn.FieldName = "FechaFacturacion";
            this.FechaFacturaciongridColumn.Name = "FechaFacturaciongridColumn";
            this.FechaFacturaciongridColumn.OptionsColumn.AllowEdit = false;
            this.FechaFacturaciongridColumn.Visible = true;
            this.FechaFacturaciongridColumn.VisibleIndex = 4;
            this.FechaFacturaciongridColumn.Width = 120;
            // 
            // FechaTimbradogridColumn
            // 
            this.FechaTimbradogridColumn.Caption = "FechaTimbrado";
            this.FechaTimbradogridColumn.DisplayFormat.FormatString = "yyyy-MM-dd";
            this.FechaTimbradogridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.FechaTimbradogridColumn.FieldName = "FechaTimbrado";
            this.FechaTimbradogridColumn.Name = "FechaTimbradogridColumn";
            this.FechaTimbradogridColumn.OptionsColumn.AllowEdit = false;
            this.FechaTimbradogridColumn.Visible = true;
            this.FechaTimbradogridColumn.VisibleIndex = 5;
            this.FechaTimbradogridColumn.Width = 120;
            // 
            // RFCgridColumn
            // 
            this.RFCgridColumn.Caption = "RFC";
            this.RFCgridColumn.FieldName = "RFC";
            this.RFCgridColumn.Name = "RFCgridColumn";
            this.RFCgridColumn.OptionsColumn.AllowEdit = false;
            this.RFCgridColumn.Visible = true;
            this.RFCgridColumn.VisibleIndex = 6;
            // 
            // RazonSocialgridColumn
            // 
            this.RazonSocialgridColumn.Caption = "RazonSocial";
            this.RazonSocialgridColumn.FieldName = "RazonSocial";
            this.RazonSocialgridColumn.Name = "RazonSocialgridColumn";
            this.RazonSocialgridColumn.OptionsColumn.AllowEdit = false;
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
            this.TotalgridColumn.OptionsColumn.AllowEdit = false;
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
            this.EstatusSATgridColumn.OptionsColumn.AllowEdit = false;
            this.EstatusSATgridColumn.Visible = true;
            this.EstatusSATgridColumn.VisibleIndex = 9;
            // 
            // EstatusEmpresagridColumn
            // 
            this.EstatusEmpresagridColumn.Caption = "Empresa";
            this.EstatusEmpresagridColumn.FieldName = "EstatusEmpresa";
            this.EstatusEmpresagridColumn.Name = "EstatusEmpresagridColumn";
            this.EstatusEmpresagridColumn.OptionsColumn.AllowEdit = false;
            this.EstatusEmpresagridColumn.Visible = true;
            this.EstatusEmpresagridColumn.VisibleIndex = 10;
            // 
            // EstatusInternoColumn
            // 
            this.EstatusInternoColumn.Caption = "Estatus Interno";
            this.EstatusInternoColumn.FieldName = "EstatusInterno";
            this.EstatusInternoColumn.Name = "EstatusInternoColumn";
            this.EstatusInternoColumn.OptionsColumn.AllowEdit = false;
            this.EstatusInternoColumn.Visible = true;
            this.EstatusInternoColumn.VisibleIndex = 11;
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
            this.Largeimage.Images.SetKeyName(11, "download_32x32.png");
            this.Largeimage.Images.SetKeyName(12, "Report Error.png");
            // 
            // splashScreenManager1
            // 
            this.splashScreenManager1.ClosingDelay = 500;
            // 
            // Calendario_PgridColumn
            // 
            this.Calendario_PgridColumn.Caption = "Calendario Pago";
            this.Calendario_PgridColumn.FieldName = "Calendario_P";
            this.Calendario_PgridColumn.Name = "Calendario_PgridColumn";
            this.Calendario_PgridColumn.Visible = true;
            this.Calendario_PgridColumn.VisibleIndex = 12;
            // 
            // xANR110214
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1002, 579);
            this.Name = "xANR110214";
            this.Text = "Auditar";
            this.Load += new System.EventHandler(this.xANR110214_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            this.ClientPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.NominacheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProveedorescheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientescheckEdit.Properties)).EndInit();
            this.panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ResumenradioGroup.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonthComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AnioSpinEdit.Properties)).EndInit();
            this.tabControl1.ResumeLayout(false);
            this.tabPage1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gridControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Largeimage)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
    }
}
