/*
 * Compares, for one month, the tax-authority (SAT) copy of each voucher with the company database
 * copy, showing both statuses side by side in one grid. A search runs the audit stored procedure
 * on a worker thread and masks RFC and name by permission. It reports each step as a StepCustom
 * code that EventCallBackGral turns into grid, overlay, message and total updates. Origin check
 * boxes and the summary radio group narrow the grid by writing RowFilter text into its DataView.
 * Ribbon actions view or export the checked rows; bEnableEvents keeps these handlers from
 * overlapping.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.Classes;
using LORVAVEX.EVRERA.Controls;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;

namespace AuditaNET.Forms
{
    /// <summary>
    /// (xANR110014)
    /// Realizar Comparaciones entre el SAT y la base de datos de la empresa.
    /// </summary>
    public class xANR110014 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        private CLS_gMaestraBAL m_gMaestraBAL;
        /// <summary>
        /// Created in the Load handler; worker-thread methods fire step events on it and
        /// EventCallBackGral consumes them, so every method that fires steps depends on Load having
        /// run first.
        /// </summary>
        private CLS_BackgroundCallBack CallBack;
        /// <summary>
        /// Loading overlay shown by the WAITGRID step and hidden by NOWAITGRID and FINALLY; it is
        /// created in Load, so those steps also need Load to have completed.
        /// </summary>
        private CTRL_LoadingSplash Splash;
        /// <summary>
        /// Check-box column on gridView1 holding the rows the ribbon actions work on; every action,
        /// each reload and each origin filter clears it, so checks never carry over to changed
        /// data.
        /// </summary>
        private GridCheckBoxRowSelector TempGridCheckMarkSelection;
        private String ListaUUIDs = String.Empty;
        /// <summary>
        /// Read once in Load; TipoFecha decides which date the search filters by and
        /// FormatOutputName shapes the names of downloaded XML files.
        /// </summary>
        private CLS_GeneralConfig_Info GeneralConfigInfo;

        /// <summary>
        /// Report names used for rows whose EstatusSAT is filled; the pair below serves rows that
        /// exist only in the company database. Each pair holds a payroll-receipt report and a
        /// general voucher report, chosen by the voucher's Origen.
        /// </summary>
        private String ReportNamegComprobante = "GetComprobantesSAT";
        private String ReportNamegRecibos = "GetRecibosSAT";

        private String ReportNamegComprobanteGuardata = "GetComprobantes";
        private String ReportNamegRecibosGuardata = "GetRecibos";


        /// <summary>
        /// Restores the grid layout saved under this form's name and hooks FormClosing, which saves
        /// it again; a failed restore is swallowed so the form still opens with the designer
        /// layout.
        /// </summary>
        public xANR110014()
            : base()
        {
            this.InitializeComponent();
            this.FormClosing += XANR110014_FormClosing;

            try
            {
                var devexpressGridControl = new CLS_xtraGridControl();
                devexpressGridControl.RestoreDevexpressLayout(this.Name, null, this.gridView1);
            }
            catch
            {
                // ignora la excepción.
            }
        }

        public int SesionId { get; set; }
        public bool m_IsCancelledVisible { get; set; }

        /// <summary>
        /// Presets the search to the current year and month.
        /// </summary>
        private void loadActualDate()
        {
            AnioSpinEdit.EditValue = DateTime.Now.Year;
            // The month list is zero-based: in March Now.Month is 3, giving index 2, the third
            // item of the list.
            MonthComboBoxEdit.SelectedIndex = DateTime.Now.Month - 1;
            bEnableEvents = true;
            bEnableEvents = false;
        }

        /// <summary>
        /// Runs on a worker thread started by SearchSimpleButton_Click and never touches controls
        /// directly: every visible effect is a step event handled by EventCallBackGral. It fetches
        /// the month's rows, masks columns the user may not see, drops payroll rows when neither
        /// payroll permission is held, loads the grid, clears checks and asks for totals. Any
        /// exception becomes a SHOWMSSG step after hiding the overlay.
        /// </summary>
        private void LoadCFDIs(Int32 anio, Int32 mes, String _origen, String TipoFecha)
        {
            try
            {
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROGRAMMESSAGE", MssgGral = "Obteniendo los datos de comprobantes..." });
                // Clearing the grid first means that, if the payroll filter below leaves no rows,
                // the grid stays empty instead of still showing the previous result.
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LOADGRID", TableValue = null });
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "WAITGRID", StrValue = "Obteniendo los datos de comprobantes..." });

                Hashtable parameters = new Hashtable();
                parameters.Add("@ANIO", anio);
                parameters.Add("@MES", mes);
                // Only the exact text "Fecha de Timbrado" sends 1; any other TipoFecha value, null
                // included, sends 0.
                parameters.Add("@PORFECHATIMBRADO", TipoFecha == "Fecha de Timbrado" ? 1 : 0);
                // _origen is the comma-separated quoted list built in LoadUserPermissions, for
                // example 'Clientes','Proveedores'.
                parameters.Add("@ORIGEN", _origen);

                DataTable dtComprobantes = SqlHelper.GetTableFromStoredProcedure("usp_RPT_AUDITANET_AUDITORIA", parameters, CONFIG.SystemConnectionString, 900);

                CLS_PermissionBAL clsPermissionBAL = new CLS_PermissionBAL();
                // Permissions are read again on every search, so a change in them takes effect on
                // the next search without reopening the form.
                CLS_PERMISOS userPermissions = clsPermissionBAL.GetUserPermissionsOverAuditaNet();

                if (userPermissions != null)
                {
                    // Masking runs when the user lacks at least one of permissions 0, 1 or 2.
                    // Index 0 governs Clientes, 1 Proveedores and 2 Recibos de Nómina.
                    if (!userPermissions[0] || !userPermissions[1] || !userPermissions[2])
                    {
                        // Masking rewrites the fetched DataTable in place before it reaches the
                        // grid; the view, report, XML and PDF actions later recognise a masked row
                        // by its RFC of five asterisks and refuse it.
                        foreach (DataRow row in dtComprobantes.Rows)
                        {
                            String origen = row["Origen"].ToString();

                            if (!userPermissions[0] && origen == "Clientes")
                            {
                                row["RFC"] = "*****";
                                row["RazonSocial"] = "*****";
                            }

                            if (!userPermissions[1] && origen == "Proveedores")
                            {
                                row["RFC"] = "*****";
                                row["RazonSocial"] = "*****";
                            }

                            if (!userPermissions[2] && origen == "Recibos de Nómina")
                            {
                                row["RFC"] = "*****";
                                row["RazonSocial"] = "*****";
                            }
                        }
                    }
                }

                // Payroll rows are removed when no permissions came back or when both index 5 and
                // index 2 are denied. Example: a user with index 2 denied but index 5 granted
                // keeps the payroll rows, already masked by the loop above.
                if (userPermissions == null || (!userPermissions[5] && !userPermissions[2]))
                {
                    DataRow[] nominaFilters = dtComprobantes.Select("Origen<>'Recibos de Nómina'");

                    // CopyToDataTable throws on an empty row set, so when every row was payroll no
                    // LOADGRID fires and the grid keeps the null set loaded at the start.
                    if (nominaFilters.Length > 0)
                    {
                        this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LOADGRID", TableValue = nominaFilters.CopyToDataTable() });
                    }
                }
                else
                {
                    this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LOADGRID", TableValue = dtComprobantes });
                }

                // Hides the overlay and re-enables events before the selection is cleared and the
                // totals are read.
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "NOWAITGRID" });

                // Elminar todos los registros seleccionados para comparar
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CLEARSELECTION" });

                // Totals refresh only when at least one of indices 0, 1, 2 or 5 is granted;
                // otherwise the summary labels keep whatever numbers they showed before.
                if (userPermissions != null && (userPermissions[0] || userPermissions[1] || userPermissions[2] || userPermissions[5]))
                {
                    this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "GETTOTALS" });
                }
            }
            catch (Exception ex)
            {
                // On failure the overlay is hidden first so the message box can be answered; the
                // grid stays cleared.
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "NOWAITGRID" });
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWMSSG", MssgGral = ex.Message });
            }
            finally
            {
                // Empties the status text whether the load succeeded or failed.
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROGRAMMESSAGE", MssgGral = String.Empty });
            }
        }

        /// <summary>
        /// Rebuilds a grid layout from a layout string by wrapping its UTF-8 bytes in a memory
        /// stream and handing that to RestoreLayoutFromStream.
        /// </summary>
        private void restoreFromStream(String resource, DevExpress.XtraGrid.Views.Grid.GridView view)
        {
            var sr = new MemoryStream(Encoding.UTF8.GetBytes(resource));
            sr.Seek(0, SeekOrigin.Begin);
            view.RestoreLayoutFromStream(sr);
        }

        /// <summary>
        /// Fills the five summary labels by counting UUIDs per comparison category over the loaded
        /// table, restricted to the origins whose check boxes are ticked. It does nothing when the
        /// grid has no table or no rows, so the labels then keep their old values.
        /// </summary>
        private void GetTotals()
        {
            // Reads the whole loaded table rather than the filtered view, so the counts ignore the
            // radio-group filter and follow only the origin check boxes.
            DataTable dt = (DataTable)gridControl1.DataSource;

            if (dt != null && dt.Rows.Count > 0)
            {
                DataTable dtComprobantes = GetComprobantesFiltrados(dt);

                // Each Compute counts the rows of one category; the null and DBNull checks leave a
                // label unchanged instead of failing the conversion.
                Object correctos = dtComprobantes.Compute("count(uuid)", "EstatusSAT = EstatusEmpresa");
                if (correctos != null && correctos != DBNull.Value)
                {
                    this.CorrectoslabelControl.Text = String.Format("{0:N0}", Convert.ToInt32(correctos));
                }

                // Present on the SAT side but absent from the company, the rows the "Solo los
                // tiene el SAT" option shows.
                object solo_sat = dtComprobantes.Compute("Count(uuid)", "EstatusSAT is not null and EstatusEmpresa is null");
                if (solo_sat != null && solo_sat != DBNull.Value)
                {
                    this.SoloSATlabelControl.Text = String.Format("{0:N0}", Convert.ToInt32(solo_sat));
                }

                Object solo_empresa = dtComprobantes.Compute("Count(uuid)", "EstatusSAT is null and EstatusEmpresa is not null");
                if (solo_empresa != null && solo_empresa != DBNull.Value)
                {
                    this.SoloEmpresalabelControl.Text = String.Format("{0:N0}", Convert.ToInt32(solo_empresa));
                }

                // Both statuses present and unequal; rows missing either side are counted under
                // the two Solo labels instead.
                Object diferentes = dtComprobantes.Compute("Count(uuid)", "EstatusSAT is not null and EstatusEmpresa is not null and EstatusSAT <> EstatusEmpresa");
                if (diferentes != null && diferentes != DBNull.Value)
                {
                    this.DiferenteslabelControl.Text = String.Format("{0:N0}", Convert.ToInt32(diferentes));
                }

                Object TotalComprobantes = dtComprobantes.Compute("Count(uuid)", "");
                if (TotalComprobantes != null && TotalComprobantes != DBNull.Value)
                {
                    this.TodoslabelControl.Text = String.Format("{0:N0}", Convert.ToInt32(TotalComprobantes));
                }

                // The copy exists only for counting and is disposed here; the grid still owns the
                // original table.
                dtComprobantes.Dispose();
            }
        }

        /// <summary>
        /// Applies the user's permissions to the origin check boxes and builds the origin list sent
        /// to the stored procedure. It runs once from Load while bEnableEvents is false, so
        /// unticking boxes here does not start OrigencheckEdit_CheckedChanged. Null permissions
        /// leave all boxes ticked and the list empty.
        /// </summary>
        private void LoadUserPermissions()
        {
            try
            {
                CLS_PermissionBAL clsPermissionBAL = new CLS_PermissionBAL();
                CLS_PERMISOS userPermissions = clsPermissionBAL.GetUserPermissionsOverAuditaNet();

                if (userPermissions != null)
                {
                    if (!userPermissions[0])
                    {
                        this.ClientescheckEdit.Checked = false;
                        this.ClientescheckEdit.Enabled = false;
                    }

                    if (!userPermissions[1])
                    {
                        this.ProveedorescheckEdit.Checked = false;
                        this.ProveedorescheckEdit.Enabled = false;
                    }

                    if (!userPermissions[5])
                    {
                        this.NominacheckEdit.Checked = false;
                        this.NominacheckEdit.Enabled = false;
                    }

                    // A comma goes before every entry but the first. With indices 0 and 5 granted
                    // the text becomes 'Clientes','Recibos de Nómina'. The text is appended to, so
                    // a second call would repeat the entries.
                    if (userPermissions[0])
                    {
                        this.OrigenLabelControl.Text += this.OrigenLabelControl.Text != String.Empty ? ",'Clientes'" : "'Clientes'";
                    }

                    if (userPermissions[1])
                    {
                        this.OrigenLabelControl.Text += this.OrigenLabelControl.Text != String.Empty ? ",'Proveedores'" : "'Proveedores'";
                    }

                    if (userPermissions[5])
                    {
                        this.OrigenLabelControl.Text += this.OrigenLabelControl.Text != String.Empty ? ",'Recibos de Nómina'" : "'Recibos de Nómina'";
                    }
                }
            }
            catch (Exception ex)
            {
                // The error is shown and Load carries on; boxes not yet reached keep their
                // designer state, which is ticked.
                MessageBox.Show(String.Format("LoadUserPermissions: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Fills the summary labels from only the rows named in UUIDProce, applying the same five
        /// categories as GetTotals with an extra UUID condition. UUIDProce is placed verbatim
        /// inside an IN clause, so it must be a comma-separated list of quoted values such as
        /// 'A','B'.
        /// </summary>
        private void GetTotalesSeleccionados(String UUIDProce)
        {
            try
            {
                // The category counts are taken only when at least one row is checked.
                if (TempGridCheckMarkSelection.SelectedCount > 0)
                {
                    DataTable dtTotalesGrid = (DataTable)gridControl1.DataSource;

                    //Se ocupa el total de validados
                    Object correctos = dtTotalesGrid.Compute("count(uuid)", String.Format("EstatusSAT = EstatusEmpresa and UUID in ({0})", UUIDProce));
                    if (correctos != null && correctos != DBNull.Value)
                    {
                        this.CorrectoslabelControl.Text = String.Format("{0:N0}", Convert.ToInt32(correctos));
                    }
                    Object solo_sat = dtTotalesGrid.Compute("Count(uuid)", String.Format("EstatusSAT is not null and EstatusEmpresa is null and UUID in ({0})", UUIDProce));
                    if (solo_sat != null && solo_sat != DBNull.Value)
                    {
                        this.SoloSATlabelControl.Text = String.Format("{0:N0}", Convert.ToInt32(solo_sat));
                    }
                    Object solo_empresa = dtTotalesGrid.Compute("Count(uuid)", String.Format("EstatusSAT is null and EstatusEmpresa is not null and UUID in ({0})", UUIDProce));
                    if (solo_empresa != null && solo_empresa != DBNull.Value)
                    {
                        this.SoloEmpresalabelControl.Text = String.Format("{0:N0}", Convert.ToInt32(solo_empresa));
                    }
                    Object diferentes = dtTotalesGrid.Compute("Count(uuid)", String.Format("EstatusSAT is not null and EstatusEmpresa is not null and EstatusSAT <> EstatusEmpresa and UUID in ({0})", UUIDProce));
                    if (diferentes != null && diferentes != DBNull.Value)
                    {
                        this.DiferenteslabelControl.Text = String.Format("{0:N0}", Convert.ToInt32(diferentes));
                    }
                    Object TotalComprobantes = dtTotalesGrid.Compute("Count(uuid)", String.Format("UUID in ({0})", UUIDProce));
                    if (TotalComprobantes != null && TotalComprobantes != DBNull.Value)
                    {
                        this.TodoslabelControl.Text = String.Format("{0:N0}", Convert.ToInt32(TotalComprobantes));
                    }
                }
                else
                {
                    this.ResumenradioGroup.SelectedIndex = 4;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Returns a new table with the input's schema holding only rows whose Origen matches a
        /// ticked box. Rows are appended origin by origin: with Clientes and Nómina ticked the
        /// result holds all Clientes rows followed by all payroll rows. With no box ticked it is
        /// empty. The caller owns the result and must dispose it.
        /// </summary>
        private DataTable GetComprobantesFiltrados(DataTable dtComprobantes)
        {
            // Clone copies the columns and constraints but no rows.
            DataTable dtFiltrada = dtComprobantes.Clone();

            if (ClientescheckEdit.Checked)
            {
                DataRow[] ClientesRow = dtComprobantes.Select("Origen = 'Clientes'");
                // CopyToDataTable throws on an empty array, hence the length check before each
                // append.
                if (ClientesRow != null && ClientesRow.Length > 0)
                {
                    ClientesRow.CopyToDataTable(dtFiltrada, LoadOption.PreserveChanges);
                }
            }

            if (ProveedorescheckEdit.Checked)
            {
                DataRow[] ProveedoresRow = dtComprobantes.Select("Origen = 'Proveedores'");
                if (ProveedoresRow != null && ProveedoresRow.Length > 0)
                {
                    ProveedoresRow.CopyToDataTable(dtFiltrada, LoadOption.PreserveChanges);
                }
            }

            if (NominacheckEdit.Checked)
            {
                DataRow[] ClientesRow = dtComprobantes.Select("Origen = 'Recibos de Nómina'");
                if (ClientesRow != null && ClientesRow.Length > 0)
                {
                    ClientesRow.CopyToDataTable(dtFiltrada, LoadOption.PreserveChanges);
                }
            }

            return dtFiltrada;
        }

        /// <summary>
        /// View the SETFILTER step writes to; ResumenradioGroup_SelectedIndexChanged points it at
        /// the grid's current view on the UI thread before the worker starts.
        /// </summary>
        DataView dtRadioOption = new DataView();

        private void getResumenRadioGroup(DataView dgvSource, Int32 RadioButtonOption)
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROGRAMMESSAGE", StrValue = "Guardando los datos modificados..." });

                // A missing or empty view skips filtering, yet FINALLY still fires and turns back
                // on the events the caller turned off.
                if (dgvSource != null && dgvSource.Table.Rows.Count > 0)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "WAITGRID", StrValue = "Filtrando los datos..." });

                    switch (RadioButtonOption)
                    {
                        case 0:
                            // Example: with Clientes and Proveedores ticked this yields "Origen =
                            // 'Clientes' and EstatusSAT = EstatusEmpresa Or Origen = 'Proveedores'
                            // and EstatusSAT = EstatusEmpresa"; AND binds tighter than OR, so each
                            // origin is paired with the condition.
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SETFILTER", StrValue = String.IsNullOrEmpty(filtroSeleccionado) ? "EstatusSAT = EstatusEmpresa" : String.Format(filtroResumenRadioGroup, "EstatusSAT = EstatusEmpresa") });
                            break;
                        case 1:
                            // Option 1 keeps rows the company lacks, which are the ones only the
                            // SAT has; option 2 below is the reverse.
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SETFILTER", StrValue = String.IsNullOrEmpty(filtroSeleccionado) ? "EstatusEmpresa is null" : String.Format(filtroResumenRadioGroup, "EstatusEmpresa is null") });
                            break;
                        case 2:
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SETFILTER", StrValue = String.IsNullOrEmpty(filtroSeleccionado) ? "EstatusSAT is null" : String.Format(filtroResumenRadioGroup, "EstatusSAT is null") });
                            break;
                        case 3:
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SETFILTER", StrValue = String.IsNullOrEmpty(filtroSeleccionado) ? "EstatusEmpresa is not null and EstatusSAT is not null and EstatusEmpresa <> EstatusSAT" : String.Format(filtroResumenRadioGroup, "EstatusEmpresa is not null and EstatusSAT is not null and EstatusEmpresa <> EstatusSAT") });
                            break;
                        case 4:
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SETFILTER", StrValue = String.IsNullOrEmpty(filtroSeleccionado) ? "" : filtroSeleccionado });
                            break;
                        default:
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SETFILTER", StrValue = String.IsNullOrEmpty(filtroSeleccionado) ? "" : filtroSeleccionado });
                            break;
                    }

                    // Filtering may hide checked rows, so the checks are cleared before the totals
                    // are recomputed.
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CLEARSELECTION" });
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "GETTOTALS" });
                }
            }
            catch (Exception ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", StrValue = ex.Message + Environment.NewLine + ex.StackTrace });
            }
            finally
            {
                // The only step that turns bEnableEvents back on after the radio-group handler
                // disabled it; it fires on success and failure alike.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINALLY" });
            }
        }

        #region Event Handlers

        /// <summary>
        /// Sets up the splash, configuration, default period, check selector, permissions and
        /// callback in that order, all while bEnableEvents is false. Control changes made during
        /// setup, such as the permission-driven unticking, therefore do not start their handlers.
        /// Any failure is shown, and events are re-enabled in every case.
        /// </summary>
        private void xANR110012_Load(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    this.Splash = new LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.LOADING, DevExpress.Utils.HorzAlignment.Default);

                    this.FormNameBarStaticItem.Caption = this.Name;
                    this.SetProgramMessage("Cargando información");

                    var clsGeneralConfigBAL = new CLS_GeneralConfig_BAL();
                    // Configuration must be loaded before searches and downloads, which read
                    // TipoFecha and FormatOutputName from it.
                    this.GeneralConfigInfo = clsGeneralConfigBAL.GetGeneralConfigInfo();

                    loadActualDate();

                    // The selector has to exist before any action or step reads or clears it.
                    TempGridCheckMarkSelection = new GridCheckBoxRowSelector(gridView1);
                    LoadUserPermissions();

                    // The callback is wired last; nothing earlier in Load fires steps, and
                    // searches can only start once Load has finished.
                    this.CallBack = new CLS_BackgroundCallBack();
                    this.CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(this.EventCallBackGral);
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;

                    this.SetProgramMessage("");
                }
            }
        }

        /// <summary>
        /// Validates the period, resets the summary choice and starts LoadCFDIs on a worker thread
        /// through the callback. Validation errors are thrown on purpose so the catch shows them
        /// like any other failure. It is ignored while another operation holds bEnableEvents false.
        /// </summary>
        private void SearchSimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                try
                {
                    // Years below 2011 are refused with a message.
                    if (Convert.ToInt32(AnioSpinEdit.EditValue) < 2011)
                    {
                        throw new Exception("Debe establecer un año superior al 2010");
                    }
                    else if (string.IsNullOrEmpty(MonthComboBoxEdit.SelectedItem.ToString()))
                    {
                        throw new Exception("Debe establecer un mes");
                    }

                    this.ResumenradioGroup.SelectedIndex = 4;

                    Int32 anio = Convert.ToInt32(AnioSpinEdit.EditValue);
                    // Month number is index plus one: Enero at index 0 becomes 1, Diciembre at 11
                    // becomes 12.
                    Int32 mes = MonthComboBoxEdit.SelectedIndex + 1;
                    String origen = OrigenLabelControl.Text;
                    String TipoFecha = GeneralConfigInfo.TipoFecha;
                    // The values are read here on the UI thread and captured by the lambda, so the
                    // worker never reads the controls.
                    CallBack.RunMethod(new Thread(() => this.LoadCFDIs(anio, mes, origen, TipoFecha)));
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
        }

        /// <summary>
        /// Single consumer of every step the worker methods fire, switching on StepCustom;
        /// responses without a payload and unknown codes are ignored. WAITGRID/NOWAITGRID and
        /// FINALLY bracket background work by toggling bEnableEvents and the overlay.
        /// </summary>
        private void EventCallBackGral(Object sender, CLS_BackgroundResponse e)
        {
            if (e.Response != null)
            {
                switch (e.Response.StepCustom)
                {
                    case "LOADGRID":
                        // Null clears the grid; a DataTable replaces the data, and the grid's
                        // DataView over it is what the origin and radio filters later change.
                        this.gridControl1.DataSource = e.Response.TableValue;
                        break;
                    case "WAITGRID":
                        // Blocks every guarded handler while a load or filter is running.
                        this.bEnableEvents = false;
                        this.Splash.Show("Espere un momento", e.Response.StrValue);
                        break;
                    case "NOWAITGRID":
                        this.bEnableEvents = true;
                        this.Splash.Hide();
                        break;
                    case "CLEARSELECTION":
                        // Elminar todos los registros seleccionados para comparar
                        this.TempGridCheckMarkSelection.ClearSelection();
                        break;
                    case "PROGRAMMESSAGE":
                        this.SetProgramMessage(e.Response.MssgGral);
                        break;
                    case "SHOWMSSG":
                        this.SetProgramMessage(e.Response.MssgGral);
                        MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                    // Obtiene los totales para mostrar información en el resumen.
                    case "GETTOTALS":
                        GetTotals();
                        break;
                    case "GETDATAVIEW":
                        // Replaces the view that later SETFILTER steps write to.
                        dtRadioOption = (DataView)e.Response.Obj;
                        break;
                    case "SETFILTER":
                        // Writes to whatever view dtRadioOption points at, which the radio handler
                        // set to the grid's current view before starting the worker.
                        dtRadioOption.RowFilter = e.Response.StrValue;
                        break;
                    case "ERROR":
                        MessageBox.Show(e.Response.StrValue, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                    case "FINALLY":
                        bEnableEvents = true;
                        this.Splash.Hide();
                        this.Cursor = Cursors.Default;
                        this.SetProgramMessage("");
                        break;
                }
            }
        }

        /// <summary>
        /// Toggles the grid's find panel.
        /// </summary>
        private void SearchbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (gridView1.IsFindPanelVisible)
            {
                gridView1.HideFindPanel();
            }
            else
            {
                gridView1.ShowFindPanel();
            }
        }

        private void PrintPreviewbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            this.gridView1.ShowPrintPreview();
        }

        private void ExcelbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(this.gridControl1);
        }

        /// <summary>
        /// Opens a printed format for the checked rows. A first pass refuses masked rows and mixed
        /// origins; then the first checked row decides the data store and report, every checked ID
        /// becomes the report parameter, and a temporary QR record is added around the preview. The
        /// finally clears checks, events and cursor, even after an early return.
        /// </summary>
        private void RPTbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;

                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        String origenDocumento = null;

                        // This pass only validates: a masked row, or an Origen differing from the
                        // first one ignoring case, stops with a warning before any report work
                        // starts.
                        for (int x = 0; x < TempGridCheckMarkSelection.SelectedCount; x++)
                        {

                            DataRowView drv = (DataRowView)this.TempGridCheckMarkSelection.GetSelectedRow(x);

                            if (drv["RFC"].ToString() == "*****")
                            {
                                MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                return;
                            }

                            if (String.IsNullOrEmpty(origenDocumento))
                            {
                                origenDocumento = drv["Origen"].ToString();
                            }
                            else if (String.Compare(origenDocumento, drv["Origen"].ToString(), true) != 0)
                            {
                                MessageBox.Show("Unicamente debe seleccionar comprobantes del mismo origen.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                return;
                            }
                        }

                        var reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();
                        CLS_gMaestraInfo gMaestra = null;
                        // Only the first checked row picks the store and report; the first pass
                        // already ensured all checked rows share its origin.
                        DataRowView drRow = (DataRowView)this.TempGridCheckMarkSelection.GetSelectedRow(0);
                        LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo reportEntity;

                        // A filled EstatusSAT means the row exists on the SAT side, so it is read
                        // from the SAT store and uses the SAT report pair; otherwise the company
                        // store and its pair.
                        if (!String.IsNullOrEmpty(drRow["EstatusSAT"].ToString()))
                        {
                            var gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                            gMaestra = gMaestraSAT_BAL.GetEntityObjects(Convert.ToInt32(drRow["IdgMaestra"]));

                            if (String.Equals(gMaestra.Origen.Trim(), "Recibos de Nómina".Trim()))
                            {
                                reportEntity = reportBAL.GetReport(ReportNamegRecibos);
                            }
                            else
                            {
                                reportEntity = reportBAL.GetReport(ReportNamegComprobante);
                            }
                        }
                        else
                        {
                            var gMaestraBAL = new CLS_gMaestraBAL();
                            gMaestra = gMaestraBAL.GetEntityObjects(Convert.ToInt32(drRow["IdgMaestra"]));
                            if (String.Equals(gMaestra.Origen.Trim(), "Recibos de Nómina".Trim()))
                            {
                                reportEntity = reportBAL.GetReport(ReportNamegRecibosGuardata);
                            }
                            else
                            {
                                reportEntity = reportBAL.GetReport(ReportNamegComprobanteGuardata);
                            }
                        }

                        if (reportEntity == null)
                        {
                            // No report found under the chosen name stops here with a message,
                            // before any QR record is created.
                            throw new Exception("No se ha encontrado el reporte.");
                        }

                        ArrayList parameters = new ArrayList();
                        String gMaestraIds = String.Empty;
                        for (int x = 0; x < TempGridCheckMarkSelection.SelectedCount; x++)
                        {
                            DataRowView drv = (DataRowView)this.TempGridCheckMarkSelection.GetSelectedRow(x);
                            // Joins every checked IdgMaestra with commas: rows 12, 15 and 20 give
                            // "12,15,20", passed as the report's single parameter.
                            gMaestraIds = String.IsNullOrEmpty(gMaestraIds) ? drv["IdgMaestra"].ToString() : String.Format("{0},{1}", gMaestraIds, drv["IdgMaestra"].ToString());
                        }
                        parameters.Add(gMaestraIds);

                        var _qRCodeBAL = new CLS_QRCodeBAL();
                        var comprobanteChild = new CLS_gComprobanteInfo();

                        // A QR record keyed by 99 and the first row's ID is inserted only when its
                        // voucher child is found; rows after the first get none.
                        comprobanteChild = ((CLS_gComprobanteBAL)(new CLS_gComproanteSAT_BAL())).GetEntityObject(gMaestra.ID);

                        if (comprobanteChild != null)
                        {
                            _qRCodeBAL.BuildAndInsertQRCode(99, gMaestra.ID, gMaestra.Total, gMaestra.TipoDeCambio, gMaestra.VersionCFDI, comprobanteChild.SelloCFD, gMaestra.RFCEmisor, gMaestra.RFCReceptor, gMaestra.uuid, 2);
                        }

                        var report = new LORVAVEX.MINETRA.WinForms.eBOOK.CLS_Report();
                        report.connectionString = CONFIG.SystemConnectionString;
                        try
                        {
                            report.PerformReport(reportEntity.Id, parameters, 0);
                        }
                        finally
                        {
                            // The finally removes the QR record even when the report throws.
                            _qRCodeBAL.DeleteQRCode(99, gMaestra.ID);
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    TempGridCheckMarkSelection.ClearSelection();
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Opens the XML of the first checked row in a viewer dialog, reading it from the SAT store
        /// when EstatusSAT is filled and from the company store otherwise. A masked row is refused
        /// with a message. Checks are cleared afterwards in every case.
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
                        CLS_gMaestraInfo gMaestra = null;
                        DataRowView drRow = (DataRowView)this.TempGridCheckMarkSelection.GetSelectedRow(0);

                        if (drRow["RFC"].ToString() != "*****")
                        {

                            if (!String.IsNullOrEmpty(drRow["EstatusSAT"].ToString()))
                            {
                                var gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                                gMaestra = gMaestraSAT_BAL.GetEntityObjects(Convert.ToInt32(drRow["IdgMaestra"]));

                                // The stored XML is replaced by GetGenericXML when it is blank,
                                // and always when uuid is longer than the 36 characters of a
                                // hyphenated UUID.
                                gMaestra.XML = string.IsNullOrWhiteSpace(gMaestra.XML) ? gMaestraSAT_BAL.GetGenericXML(gMaestra.uuid) : gMaestra.XML;
                                if (gMaestra.uuid.Length > 36)
                                {
                                    gMaestra.XML = gMaestraSAT_BAL.GetGenericXML(gMaestra.uuid);
                                }
                            }
                            else
                            {
                                var gMaestraBAL = new CLS_gMaestraBAL();
                                gMaestra = gMaestraBAL.GetEntityObjects(Convert.ToInt32(drRow["IdgMaestra"]));

                                gMaestra.XML = string.IsNullOrWhiteSpace(gMaestra.XML) ? gMaestraBAL.GetGenericXML(gMaestra.uuid) : gMaestra.XML;
                                if (gMaestra.uuid.Length > 36)
                                {
                                    gMaestra.XML = gMaestraBAL.GetGenericXML(gMaestra.uuid);
                                }
                            }

                            if (gMaestra != null)
                            {
                                // The using disposes the viewer once its modal dialog closes.
                                using (xANV100010 xmlViewer = new xANV100010())
                                {
                                    xmlViewer.gMaestraInfo = gMaestra;
                                    xmlViewer.ShowDialog();
                                }
                            }
                        }
                        else
                        {
                            MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    TempGridCheckMarkSelection.ClearSelection();
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        private void gridView1_RowCellStyle(object sender, RowCellStyleEventArgs e)
        {

        }

        /// <summary>
        /// Colours each data row by how its two statuses compare, matching the legend panels beside
        /// the summary labels. Any failure while reading cell values leaves the row with its
        /// default look.
        /// </summary>
        private void gridView1_RowStyle(object sender, RowStyleEventArgs e)
        {
            try
            {
                // Negative handles are group rows, which are left unstyled.
                if (e.RowHandle >= 0)
                {
                    // A DBNull cell turns into an empty string, so a null status counts as
                    // missing. Missing SAT status (company only) is sky blue, missing company
                    // status (SAT only) spring green.
                    if (String.IsNullOrEmpty(gridView1.GetRowCellValue(e.RowHandle, this.EstatusSATgridColumn).ToString().Trim()))
                    {
                        e.Appearance.BackColor = Color.LightSkyBlue;
                    }
                    else if (String.IsNullOrEmpty(gridView1.GetRowCellValue(e.RowHandle, this.EstatusEmpresagridColumn).ToString().Trim()))
                    {
                        e.Appearance.BackColor = Color.SpringGreen;
                    }
                    else if (String.Compare(gridView1.GetRowCellValue(e.RowHandle, this.EstatusEmpresagridColumn).ToString(), gridView1.GetRowCellValue(e.RowHandle, this.EstatusSATgridColumn).ToString(), true) != 0)
                    {
                        e.Appearance.BackColor = Color.Silver;
                    }
                }
            }
            catch (Exception)
            {

            }
        }

        /// <summary>
        /// Writes the XML of each checked row into a folder the user picks, logging each download.
        /// Store choice and XML reload follow the same rules as VewXmlbarButtonItem_ItemClick.
        /// Checks, events and cursor are restored in the finally whatever happens.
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
                        var folderBrowserDialog = new FolderBrowserDialog();
                        folderBrowserDialog.ShowDialog();

                        // An empty path means no folder was chosen; nothing is written, but the
                        // "Archivos descargados." message still appears.
                        if (!String.IsNullOrEmpty(folderBrowserDialog.SelectedPath))
                        {
                            for (int x = 0; x < TempGridCheckMarkSelection.SelectedCount; x++)
                            {
                                CLS_gMaestraInfo gMaestra = null;
                                DataRowView drRow = (DataRowView)this.TempGridCheckMarkSelection.GetSelectedRow(x);

                                // A masked row stops the whole loop; files already written for
                                // earlier rows remain.
                                if (drRow["RFC"].ToString() == "*****")
                                {
                                    MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                    return;
                                }

                                String outputFileName = String.Empty;

                                if (!String.IsNullOrEmpty(drRow["EstatusSAT"].ToString()))
                                {
                                    var gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                                    gMaestra = gMaestraSAT_BAL.GetEntityObjects(Convert.ToInt32(drRow["IdgMaestra"]));

                                    gMaestra.XML = string.IsNullOrWhiteSpace(gMaestra.XML) ? gMaestraSAT_BAL.GetGenericXML(gMaestra.uuid) : gMaestra.XML;
                                    if (gMaestra.uuid.Length > 36)
                                    {
                                        gMaestra.XML = gMaestraSAT_BAL.GetGenericXML(gMaestra.uuid);
                                    }

                                    // The file name comes from the configured output format
                                    // applied to the voucher.
                                    outputFileName = gMaestraSAT_BAL.GetMaestraOutputFileName(gMaestra, GeneralConfigInfo.FormatOutputName);
                                }
                                else
                                {
                                    var gMaestraBAL = new CLS_gMaestraBAL();
                                    gMaestra = gMaestraBAL.GetEntityObjects(Convert.ToInt32(drRow["IdgMaestra"]));

                                    gMaestra.XML = string.IsNullOrWhiteSpace(gMaestra.XML) ? gMaestraBAL.GetGenericXML(gMaestra.uuid) : gMaestra.XML;
                                    if (gMaestra.uuid.Length > 36)
                                    {
                                        gMaestra.XML = gMaestraBAL.GetGenericXML(gMaestra.uuid);
                                    }

                                    outputFileName = gMaestraBAL.GetMaestraOutputFileName(gMaestra, GeneralConfigInfo.FormatOutputName);
                                }

                                if (gMaestra != null)
                                {
                                    if (gMaestra.XML != null || !String.IsNullOrWhiteSpace(gMaestra.XML))
                                    {
                                        string xmlstring = gMaestra.XML.Trim();
                                        // Whitespace between tags is removed: ">\n    <" becomes
                                        // "><", leaving text inside elements untouched.
                                        xmlstring = Regex.Replace(xmlstring, @">\s+<", "><");

                                        // An existing file with the same name is overwritten.
                                        StreamWriter sw = new StreamWriter(Path.Combine(folderBrowserDialog.SelectedPath, String.Format("{0}.xml", outputFileName)));
                                        sw.Write(xmlstring);
                                        sw.Close();

                                        // Logs the download under Serie-Folio, for example serie A
                                        // and folio 15 give "A-15.xml", whatever name the file
                                        // actually received.
                                        CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", String.Format("{0}-{1}.xml", gMaestra.Serie, gMaestra.Folio), "", 0, "Descarga OK", gMaestra.Origen, "");
                                    }
                                    else
                                    {
                                        CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", String.Format("{0}-{1}.xml", gMaestra.Serie, gMaestra.Folio), "", 0, "No contiene Xml", gMaestra.Origen, "");
                                    }
                                }
                            }
                        }

                        MessageBox.Show("Archivos descargados.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    TempGridCheckMarkSelection.ClearSelection();
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Applies the chosen summary category on a worker thread through getResumenRadioGroup.
        /// bEnableEvents stays false until that worker's FINALLY step; only this catch restores it
        /// when the thread cannot be started.
        /// </summary>
        private void ResumenradioGroup_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    this.Cursor = Cursors.WaitCursor;

                    // Captured on the UI thread and handed to the worker, which only sends filter
                    // text back through SETFILTER.
                    dtRadioOption = (DataView)gridView1.DataSource;

                    Int32 RadioButtonOption = ResumenradioGroup.SelectedIndex;

                    // Lets the wait cursor paint before the worker starts.
                    Application.DoEvents();

                    CallBack.RunMethod(new Thread(() => this.getResumenRadioGroup(dtRadioOption, RadioButtonOption)));
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    this.SetProgramMessage("");
                }
            }
        }

        private void TempGridCheckMarkSelection_CheckValueChanged(object sender, Int32 rowHandle)
        {
        }

        /// <summary>
        /// Current origin-only RowFilter; empty until a check box changes, which tells
        /// getResumenRadioGroup to filter by category alone.
        /// </summary>
        String filtroSeleccionado = String.Empty;
        /// <summary>
        /// Filter template repeating {0} once per ticked origin, so one String.Format adds the
        /// category condition to every origin clause.
        /// </summary>
        String filtroResumenRadioGroup = String.Empty;
        private void OrigencheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;

                    if (gridView1.DataSource != null)
                    {
                        DataView dgvSource = null;

                        dgvSource = (DataView)gridView1.DataSource;

                        if (dgvSource != null && dgvSource.Table.Rows.Count > 0)
                        {
                            String filtro = String.Empty;

                            filtroResumenRadioGroup = String.Empty;

                            // With only Proveedores and Nómina ticked the result is "Origen =
                            // 'Proveedores' Or Origen = 'Recibos de Nómina'"; " Or " is added only
                            // when something precedes.
                            filtro = this.ClientescheckEdit.Checked ? "Origen = 'Clientes'" : "";
                            filtro = filtro + (this.ProveedorescheckEdit.Checked ? String.IsNullOrEmpty(filtro) ? "Origen = 'Proveedores'" : " Or Origen = 'Proveedores'" : "");
                            filtro = filtro + (this.NominacheckEdit.Checked ? String.IsNullOrEmpty(filtro) ? "Origen = 'Recibos de Nómina'" : " Or Origen = 'Recibos de Nómina'" : "");

                            // With no box ticked the filter becomes Origen = '' and hides every
                            // row that has an origin.
                            filtro = filtro + (String.IsNullOrEmpty(filtro) ? "Origen = ''" : "");



                            // Example with Clientes and Proveedores ticked: "Origen = 'Clientes'
                            // and {0} Or Origen = 'Proveedores' and {0}".
                            this.filtroResumenRadioGroup = this.ClientescheckEdit.Checked ? "Origen = 'Clientes' and {0}" : "";
                            this.filtroResumenRadioGroup = this.filtroResumenRadioGroup + (this.ProveedorescheckEdit.Checked ? String.IsNullOrEmpty(this.filtroResumenRadioGroup) ? "Origen = 'Proveedores' and {0}" : " Or Origen = 'Proveedores' and {0}" : "");
                            this.filtroResumenRadioGroup = this.filtroResumenRadioGroup + (this.NominacheckEdit.Checked ? String.IsNullOrEmpty(this.filtroResumenRadioGroup) ? "Origen = 'Recibos de Nómina' and {0}" : " Or Origen = 'Recibos de Nómina' and {0}" : "");

                            dgvSource.RowFilter = filtro;

                            // Kept so option 4 can restore exactly this filter later.
                            this.filtroSeleccionado = dgvSource.RowFilter;

                            this.ResumenradioGroup.SelectedIndex = 4;
                            TempGridCheckMarkSelection.ClearSelection();
                            // Totals are recomputed synchronously on the UI thread from the full
                            // table.
                            GetTotals();
                        }
                    }
                }
            }
            catch
            {
                // Ignora la excepción
            }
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
        /// Saves a PDF per checked row into a chosen folder, showing progress in a wait form. A
        /// stored PDF attachment is copied when present; otherwise the matching report template is
        /// exported for that row. A QR record keyed by 99 is created per row when its voucher child
        /// exists and removed after the file is produced. A masked row stops the loop.
        /// </summary>
        private void DownloadPDFBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;

                try
                {
                    if (TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        var folderBrowserDialog = new FolderBrowserDialog();
                        folderBrowserDialog.ShowDialog();

                        if (!String.IsNullOrEmpty(folderBrowserDialog.SelectedPath))
                        {
                            if (!this.splashScreenManager1.IsSplashFormVisible)
                            {
                                this.splashScreenManager1.ShowWaitForm();
                                this.splashScreenManager1.SetWaitFormCaption("Exportando PDF");
                                this.splashScreenManager1.SetWaitFormDescription("...");
                            }

                            var reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();
                            // All four templates are looked up and loaded once before the loop and
                            // reused for every row; only the @gMaestraIds parameter changes per
                            // export.
                            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo reportSAT = reportBAL.GetReport(this.ReportNamegComprobante);
                            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo reportSATRecibos = reportBAL.GetReport(this.ReportNamegRecibos);

                            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo reportEntity = reportBAL.GetReport(this.ReportNamegComprobanteGuardata);
                            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo reportEntityRecibos = reportBAL.GetReport(this.ReportNamegRecibosGuardata);

                            String rptRecibosSATFilePath = reportBAL.GetRPTFilePath(Path.Combine(Environment.CurrentDirectory, "RPT"), reportEntityRecibos.Id);
                            String rptSATFilePath = reportBAL.GetRPTFilePath(Path.Combine(Environment.CurrentDirectory, "RPT"), reportEntity.Id);

                            String rptRecibosAudtianetFilePath = reportBAL.GetRPTFilePath(Path.Combine(Environment.CurrentDirectory, "RPT"), reportSATRecibos.Id);
                            String rptAudtianetFilePath = reportBAL.GetRPTFilePath(Path.Combine(Environment.CurrentDirectory, "RPT"), reportSAT.Id);

                            ReportDocument reportRecibosSATdocument = LORVAVEX.MINETRA.WinForms.eBOOK.CLS_Report.LoadRPT(rptRecibosAudtianetFilePath, null);
                            ReportDocument reportSATdocument = LORVAVEX.MINETRA.WinForms.eBOOK.CLS_Report.LoadRPT(rptAudtianetFilePath, null);

                            ReportDocument reportRecibosdocument = LORVAVEX.MINETRA.WinForms.eBOOK.CLS_Report.LoadRPT(rptRecibosSATFilePath, null);
                            ReportDocument reportdocument = LORVAVEX.MINETRA.WinForms.eBOOK.CLS_Report.LoadRPT(rptSATFilePath, null);

                            for (int x = 0; x < TempGridCheckMarkSelection.SelectedCount; x++)
                            {
                                // Progress reads, for example, "3 de 10" while the third of ten
                                // rows is processed.
                                this.splashScreenManager1.SetWaitFormDescription(String.Format("{0} de {1}", x + 1, this.TempGridCheckMarkSelection.SelectedCount));
                                DataRowView drRow = (DataRowView)this.TempGridCheckMarkSelection.GetSelectedRow(x);

                                if (drRow["RFC"].ToString() == "*****")
                                {
                                    MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                    return;
                                }

                                CLS_gMaestraInfo gMaestra;
                                String origen = "";
                                // A non-blank EstatusSAT sends the row to the SAT store and its
                                // templates ("AuditaNET"); otherwise the company store and
                                // templates ("Guardata").
                                if (!String.IsNullOrWhiteSpace(drRow["EstatusSAT"].ToString()))
                                {
                                    gMaestra = ((CLS_gMaestraBAL)(new CLS_gMaestraSAT_BAL())).GetEntityObjects(Convert.ToInt32(drRow["IdgMaestra"]));
                                    origen = "AuditaNET";
                                }
                                else
                                {
                                    gMaestra = new CLS_gMaestraBAL().GetEntityObjects(Convert.ToInt32(drRow["IdgMaestra"]));
                                    origen = "Guardata";
                                }
                                // Files are named by UUID, so two rows with the same uuid write to
                                // the same file.
                                String outputFileName = String.Format("{0}.PDF", gMaestra.uuid);

                                String reportDestination = Path.Combine(folderBrowserDialog.SelectedPath, outputFileName);

                                var _qRCodeBAL = new CLS_QRCodeBAL();

                                CLS_gComprobanteInfo comprobanteChild;

                                if (origen.Equals("AuditaNET"))
                                {
                                    comprobanteChild = ((CLS_gComprobanteBAL)(new CLS_gComproanteSAT_BAL())).GetEntityObject(gMaestra.ID);
                                }
                                else
                                {
                                    comprobanteChild = new CLS_gComprobanteBAL().GetEntityObject(gMaestra.ID);
                                }

                                if (comprobanteChild != null)
                                {
                                    _qRCodeBAL.BuildAndInsertQRCode(99, gMaestra.ID, gMaestra.Total, gMaestra.TipoDeCambio, gMaestra.VersionCFDI, comprobanteChild.SelloCFD, gMaestra.RFCEmisor, gMaestra.RFCReceptor, gMaestra.uuid, 2);
                                }

                                // A stored attachment wins over rendering: its bytes are written
                                // unchanged and logged; when the attachment cannot be read,
                                // nothing is written for that row.
                                if (gMaestra.IdPDF > 0)
                                {
                                    var fileAttach = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo();
                                    fileAttach = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach().GetFileAttach(gMaestra.IdPDF, true);

                                    if (fileAttach != null && fileAttach.Id > 0)
                                    {
                                        LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(reportDestination, fileAttach.FileData);

                                        CLS_BitacoraBAL.PushBitacora("Descargas de PDF", String.Format("{0}{1}.pdf", gMaestra.Serie, gMaestra.Folio), "", 0, "Descarga OK", gMaestra.Origen, "");
                                    }
                                }
                                else
                                {
                                    ReportDocument reportDoc = null;

                                    // Template choice combines the store with the voucher's own
                                    // Origen: payroll receipts use the receipt template, every
                                    // other origin the general one.
                                    if (origen.Equals("AuditaNET"))
                                    {
                                        if (String.Equals(gMaestra.Origen.Trim(), "Recibos de Nómina".Trim()))
                                        {
                                            reportDoc = reportRecibosSATdocument;
                                        }
                                        else
                                        {
                                            reportDoc = reportSATdocument;
                                        }
                                    }
                                    else
                                    {
                                        if (String.Equals(gMaestra.Origen.Trim(), "Recibos de Nómina".Trim()))
                                        {
                                            reportDoc = reportRecibosdocument;
                                        }
                                        else
                                        {
                                            reportDoc = reportdocument;
                                        }
                                    }

                                    // The report gets a single ID per export, so each PDF holds
                                    // one voucher.
                                    reportDoc.SetParameterValue("@gMaestraIds", gMaestra.ID.ToString());

                                    reportDoc.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, reportDestination);
                                }

                                //Eliminamos el registro del código QR una vez generado el archivo PDF.
                                _qRCodeBAL.DeleteQRCode(99, gMaestra.ID);
                            }

                            reportRecibosSATdocument.Close();
                            reportRecibosSATdocument.Dispose();
                            reportRecibosSATdocument = null;

                            reportSATdocument.Close();
                            reportSATdocument.Dispose();
                            reportSATdocument = null;

                            if (this.splashScreenManager1.IsSplashFormVisible)
                            {
                                this.splashScreenManager1.CloseWaitForm();
                            }

                            MessageBox.Show("Archivos descargados.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }
                }
                catch (Exception ex)
                {
                    // The wait form is closed before the error box so it does not cover it.
                    if (this.splashScreenManager1.IsSplashFormVisible)
                    {
                        this.splashScreenManager1.CloseWaitForm();
                    }

                    MessageBox.Show(String.Format("DownloadPDFbarButtonItem_ItemClick: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                finally
                {
                    this.Cursor = Cursors.Default;
                    bEnableEvents = true;
                }
            }
        }

        #endregion

        /// <summary>
        /// Saves the grid layout under the form's name for the constructor to restore next time; a
        /// failed save is swallowed so closing never stops.
        /// </summary>
        private void XANR110014_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                this.SetProgramMessage("Guardando el layout del grid principal...");

                var devexpressGridControl = new CLS_xtraGridControl();
                devexpressGridControl.SaveDevexpressLayout(this.Name, null, this.gridView1);
            }
            catch
            {
                // ignora la excepción.
            }
            finally
            {
                this.SetProgramMessage(string.Empty);
            }
        }

        private void panel1_Paint(object sender, PaintEventArgs e)
        {

        }
        #region "Forms Designer Generated Code"

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage tabPage1;
        private DevExpress.XtraGrid.GridControl gridControl1;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        private AuditaNET.Controls.CTRL_GeneralAgrupacion ctrL_GeneralAgrupacion;
        private LORVAVEX.MINETRA.Satelites.Guardata.CTRL_GeneralAgrupaciones ctrL_GeneralAgrupaciones;
        private DevExpress.XtraGrid.Columns.GridColumn OrigengridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoComprobantegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SeriegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FoliogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaFacturaciongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TotalgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn EstatusSATgridColumn;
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
        private Panel panel5;
        private DevExpress.XtraEditors.LabelControl OrigenLabelControl;
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;
        /// <summary>
        /// The three origin boxes start ticked and share OrigencheckEdit_CheckedChanged;
        /// LoadUserPermissions unticks and disables those the user may not use.
        /// </summary>
        private DevExpress.XtraEditors.CheckEdit NominacheckEdit;
        private DevExpress.XtraEditors.CheckEdit ProveedorescheckEdit;
        private DevExpress.XtraEditors.CheckEdit ClientescheckEdit;
        private DevExpress.XtraBars.BarButtonItem DownloadPDFBarButtonItem;

        /// <summary>
        /// Designer layout. The points other code relies on: the three origin boxes share one
        /// CheckedChanged handler, the radio items' order gives the indices the filter switch uses,
        /// and the month list's order gives the month number as index plus one. The legend panels
        /// use the same colours as gridView1_RowStyle.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANR110014));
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
            this.splashScreenManager1 = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(global::LORVAVEX.MINETRA.WinForms.WaitForm1), true, true);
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
            // xANR110014
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1002, 579);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANR110014.IconOptions.Icon")));
            this.Name = "xANR110014";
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
        #endregion
    }
}
