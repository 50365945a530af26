/*
 * Compares a chosen month of records between the SAT status and the company status, for the
 * origins the user is allowed to see. A worker thread runs usp_RPT_AUDITANET_AUDITORIA, masks or
 * drops rows by permission flag, and hands the table to the grid, where row colours and five count
 * labels show how the two statuses compare. Workers never touch controls: they raise CallBack
 * events, and EventCallBackGral turns each StepCustom string into a grid, splash, filter or
 * message action. The origin checkboxes and the summary radio group combine into one RowFilter
 * through the filtroSeleccionado and filtroResumenRadioGroup strings. Ribbon buttons preview a
 * report, view or save XML, and save PDFs for the checked rows. The Load handler must run first
 * because it creates the objects every other handler uses, and bEnableEvents keeps handlers from
 * running while another step is in progress.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Xml.Serialization;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.Text.RegularExpressions;
using System.Threading;

using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraPrinting;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraSplashScreen;
using DevExpress.XtraEditors.Base;

using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.MINETRA.WinForms.eBook.Forms;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.Controls;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.AuditaNET.WinForms;
using System.Diagnostics;

namespace AuditaNET.Forms
{
    /// <summary>
    /// The base ribbon form supplies bEnableEvents, SetProgramMessage, RibbonControl and
    /// ClientPanel, which this form's handlers and designer code rely on.
    /// </summary>
    public class xANR110016 :
        eBookGeneralRibbonForm
    {

        private CLS_gMaestraBAL m_gMaestraBAL;
        private string ListaUUIDs = string.Empty;
        /// <summary>
        /// Report name used for SAT-side rows whose origin is not 'Recibos de Nómina', both when
        /// previewing and when loading the PDF template; ReportNamegRecibos covers the 'Recibos de
        /// Nómina' rows.
        /// </summary>
        private string ReportNamegComprobante = "GetComprobantesSAT";
        private string ReportNamegRecibos = "GetRecibosSAT";
        /// <summary>
        /// Created at the end of the Load handler, with its GralCallBack event wired to
        /// EventCallBackGral; the search and radio handlers start their workers through it, so it
        /// must exist before they run.
        /// </summary>
        private CLS_BackgroundCallBack CallBack;
        /// <summary>
        /// Shown on WAITGRID and hidden on NOWAITGRID and FINALLY; the PDF download uses
        /// splashScreenManager1 instead.
        /// </summary>
        private CTRL_LoadingSplash Splash;
        /// <summary>
        /// Check-box row selector over gridView1, created in Load; the report, XML and PDF actions
        /// read their rows from it by index, and most steps clear it once the data or filter
        /// changes.
        /// </summary>
        private GridCheckBoxRowSelector TempGridCheckMarkSelection;
        /// <summary>
        /// DataView that SETFILTER writes its RowFilter to. ResumenradioGroup_SelectedIndexChanged
        /// replaces it with the grid view's current DataSource before starting the worker, so the
        /// filter lands on the view the grid is showing.
        /// </summary>
        private DataView dtRadioOption = new DataView();
        /// <summary>
        /// Last origin-only RowFilter applied by OrigencheckEdit_CheckedChanged, e.g. "Origen =
        /// 'Clientes' Or Origen = 'Proveedores'". It stays empty until a checkbox has changed, and
        /// while it is empty the status filters are used on their own.
        /// </summary>
        private string filtroSeleccionado = string.Empty;
        /// <summary>
        /// Format string with one {0} slot per checked origin, which getResumenRadioGroup fills
        /// with a status condition. With Clientes and Nómina checked it is "Origen = 'Clientes' and
        /// {0} Or Origen = 'Recibos de Nómina' and {0}"; because AND binds tighter than OR, each
        /// origin gets the condition separately.
        /// </summary>
        private string filtroResumenRadioGroup = string.Empty;
        private CLS_GeneralConfig_Info GeneralConfigInfo;

        /// <summary>
        /// Restores the grid layout saved under this.Name and hooks the handler that saves it again
        /// on closing. InitializeComponent sets this.Name to "xANR110014", so that is the layout
        /// key. A missing or unreadable layout is ignored, and the grid then opens with its
        /// designer columns.
        /// </summary>
        public xANR110016()
        {
            InitializeComponent();
            this.FormClosing += new FormClosingEventHandler(xANR110014_FormClosing);

            try
            {
                new CLS_xtraGridControl().RestoreDevexpressLayout(this.Name, null, gridView1);
            }
            catch { }
        }

        #region Propiedades

        public int SesionId { get; set; }

        public bool m_IsCancelledVisible { get; set; }

        #endregion Propiedades

        #region Metodos y funciones

        /// <summary>
        /// Presets the search to the current year and month. The combo holds "Enero" to "Diciembre"
        /// at indexes 0 to 11, so the month number is lowered by one: in March, 3 - 1 = 2 selects
        /// "Marzo".
        /// </summary>
        private void loadActualDate()
        {
            AnioSpinEdit.EditValue = DateTime.Now.Year;
            MonthComboBoxEdit.SelectedIndex = (DateTime.Now.Month - 1);
            bEnableEvents = true;
            bEnableEvents = false;
        }

        /// <summary>
        /// Runs on the thread started by SearchSimpleButton_Click, so each visible effect goes out
        /// as a CallBack event. They come in a fixed order: status text, empty grid, wait splash,
        /// data, splash off, selection cleared, totals. The parameters arrive as captured values,
        /// so the worker reads no controls. An exception becomes NOWAITGRID followed by SHOWMSSG,
        /// and the finally block clears the status text in every case.
        /// </summary>
        private void LoadCFDIs(int anio, int mes, string _origen, string TipoFecha)
        {
            try
            {
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROGRAMMESSAGE"
                , MssgGral = "Obteniendo los datos de comprobantes..." });

                // The grid is emptied before the query. If the permission filter below leaves no
                // rows, the grid stays empty instead of showing the previous month.
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LOADGRID"
                , TableValue = null });

                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "WAITGRID"
                , StrValue = "Obteniendo los datos de comprobantes..." });

                // @PORFECHATIMBRADO is 1 only when TipoFecha equals "Fecha de Timbrado" exactly,
                // case included, and 0 for any other value. @ORIGEN is the quoted, comma-separated
                // list that LoadUserPermissions built, such as "'Clientes','Proveedores'".
                Hashtable cParametros = new Hashtable();
                cParametros.Add("@ANIO", anio);
                cParametros.Add("@MES", mes);
                cParametros.Add("@PORFECHATIMBRADO", TipoFecha == "Fecha de Timbrado" ? 1 : 0);
                cParametros.Add("@ORIGEN", _origen);
                
                DataTable _dtCFDIs = SqlHelper.GetTableFromStoredProcedure("usp_RPT_AUDITANET_AUDITORIA", cParametros, GLOBAL.CONFIG.SystemConnectionString, 900);

                // Flags 0, 1 and 2 decide the masking below, and flags 2 and 5 decide whether
                // 'Recibos de Nómina' rows are kept at all.
                LORVAVEX.EVRERA.Classes.CLS_PERMISOS permisos = new CLS_PermissionBAL().GetUserPermissionsOverAuditaNet();
                if (permisos != null)
                {
                    // Masking only runs when the user lacks at least one of flags 0 to 2. Each row
                    // whose origin lacks its flag has RFC and RazonSocial replaced by five
                    // asterisks.
                    if (!permisos[0] || !permisos[1] || !permisos[2])
                    {
                        // Rows are masked in the table before it reaches the grid, so the
                        // asterisks are also what print preview and the Excel export show. "*****"
                        // in RFC is the marker that the report, XML and PDF handlers check before
                        // refusing a row.
                        foreach (DataRow r in _dtCFDIs.Rows)
                        {
                            String _pOrigen = r["Origen"].ToString();
                            if (!permisos[0] && _pOrigen == "Clientes")
                            {
                                r["RFC"] = "*****";
                                r["RazonSocial"] = "*****";
                            }

                            if (!permisos[1] && _pOrigen == "Proveedores")
                            {
                                r["RFC"] = "*****";
                                r["RazonSocial"] = "*****";
                            }

                            if (!permisos[2] && _pOrigen == "Recibos de Nómina")
                            {
                                r["RFC"] = "*****";
                                r["RazonSocial"] = "*****";
                            }
                        }
                    }
                }

                // With no permission object, or with flags 5 and 2 both off, 'Recibos de Nómina'
                // rows are dropped. With flag 5 on and flag 2 off, those rows stay but were masked
                // above. CopyToDataTable throws on an empty row array, hence the length check;
                // when nothing is left, no LOADGRID is sent and the grid stays empty from the
                // earlier step.
                if (permisos == null || (!permisos[5] && !permisos[2]))
                {
                    DataRow[] _RowFiltered = _dtCFDIs.Select("Origen<>'Recibos de Nómina'");
                    if (_RowFiltered.Length > 0)
                    {
                        this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LOADGRID"
                        , TableValue = _RowFiltered.CopyToDataTable() });
                    }
                }
                else
                {
                    this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LOADGRID"
                    , TableValue = _dtCFDIs });
                }

                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "NOWAITGRID" });
                // The checked rows belonged to the previous table, so the selector is cleared once
                // the new data is in.
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CLEARSELECTION" });

                // Totals are recomputed only when at least one of flags 0, 1, 2 or 5 is set.
                // Otherwise, and with no permission object, the labels keep their earlier numbers.
                if (permisos != null && (permisos[0] || permisos[1] || permisos[2] || permisos[5]))
                {
                    this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "GETTOTALS" });
                }
            }
            catch (Exception ex)
            {
                // NOWAITGRID comes before the message, so the splash is down and events are
                // re-enabled by the time the box appears.
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "NOWAITGRID" });
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWMSSG"
                , MssgGral = ex.Message });
            }
            finally
            {
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROGRAMMESSAGE"
                , MssgGral = string.Empty });
            }
        }

        private void restoreFromStream(string resource, GridView view)
        {
            Stream s = new MemoryStream(System.Text.Encoding.UTF8.GetBytes(resource));
            s.Seek(0, SeekOrigin.Begin);
            view.RestoreLayoutFromStream(s);
        }

        /// <summary>
        /// Fills the five count labels from the grid's whole DataTable, narrowed only to the
        /// origins whose boxes are ticked. The radio group's status filter is not applied, so the
        /// counts cover every status group of the visible origins. With no table or no rows, each
        /// label keeps its last value. Count(uuid) skips rows whose uuid is null.
        /// </summary>
        private void GetTotals()
        {
            DataTable gridDataSource = (DataTable)this.gridControl1.DataSource;
            if (gridDataSource != null && gridDataSource.Rows.Count > 0)
            {
                DataTable dtFilter = GetComprobantesFiltrados(gridDataSource);

                // A comparison with a null status is not true in a DataTable expression. A row
                // missing one status therefore lands in the SAT-only or company-only bucket, and a
                // row missing both is counted only in the total. Example: 10 rows with 6 equal, 2
                // SAT-only, 1 company-only and 1 different give 6, 2, 1, 1 and 10.
                var mq_correctos = dtFilter.Compute("count(uuid)", "EstatusSAT = EstatusEmpresa");
                if (mq_correctos != null && mq_correctos != DBNull.Value)
                {
                    // N0 adds group separators and no decimals, so 1234 shows as "1,234" under an
                    // English culture.
                    CorrectoslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(mq_correctos));
                }

                var mq_sat = dtFilter.Compute("Count(uuid)", "EstatusSAT is not null and EstatusEmpresa is null");
                if (mq_sat != null && mq_sat != DBNull.Value)
                {
                    SoloSATlabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(mq_sat));
                }

                var mq_empresa = dtFilter.Compute("Count(uuid)", "EstatusSAT is null and EstatusEmpresa is not null");
                if (mq_empresa != null && mq_empresa != DBNull.Value)
                {
                    SoloEmpresalabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(mq_empresa));
                }

                var mq_discrepantes = dtFilter.Compute("Count(uuid)", "EstatusSAT is not null and EstatusEmpresa is not null and EstatusSAT <> EstatusEmpresa");
                if (mq_discrepantes != null && mq_discrepantes != DBNull.Value)
                {
                    DiferenteslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(mq_discrepantes));
                }

                var mq_todos = dtFilter.Compute("Count(uuid)", "");
                if (mq_todos != null && mq_todos != DBNull.Value)
                {
                    TodoslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(mq_todos));
                }

                // The filtered copy exists only for this count and is disposed once the labels are
                // set.
                dtFilter.Dispose();
            }
        }

        private void LoadUserPermissions()
        {
            try
            {
                CLS_PermissionBAL _CLSPermissionBAL = new CLS_PermissionBAL();
                LORVAVEX.EVRERA.Classes.CLS_PERMISOS _permisos = _CLSPermissionBAL.GetUserPermissionsOverAuditaNet();

                if (_permisos != null)
                {
                    if (!_permisos[0])
                    {
                        // Unchecking fires CheckedChanged and reaches
                        // OrigencheckEdit_CheckedChanged. Load has cleared bEnableEvents, so that
                        // handler's body is skipped, but its finally block sets bEnableEvents back
                        // to true.
                        ClientescheckEdit.Checked = false;
                        ClientescheckEdit.Enabled = false;
                    }

                    if (!_permisos[1])
                    {
                        ProveedorescheckEdit.Checked = false;
                        ProveedorescheckEdit.Enabled = false;
                    }

                    if (!_permisos[5])
                    {
                        NominacheckEdit.Checked = false;
                        NominacheckEdit.Enabled = false;
                    }

                    if (_permisos[0])
                        OrigenLabelControl.Text += (OrigenLabelControl.Text != string.Empty) ? ",'Clientes'" : "'Clientes'";

                    if (_permisos[1])
                        OrigenLabelControl.Text += (OrigenLabelControl.Text != string.Empty) ? ",'Proveedores'" : "'Proveedores'";

                    if (_permisos[5])
                        OrigenLabelControl.Text += (OrigenLabelControl.Text != string.Empty) ? ",'Recibos de Nómina'" : "'Recibos de Nómina'";
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("LoadUserPermissions: {0}", ex.Message));
            }
        }

        private void GetTotalesSeleccionados(string UUIDProce)
        {
            try
            {
                if (this.TempGridCheckMarkSelection.SelectedCount > 0)
                {
                    DataTable gridDataSource = (DataTable)this.gridControl1.DataSource;

                    var mq_correctos = gridDataSource.Compute("count(uuid)", string.Format("EstatusSAT = EstatusEmpresa and UUID in ({0})", UUIDProce));
                    if (mq_correctos != null && mq_correctos != DBNull.Value)
                    {
                        CorrectoslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(mq_correctos));
                    }

                    var mq_sat = gridDataSource.Compute("Count(uuid)", string.Format("EstatusSAT is not null and EstatusEmpresa is null and UUID in ({0})", UUIDProce));
                    if (mq_sat != null && mq_sat != DBNull.Value)
                    {
                        SoloSATlabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(mq_sat));
                    }

                    var mq_empresa = gridDataSource.Compute("Count(uuid)", string.Format("EstatusSAT is null and EstatusEmpresa is not null and UUID in ({0})", UUIDProce));
                    if (mq_empresa != null && mq_empresa != DBNull.Value)
                    {
                        SoloEmpresalabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(mq_empresa));
                    }

                    var mq_discrepantes = gridDataSource.Compute("Count(uuid)", string.Format("EstatusSAT is not null and EstatusEmpresa is not null and EstatusSAT <> EstatusEmpresa and UUID in ({0})", UUIDProce));
                    if (mq_discrepantes != null && mq_discrepantes != DBNull.Value)
                    {
                        DiferenteslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(mq_discrepantes));
                    }

                    var mq_todos = gridDataSource.Compute("Count(uuid)", string.Format("UUID in ({0})", UUIDProce));
                    if (mq_todos != null && mq_todos != DBNull.Value)
                    {
                        TodoslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(mq_todos));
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
        /// Returns a table with the same columns, holding only the rows of the ticked origins,
        /// appended in the order Clientes, Proveedores, 'Recibos de Nómina'. With no box ticked it
        /// is empty, so each count becomes 0. The caller owns the copy and disposes it.
        /// </summary>
        private DataTable GetComprobantesFiltrados(DataTable dtComprobantes)
        {
            DataTable dtFilter = dtComprobantes.Clone();

            if (ClientescheckEdit.Checked ==true)
            {
                DataRow[] rs_comprobantes = dtComprobantes.Select("Origen = 'Clientes'");
                if (rs_comprobantes != null && rs_comprobantes.Length > 0)
                {
                    rs_comprobantes.CopyToDataTable<DataRow>(dtFilter, LoadOption.PreserveChanges);
                }
            }

            if (ProveedorescheckEdit.Checked)
            {
                DataRow[] rs_comprobantes = dtComprobantes.Select("Origen = 'Proveedores'");
                if (rs_comprobantes != null && rs_comprobantes.Length > 0)
                {
                    rs_comprobantes.CopyToDataTable<DataRow>(dtFilter, LoadOption.PreserveChanges);
                }
            }

            if (NominacheckEdit.Checked)
            {
                DataRow[] rs_comprobantes = dtComprobantes.Select("Origen = 'Recibos de Nómina'");
                if (rs_comprobantes != null && rs_comprobantes.Length > 0)
                {
                    rs_comprobantes.CopyToDataTable<DataRow>(dtFilter, LoadOption.PreserveChanges);
                }
            }

            return dtFilter;
        }

        /// <summary>
        /// Runs on the thread started by ResumenradioGroup_SelectedIndexChanged. It turns the radio
        /// index into a RowFilter, raises SETFILTER, then clears the selection and recounts.
        /// Indexes follow the designer items: 0 equal, 1 EstatusEmpresa null, 2 EstatusSAT null, 3
        /// both present and different, 4 all. With an origin filter active, the condition fills
        /// filtroResumenRadioGroup: "Origen = 'Clientes' and {0}" with index 1 gives "Origen =
        /// 'Clientes' and EstatusEmpresa is null". FINALLY restores the events the caller disabled.
        /// </summary>
        private void getResumenRadioGroup(DataView dgvSource, int RadioButtonOption)
        {
            try
            {
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROGRAMMESSAGE"
                , StrValue = "Guardando los datos modificados..." });

                // With no view or no rows no filter is sent, but the finally block still raises
                // FINALLY, so events are re-enabled.
                if (dgvSource != null)
                {
                    if (dgvSource.Table.Rows.Count > 0)
                    {
                        this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "WAITGRID"
                        , StrValue = "Filtrando los datos..."});

                        switch (RadioButtonOption)
                        {
                            case 0:
                                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SETFILTER"
                                , StrValue = string.IsNullOrEmpty(filtroSeleccionado) ? "EstatusSAT = EstatusEmpresa" : string.Format(filtroResumenRadioGroup, "EstatusSAT = EstatusEmpresa") });
                                break;
                            case 1:
                                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SETFILTER"
                                , StrValue = string.IsNullOrEmpty(filtroSeleccionado) ? "EstatusEmpresa is null" : string.Format(filtroResumenRadioGroup, "EstatusEmpresa is null") });
                                break;
                            case 2:
                                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SETFILTER", 
                                    StrValue = string.IsNullOrEmpty(filtroSeleccionado) ? "EstatusSAT is null" : string.Format(filtroResumenRadioGroup, "EstatusSAT is null") });
                                break;
                            case 3:
                                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SETFILTER"
                                , StrValue = string.IsNullOrEmpty(filtroSeleccionado) ? "EstatusEmpresa is not null and EstatusSAT is not null and EstatusEmpresa <> EstatusSAT" 
                                : string.Format(filtroResumenRadioGroup, "EstatusEmpresa is not null and EstatusSAT is not null and EstatusEmpresa <> EstatusSAT") });
                                break;
                            case 4:
                                // The "all" option returns to the origin-only filter, or removes
                                // filtering entirely while filtroSeleccionado is empty.
                                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SETFILTER"
                                , StrValue = string.IsNullOrEmpty(filtroSeleccionado) ? "" : filtroSeleccionado });
                                break;
                            default:
                                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SETFILTER"
                                , StrValue = string.IsNullOrEmpty(filtroSeleccionado) ? "" : filtroSeleccionado });

                                break;
                        }

                        // Checked rows may now be hidden, so the selection is cleared. GETTOTALS
                        // counts by origin only, so the labels do not change with the chosen
                        // status.
                        this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CLEARSELECTION" });
                        this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "GETTOTALS" });
                    }
                }
            }
            catch (Exception ex)
            {
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR"
                    , StrValue = ex.Message + Environment.NewLine + ex.StackTrace
                });
            }
            finally
            {
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINALLY" });
            }
        }

        #endregion Metodos y funciones

        #region Eventos

        /// <summary>
        /// Initialization runs only when bEnableEvents is set on entry. It is cleared for the
        /// duration, so checkbox changes made by LoadUserPermissions do not filter the grid.
        /// CallBack is created last; if an earlier step throws, it stays null and the error is
        /// shown in a message box.
        /// </summary>
        private void xANR110012_Load(object sender, EventArgs e)
        {
            if (base.bEnableEvents)
            {
                base.bEnableEvents = false;
                try
                {
                    this.Splash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.OnlyFormControls, HorzAlignment.Default);
                    FormNameBarStaticItem.Caption = this.Name;

                    base.SetProgramMessage("Cargando información");

                    CLS_GeneralConfig_BAL _CLS_GeneralConfig_BAL = new CLS_GeneralConfig_BAL();
                    GeneralConfigInfo = _CLS_GeneralConfig_BAL.GetGeneralConfigInfo();
                    
                    this.loadActualDate();

                    // The selector wraps gridView1 and must exist before any action reads checked
                    // rows from it.
                    this.TempGridCheckMarkSelection = new GridCheckBoxRowSelector(this.gridView1);

                    this.LoadUserPermissions();

                    this.CallBack = new CLS_BackgroundCallBack();
                    this.CallBack.GralCallBack += this.EventCallBackGral;
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    base.bEnableEvents = true;
                    base.SetProgramMessage("");
                }
            }
        }

        /// <summary>
        /// Validates the inputs, resets the summary to its "all" option and starts LoadCFDIs on a
        /// new thread through CallBack.RunMethod. Years below 2011 are rejected with a message.
        /// </summary>
        private void SearchSimpleButton_Click(object sender, EventArgs e)
        {
            if (base.bEnableEvents)
            {
                try
                {                    
                    if (Convert.ToInt32(AnioSpinEdit.EditValue) < 2011)
                        throw new Exception("Debe establecer un año superior al 2010");

                    if (string.IsNullOrEmpty(MonthComboBoxEdit.SelectedItem.ToString()))
                        throw new Exception("Debe establecer un mes");

                    // If the radio was not already at index 4, this fires
                    // ResumenradioGroup_SelectedIndexChanged, which filters the current data and
                    // clears bEnableEvents before the new load starts.
                    this.ResumenradioGroup.SelectedIndex = 4;

                    // The year, month, origin list and date type are copied into locals so that
                    // the worker reads no controls; "Marzo" at index 2 gives month 3.
                    int _aaaa = Convert.ToInt32(AnioSpinEdit.EditValue);
                    int _mm = MonthComboBoxEdit.SelectedIndex + 1;
                    string _origen = OrigenLabelControl.Text;
                    var _tipofecha = GeneralConfigInfo.TipoFecha;
                    this.CallBack.RunMethod(new Thread(() => LoadCFDIs(_aaaa, _mm, _origen, _tipofecha)));
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
        }

        /// <summary>
        /// Carries out each step a worker raises. The StepCustom string picks the action, and an
        /// unknown string or a null Response does nothing. WAITGRID clears bEnableEvents so that
        /// guarded handlers ignore the user while the splash is up, and NOWAITGRID or FINALLY sets
        /// it again.
        /// </summary>
        private void EventCallBackGral(object sender, CLS_BackgroundResponse e)
        {
            if (e.Response != null)
            {
                string _caseSwitch = e.Response.StepCustom;
                switch (_caseSwitch)
                {
                    case "LOADGRID":
                        // LOADGRID may carry null, which empties the grid.
                        this.gridControl1.DataSource = e.Response.TableValue;
                        break;
                    case "WAITGRID":
                        base.bEnableEvents = false;
                        this.Splash.Show("Espere un momento", e.Response.StrValue);
                        break;
                    case "NOWAITGRID":
                        base.bEnableEvents = true;
                        this.Splash.Hide();
                        break;
                    case "CLEARSELECTION":
                        this.TempGridCheckMarkSelection.ClearSelection();
                        break;
                    case "PROGRAMMESSAGE":
                        base.SetProgramMessage(e.Response.MssgGral);
                        break;
                    case "SHOWMSSG":
                        base.SetProgramMessage(e.Response.MssgGral);
                        MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                    case "GETTOTALS":
                        GetTotals();
                        break;
                    case "GETDATAVIEW":
                        this.dtRadioOption = (DataView)e.Response.Obj;
                        break;
                    case "SETFILTER":
                        // dtRadioOption is the view captured when the radio changed, so this
                        // filters what the grid is showing.
                        this.dtRadioOption.RowFilter = e.Response.StrValue;
                        break;
                    case "ERROR":
                        MessageBox.Show(e.Response.StrValue, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                    case "FINALLY":
                        base.bEnableEvents = true;
                        this.Splash.Hide();
                        this.Cursor = Cursors.Default;
                        base.SetProgramMessage("");
                        break;
                }
            }
        }

        /// <summary>
        /// Toggles the grid's find panel.
        /// </summary>
        private void SearchbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (this.gridView1.IsFindPanelVisible)
                this.gridView1.HideFindPanel();
            else
                this.gridView1.ShowFindPanel();
        }

        private void PrintPreviewbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            this.gridView1.ShowPrintPreview();
        }

        /// <summary>
        /// Exports what the grid control holds, so masked values are exported as asterisks.
        /// </summary>
        private void ExcelbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(this.gridControl1);
        }

        /// <summary>
        /// Previews one report for all checked rows. Each row is checked first: a masked RFC stops
        /// with a warning, and the rows must share one Origen, compared without case, so mixing
        /// Clientes and Proveedores is refused. Each return or exception still reaches the finally
        /// block, which clears the selection and restores events and the cursor.
        /// </summary>
        private void RPTbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (base.bEnableEvents)
            {
                base.bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;

                try
                {
                    if (this.TempGridCheckMarkSelection != null)
                    {
                        if (this.TempGridCheckMarkSelection.SelectedCount > 0)
                        {
                            // TipoComprobante first holds the first row's Origen for the
                            // same-origin test, and is later reused to hold the report name.
                            string TipoComprobante = null;

                            for (int i = 0; i < this.TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                DataRowView Row = (DataRowView)this.TempGridCheckMarkSelection.GetSelectedRow(i);

                                if (Row["RFC"].ToString() == "*****")
                                {
                                    MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                    return;
                                }

                                if (string.IsNullOrEmpty(TipoComprobante))
                                {
                                    TipoComprobante = Row["Origen"].ToString();
                                }

                                if(string.Compare(TipoComprobante, Row["Origen"].ToString(), true) != 0)
                                {
                                    MessageBox.Show("Unicamente debe seleccionar comprobantes del mismo origen.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                    return;
                                }
                            }

                            CLS_ReportBAL _clsReport = new CLS_ReportBAL();

                            CLS_gMaestraInfo m_gMaestraInfo = null;

                            // Only the first checked row decides the record source and the report
                            // name for the whole preview.
                            DataRowView _row1Selected = (DataRowView)this.TempGridCheckMarkSelection.GetSelectedRow(0);

                            // A non-empty EstatusSAT reads the record through CLS_gMaestraSAT_BAL
                            // and picks ReportNamegRecibos or ReportNamegComprobante. Otherwise
                            // CLS_gMaestraBAL is used with "GetRecibos" or "GetComprobantes". The
                            // Origen test trims both sides and is case-sensitive.
                            if (!string.IsNullOrEmpty(_row1Selected["EstatusSAT"].ToString()))
                            {
                                m_gMaestraInfo = new CLS_gMaestraSAT_BAL().GetEntityObjects(Convert.ToInt32(_row1Selected["IdgMaestra"]));

                                if (string.Equals(m_gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                                {
                                    TipoComprobante = this.ReportNamegRecibos;
                                }
                                else
                                {
                                    TipoComprobante = this.ReportNamegComprobante;
                                }
                            }
                            else
                            {
                                m_gMaestraInfo = new CLS_gMaestraBAL().GetEntityObjects(Convert.ToInt32(_row1Selected["IdgMaestra"]));

                                if (string.Equals(m_gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                                {
                                    TipoComprobante = "GetRecibos";
                                }
                                else
                                {
                                    TipoComprobante = "GetComprobantes";
                                }
                            }
                            CLS_ReportInfo _reportinfo = _clsReport.GetReport(TipoComprobante);

                            if (_reportinfo == null)
                            {
                                throw new Exception("No se ha encontrado el reporte.");
                            }

                            // All checked ids are joined into one comma-separated string, e.g.
                            // rows 15, 22 and 31 give "15,22,31", which goes to PerformReport as
                            // the only element of the list.
                            ArrayList _array = new ArrayList();
                            string _idgMaestraSelected = string.Empty;

                            for (int i = 0; i < this.TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                DataRowView Row = (DataRowView)this.TempGridCheckMarkSelection.GetSelectedRow(i);
                                _idgMaestraSelected = string.IsNullOrEmpty(_idgMaestraSelected) ? Row["IdgMaestra"].ToString()
                                    : string.Format("{0},{1}", _idgMaestraSelected, Row["IdgMaestra"].ToString());
                            }

                            _array.Add(_idgMaestraSelected);

                            //Agregar o crear Código QR.

                            CLS_QRCodeBAL _clsQR = new CLS_QRCodeBAL();

                            CLS_gComprobanteInfo _comprobanteInfo = new CLS_gComprobanteInfo();

                            // The QR data comes from the first checked row's record and
                            // CLS_gComproanteSAT_BAL, whichever source was used above. The QR is
                            // inserted only when that lookup returns a record.
                            _comprobanteInfo = new CLS_gComproanteSAT_BAL().GetEntityObject(m_gMaestraInfo.ID);

                            if (_comprobanteInfo != null)
                            {
                                _clsQR.BuildAndInsertQRCode(99, m_gMaestraInfo.ID, m_gMaestraInfo.Total, m_gMaestraInfo.TipoDeCambio,
                                                            m_gMaestraInfo.VersionCFDI, _comprobanteInfo.SelloCFD, m_gMaestraInfo.RFCEmisor, m_gMaestraInfo.RFCReceptor, m_gMaestraInfo.uuid, 2);
                            }

                            //Fin de Agregar o crear Código QR.


                            CLS_Report _CLSReport = new CLS_Report() { connectionString = GLOBAL.CONFIG.SystemConnectionString };
                            // DeleteQRCode sits in a finally block, so the QR row is removed even
                            // when PerformReport throws; the delete runs whether or not a QR was
                            // inserted.
                            try
                            {
                                _CLSReport.PerformReport(_reportinfo.Id, _array, 0);
                            }
                            finally
                            {
                                //Borrar Código QR.
                                _clsQR.DeleteQRCode(99, m_gMaestraInfo.ID);
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    this.TempGridCheckMarkSelection.ClearSelection();

                    base.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Opens the XML viewer for the first checked row only; other checked rows are ignored. A
        /// masked RFC shows a notice instead, and the selection is cleared afterwards in every
        /// case.
        /// </summary>
        private void VewXmlbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (base.bEnableEvents)
            {
                base.bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;

                try
                {
                    if (this.TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        CLS_gMaestraInfo m_gMaestraInfo = null;
                        DataRowView _row1Selected = (DataRowView)this.TempGridCheckMarkSelection.GetSelectedRow(0);

                        if (_row1Selected["RFC"].ToString() != "*****")
                        {
                            // Rows with an EstatusSAT value load through CLS_gMaestraSAT_BAL, and
                            // the others through CLS_gMaestraBAL. A uuid longer than 36 characters
                            // makes the XML come from GetGenericXML, keyed by that uuid, instead
                            // of the record's own XML field.
                            if (!string.IsNullOrEmpty(_row1Selected["EstatusSAT"].ToString()))
                            {
                                CLS_gMaestraSAT_BAL _cls_gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                                m_gMaestraInfo = _cls_gMaestraSAT_BAL.GetEntityObjects(Convert.ToInt32(_row1Selected["IdgMaestra"]));
                                if (m_gMaestraInfo.uuid.Length > 36)
                                {
                                    m_gMaestraInfo.XML = _cls_gMaestraSAT_BAL.GetGenericXML(Convert.ToString(m_gMaestraInfo.uuid));
                                }
                            }
                            else
                            {
                                CLS_gMaestraBAL _clsgMaestraBAL = new CLS_gMaestraBAL();
                                m_gMaestraInfo = _clsgMaestraBAL.GetEntityObjects(Convert.ToInt32(_row1Selected["IdgMaestra"]));
                                if (m_gMaestraInfo.uuid.Length > 36)
                                {
                                    m_gMaestraInfo.XML = _clsgMaestraBAL.GetGenericXML(Convert.ToString(m_gMaestraInfo.uuid));
                                }
                            }

                            if (m_gMaestraInfo != null)
                            {
                                // The viewer is modal, and the using block disposes it when it
                                // closes.
                                using (xANV100010 _xANV100010 = new xANV100010())
                                {
                                    _xANV100010.gMaestraInfo = m_gMaestraInfo;
                                    _xANV100010.ShowDialog();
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
                    this.TempGridCheckMarkSelection.ClearSelection();

                    base.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        private void gridView1_RowCellStyle(object sender, RowCellStyleEventArgs e)
        {
        }

        /// <summary>
        /// Colours each data row by comparing its two status cells, matching the coloured squares
        /// beside the summary radio items. No SAT status gives LightSkyBlue, no company status
        /// gives SpringGreen, and two statuses that differ, ignoring case, give Silver; equal
        /// statuses keep the default. The first test wins, so a row missing both statuses is
        /// LightSkyBlue. Group rows have negative handles and are skipped, and an exception leaves
        /// the row unstyled.
        /// </summary>
        private void gridView1_RowStyle(object sender, RowStyleEventArgs e)
        {
            try
            {
                if (e.RowHandle >= 0)
                {
                    if (string.IsNullOrEmpty(this.gridView1.GetRowCellValue(e.RowHandle, this.EstatusSATgridColumn).ToString().Trim()))
                    {
                        e.Appearance.BackColor = Color.LightSkyBlue;
                    }
                    else if (string.IsNullOrEmpty(this.gridView1.GetRowCellValue(e.RowHandle, this.EstatusEmpresagridColumn).ToString().Trim()))
                    {
                        e.Appearance.BackColor = Color.SpringGreen;
                    }
                    else if (string.Compare(this.gridView1.GetRowCellValue(e.RowHandle, this.EstatusEmpresagridColumn).ToString()
                        , this.gridView1.GetRowCellValue(e.RowHandle, this.EstatusSATgridColumn).ToString(), true) != 0)
                    {
                        e.Appearance.BackColor = Color.Silver;
                    }
                }
            }
            catch (Exception)
            { }
        }

        /// <summary>
        /// Saves the XML of each checked row into a chosen folder. The file name comes from
        /// GetMaestraOutputFileName with FormatOutputName, plus ".xml", and an existing file with
        /// that name is overwritten. Each save is logged with Serie and Folio joined by a dash,
        /// e.g. "A-100.xml". A masked row stops the loop, and files already written stay in place.
        /// </summary>
        private void XMLbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (base.bEnableEvents)
            {
                base.bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;

                try
                {
                    if (this.TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        FolderBrowserDialog fbdGetFile = new FolderBrowserDialog();
                        fbdGetFile.ShowDialog();

                        // A new dialog starts with an empty SelectedPath, so cancelling it writes
                        // nothing.
                        if (!string.IsNullOrEmpty(fbdGetFile.SelectedPath))
                        {
                            for (int i = 0; i < this.TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                CLS_gMaestraInfo m_gMaestraInfo = null;

                                DataRowView _row1Selected = (DataRowView)this.TempGridCheckMarkSelection.GetSelectedRow(i);

                                if (_row1Selected["RFC"].ToString() == "*****")
                                {
                                    MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                    return;
                                }

                                string _fileName = string.Empty;

                                if (!string.IsNullOrEmpty(_row1Selected["EstatusSAT"].ToString()))
                                {
                                    CLS_gMaestraSAT_BAL _cls_gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                                    m_gMaestraInfo = _cls_gMaestraSAT_BAL.GetEntityObjects(Convert.ToInt32(_row1Selected["IdgMaestra"]));
                                    if (m_gMaestraInfo.uuid.Length > 36)
                                    {
                                        m_gMaestraInfo.XML = _cls_gMaestraSAT_BAL.GetGenericXML(Convert.ToString(m_gMaestraInfo.uuid));
                                    }
                                    _fileName = _cls_gMaestraSAT_BAL.GetMaestraOutputFileName(m_gMaestraInfo, GeneralConfigInfo.FormatOutputName);
                                }
                                else
                                {
                                    CLS_gMaestraBAL _clsgMaestraBAL = new CLS_gMaestraBAL();
                                    m_gMaestraInfo = _clsgMaestraBAL.GetEntityObjects(Convert.ToInt32(_row1Selected["IdgMaestra"]));
                                    if (m_gMaestraInfo.uuid.Length > 36)
                                    {
                                        m_gMaestraInfo.XML = _clsgMaestraBAL.GetGenericXML(Convert.ToString(m_gMaestraInfo.uuid));
                                    }
                                    _fileName = _clsgMaestraBAL.GetMaestraOutputFileName(m_gMaestraInfo, GeneralConfigInfo.FormatOutputName);
                                }

                                if (m_gMaestraInfo != null)
                                {
                                    // The text is trimmed and the whitespace between tags is
                                    // removed, so "<a>\n  <b/>" is written as "<a><b/>".
                                    var _temp = m_gMaestraInfo.XML.Trim();
                                    _temp = Regex.Replace(_temp, @">\s+<", "><");

                                    //Save xml file
                                    System.IO.StreamWriter _saveFile = new System.IO.StreamWriter(System.IO.Path.Combine(fbdGetFile.SelectedPath, string.Format("{0}.xml", _fileName)));
                                    _saveFile.Write(_temp);
                                    _saveFile.Close();
                                    CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", string.Format("{0}-{1}.xml", m_gMaestraInfo.Serie, m_gMaestraInfo.Folio), "", 0, "Descarga OK", m_gMaestraInfo.Origen, "");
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
                    this.TempGridCheckMarkSelection.ClearSelection();

                    base.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Captures the grid's current DataView into dtRadioOption, along with the selected index,
        /// then starts getResumenRadioGroup on a worker. bEnableEvents stays cleared until that
        /// worker raises FINALLY. Application.DoEvents processes pending window messages before the
        /// thread starts.
        /// </summary>
        private void ResumenradioGroup_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (base.bEnableEvents)
            {
                base.bEnableEvents = false;
                try
                {
                    this.Cursor = Cursors.WaitCursor;
                                        
                    this.dtRadioOption = (DataView)this.gridView1.DataSource;
                    int RadioButtonOption = this.ResumenradioGroup.SelectedIndex;
                    Application.DoEvents();
                    this.CallBack.RunMethod(new Thread(() => getResumenRadioGroup(dtRadioOption, RadioButtonOption)));
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    // No worker was started, so no FINALLY will arrive; events, cursor and status
                    // are restored here instead.
                    base.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    base.SetProgramMessage("");
                }
            }
        }

        private void TempGridCheckMarkSelection_CheckValueChanged(object sender, int rowHandle)
        {
        }

        /// <summary>
        /// Shared CheckedChanged handler of the three origin boxes; it filters the grid on the UI
        /// thread. Ticked origins are joined with Or, so Clientes and Nómina give "Origen =
        /// 'Clientes' Or Origen = 'Recibos de Nómina'". With none ticked, the filter is "Origen =
        /// ''", which hides each row with a non-empty origin.
        /// </summary>
        private void OrigencheckEdit_CheckedChanged(object sender, EventArgs e)//CheckedChanged
        {
            try
            {
                if (base.bEnableEvents)
                {
                    base.bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;
                    if (this.gridView1.DataSource != null)
                    {
                        DataView dtView = (DataView)this.gridView1.DataSource;
                        if (dtView != null)
                        {
                            if (dtView.Table.Rows.Count > 0)
                            {
                                string _filtroSeleccionado = string.Empty;
                                this.filtroResumenRadioGroup = string.Empty;
                                _filtroSeleccionado = (ClientescheckEdit.Checked ==true) ? "Origen = 'Clientes'" : "";
                                _filtroSeleccionado += (ProveedorescheckEdit.Checked) ? (string.IsNullOrEmpty(_filtroSeleccionado)) ? "Origen = 'Proveedores'" : " Or Origen = 'Proveedores'" : "";
                                _filtroSeleccionado += (NominacheckEdit.Checked) ? (string.IsNullOrEmpty(_filtroSeleccionado)) ? "Origen = 'Recibos de Nómina'" : " Or Origen = 'Recibos de Nómina'" : "";
                                _filtroSeleccionado += ((string.IsNullOrEmpty(_filtroSeleccionado)) ? "Origen = ''" : "");

                                // The same ticked boxes build the status template, one "and {0}"
                                // clause per origin, for getResumenRadioGroup to fill.
                                this.filtroResumenRadioGroup = (ClientescheckEdit.Checked ==true) ? "Origen = 'Clientes' and {0}" : "";
                                this.filtroResumenRadioGroup += (ProveedorescheckEdit.Checked) ? (string.IsNullOrEmpty(this.filtroResumenRadioGroup)) ? "Origen = 'Proveedores' and {0}" : " Or Origen = 'Proveedores' and {0}" : "";
                                this.filtroResumenRadioGroup += (NominacheckEdit.Checked) ? (string.IsNullOrEmpty(this.filtroResumenRadioGroup)) ? "Origen = 'Recibos de Nómina' and {0}" : " Or Origen = 'Recibos de Nómina' and {0}" : "";

                                dtView.RowFilter = _filtroSeleccionado;
                                
                                this.filtroSeleccionado = dtView.RowFilter;
                                // The radio is set to index 4 while bEnableEvents is cleared, so
                                // its handler does nothing. The origin-only filter just applied
                                // remains, which is what index 4 would set anyway. The selection
                                // is then cleared and the counts redone.
                                this.ResumenradioGroup.SelectedIndex = 4;
                                this.TempGridCheckMarkSelection.ClearSelection();
                                GetTotals();
                            }
                        }
                    }
                }
            }
            catch
            {
            }
            finally
            {
                // This runs even when the guard skipped the body, so each call ends with
                // bEnableEvents set, including calls made while events were disabled. Exceptions
                // in the body are dropped without a message.
                base.bEnableEvents = true;
                this.Cursor = Cursors.Default;
            }
        }

        private void gridView1_CustomRowFilter(object sender, DevExpress.XtraGrid.Views.Base.RowFilterEventArgs e)
        {
        }

        /// <summary>
        /// Saves one PDF per checked row into a chosen folder, named after its uuid plus ".PDF".
        /// Each row is read through CLS_gMaestraSAT_BAL, whatever its EstatusSAT. A masked row
        /// stops the loop, and PDFs already written stay. An exception closes the wait form and
        /// shows a message.
        /// </summary>
        private void DownloadPDFBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (base.bEnableEvents)
            {
                base.bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if (this.TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        FolderBrowserDialog fbdSelectedPath = new FolderBrowserDialog();
                        fbdSelectedPath.ShowDialog();

                        if (!string.IsNullOrEmpty(fbdSelectedPath.SelectedPath))
                        {
                            // The wait form is shown only if it is not already up; it is closed
                            // after the loop, or in the catch block.
                            if (!this.splashScreenManager1.IsSplashFormVisible)
                            {
                                this.splashScreenManager1.ShowWaitForm();
                                this.splashScreenManager1.SetWaitFormCaption("Exportando PDF");
                                this.splashScreenManager1.SetWaitFormDescription("...");
                            }

                            CLS_ReportBAL _clsReportBAL = new CLS_ReportBAL();

                            CLS_ReportInfo _reportinfogComprobanteInfo = _clsReportBAL.GetReport(this.ReportNamegComprobante);
                            CLS_ReportInfo _reportinfogRecibosInfo = _clsReportBAL.GetReport(this.ReportNamegRecibos);

                            // Both templates are loaded once before the loop. Path1 is the
                            // 'Recibos de Nómina' template and Path2 is the other one; each row
                            // picks between them by its Origen.
                            string Path1 = _clsReportBAL.GetRPTFilePath(System.IO.Path.Combine(Application.StartupPath, "RPT"), _reportinfogRecibosInfo.Id);
                            string Path2 = _clsReportBAL.GetRPTFilePath(System.IO.Path.Combine(Application.StartupPath, "RPT"), _reportinfogComprobanteInfo.Id);
                            
                            CrystalDecisions.CrystalReports.Engine.ReportDocument _reportDocument1 = CLS_Report.LoadRPT(Path1, null);
                            CrystalDecisions.CrystalReports.Engine.ReportDocument _reportDocument2 = CLS_Report.LoadRPT(Path2, null);

                            for (int i = 0; i < this.TempGridCheckMarkSelection.SelectedCount; i++)
                            {

                                this.splashScreenManager1.SetWaitFormDescription(string.Format("{0} de {1}", (i+1), this.TempGridCheckMarkSelection.SelectedCount));
                                DataRowView Row = (DataRowView)this.TempGridCheckMarkSelection.GetSelectedRow(i);
                                if (Row["RFC"].ToString() == "*****")
                                {
                                    MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                    return;
                                }

                                CLS_gMaestraSAT_BAL _cls_gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                                this.splashScreenManager1.SetWaitFormDescription(string.Format("{0} de {1}", (i + 1), this.TempGridCheckMarkSelection.SelectedCount));
                                CLS_gMaestraInfo m_gMaestraInfo = _cls_gMaestraSAT_BAL.GetEntityObjects(Convert.ToInt32(Row["IdgMaestra"]));

                                //Nombre del PDF
                                string pdfName = string.Format("{0}.PDF", m_gMaestraInfo.uuid);

                                //Concatenando el path seleccionado y el nombre del archivo.
                                string pdfPath = Path.Combine(fbdSelectedPath.SelectedPath, pdfName);

                                //Agregar o crear Código QR.
                                CLS_QRCodeBAL _clsQR = new CLS_QRCodeBAL();

                                CLS_gComprobanteInfo _comprobanteInfo = new CLS_gComprobanteInfo();
                                _comprobanteInfo = new CLS_gComproanteSAT_BAL().GetEntityObject(m_gMaestraInfo.ID);

                                if (_comprobanteInfo != null)
                                {
                                    // The QR row for this record is inserted when its comprobante
                                    // lookup returns one, and deleted after this row's PDF has
                                    // been produced.
                                    _clsQR.BuildAndInsertQRCode(99, m_gMaestraInfo.ID, m_gMaestraInfo.Total, m_gMaestraInfo.TipoDeCambio,
                                                                m_gMaestraInfo.VersionCFDI, _comprobanteInfo.SelloCFD, m_gMaestraInfo.RFCEmisor, m_gMaestraInfo.RFCReceptor, m_gMaestraInfo.uuid, 2);
                                }
                                //Fin de Agregar o crear Código QR.

                                //Verificando si el documento tiene un pdf asociado. Caso contrario. Lo exportamos como PDF del RPT.
                                if (m_gMaestraInfo.IdPDF > 0)
                                {
                                    // A positive IdPDF means a stored attachment exists. Its bytes
                                    // are written as they are, only when the returned attachment
                                    // has a positive Id, and the log entry joins Serie and Folio
                                    // without a separator, e.g. "A100.pdf".
                                    CLS_FileAttachInfo _fileattachinfo = new CLS_FileAttachInfo();
                                    _fileattachinfo = new CLS_FileAttach().GetFileAttach(m_gMaestraInfo.IdPDF, true);
                                    if (_fileattachinfo != null)
                                    {
                                        if (_fileattachinfo.Id > 0)
                                        {
                                            LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(pdfPath, _fileattachinfo.FileData);
                                            //Registro en la bitacora
                                            CLS_BitacoraBAL.PushBitacora("Descargas de PDF", string.Format("{0}{1}.pdf", m_gMaestraInfo.Serie, m_gMaestraInfo.Folio), "", 0, "Descarga OK", m_gMaestraInfo.Origen, "");
                                        }
                                    }
                                }
                                else
                                {
                                    // Without an attachment, the record is rendered: @gMaestraIds
                                    // receives this single record ID, and the template is exported
                                    // straight to the PDF path.
                                    CrystalDecisions.CrystalReports.Engine.ReportDocument _temp = null;
                                    if (string.Equals(m_gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                                    {
                                        _temp = _reportDocument1;
                                    }
                                    else
                                    {
                                        _temp = _reportDocument2;
                                    }

                                    _temp.SetParameterValue("@gMaestraIds", m_gMaestraInfo.ID.ToString());
                                    _temp.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, pdfPath);
                                }


                                //Borrar Código QR.
                                _clsQR.DeleteQRCode(99, m_gMaestraInfo.ID);
                            }

                            // Both templates are closed and disposed only once, after every row
                            // has been exported.
                            _reportDocument1.Close();
                            ((Component)_reportDocument1).Dispose();
                            _reportDocument1 = null;

                            _reportDocument2.Close();
                            ((Component)_reportDocument2).Dispose();
                            _reportDocument2 = null;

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
                    if (this.splashScreenManager1.IsSplashFormVisible)
                    {
                        this.splashScreenManager1.CloseWaitForm();
                    }
                    MessageBox.Show(string.Format("DownloadPDFbarButtonItem_ItemClick: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                }
                finally
                {
                    this.Cursor = Cursors.Default;
                    base.bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Saves the grid layout under this.Name, the same key the constructor restores from.
        /// Failures are ignored so that the form still closes.
        /// </summary>
        private void xANR110014_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                base.SetProgramMessage("Guardando el layout del grid principal...");
                new CLS_xtraGridControl().SaveDevexpressLayout(this.Name, null, this.gridView1);
            }
            catch { }
            finally
            {
                base.SetProgramMessage(string.Empty);
            }
        }

        private void panel1_Paint(object sender, PaintEventArgs e)
        {

        }

        #endregion Eventos                                       

        #region CODIGO DISEÑADOR

        /// <summary>
        /// Disposes the designer's component container before the base form is disposed.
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
        /// Several designer settings are relied on elsewhere. Name is "xANR110014", the layout key.
        /// The radio items run from equal statuses to all, matching indexes 0 to 4 in
        /// getResumenRadioGroup. The three origin boxes start checked and share
        /// OrigencheckEdit_CheckedChanged. The month combo lists the months at indexes 0 to 11. The
        /// grid groups by Origen, then TipoComprobante, with count and sum summaries.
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
            this.splashScreenManager1 = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(WaitForm1), true, true);
            this.MonthComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.NominacheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.panel1 = new System.Windows.Forms.Panel();
            this.CorrectoslabelControl = new DevExpress.XtraEditors.LabelControl();
            this.TodoslabelControl = new DevExpress.XtraEditors.LabelControl();
            this.DiferenteslabelControl = new DevExpress.XtraEditors.LabelControl();
            this.SoloEmpresalabelControl = new DevExpress.XtraEditors.LabelControl();
            this.SoloSATlabelControl = new DevExpress.XtraEditors.LabelControl();
            this.panel4 = new System.Windows.Forms.Panel();
            this.ResumenradioGroup = new DevExpress.XtraEditors.RadioGroup();
            this.panel5 = new System.Windows.Forms.Panel();
            this.panel3 = new System.Windows.Forms.Panel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.ProveedorescheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.SearchSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.ClientescheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.AnioSpinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.Root = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem3 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.emptySpaceItem5 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.emptySpaceItem6 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControlItem7 = new DevExpress.XtraLayout.LayoutControlItem();
            this.simpleLabelItem1 = new DevExpress.XtraLayout.SimpleLabelItem();
            this.simpleLabelItem2 = new DevExpress.XtraLayout.SimpleLabelItem();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem6 = new DevExpress.XtraLayout.LayoutControlItem();
            this.simpleSeparator2 = new DevExpress.XtraLayout.SimpleSeparator();
            this.simpleLabelItem4 = new DevExpress.XtraLayout.SimpleLabelItem();
            this.emptySpaceItem1 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.simpleSeparator3 = new DevExpress.XtraLayout.SimpleSeparator();
            this.emptySpaceItem2 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.simpleSeparator1 = new DevExpress.XtraLayout.SimpleSeparator();
            this.simpleLabelItem3 = new DevExpress.XtraLayout.SimpleLabelItem();
            this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem5 = new DevExpress.XtraLayout.LayoutControlItem();
            this.OrigenLabelControl = new DevExpress.XtraEditors.LabelControl();
            this.splitContainerControl1 = new DevExpress.XtraEditors.SplitContainerControl();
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
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.NominacheckEdit.Properties)).BeginInit();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ResumenradioGroup.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProveedorescheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientescheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AnioSpinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Root)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem7)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleLabelItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleLabelItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleSeparator2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleLabelItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleSeparator3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleSeparator1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleLabelItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerControl1)).BeginInit();
            this.splitContainerControl1.SuspendLayout();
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
            // 
            // 
            // 
            this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
            this.RibbonControl.SearchEditItem.EditWidth = 150;
            this.RibbonControl.SearchEditItem.Id = -5000;
            this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.RibbonControl.Size = new System.Drawing.Size(1002, 141);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.splitContainerControl1);
            this.ClientPanel.Controls.Add(this.OrigenLabelControl);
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
            this.tabControl1.Controls.Add(this.tabPage1);
            this.tabControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControl1.Location = new System.Drawing.Point(0, 0);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new System.Drawing.Size(710, 414);
            this.tabControl1.TabIndex = 34;
            // 
            // tabPage1
            // 
            this.tabPage1.Controls.Add(this.gridControl1);
            this.tabPage1.Location = new System.Drawing.Point(4, 22);
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage1.Size = new System.Drawing.Size(702, 388);
            this.tabPage1.TabIndex = 0;
            this.tabPage1.Text = "COMPROBANTES";
            this.tabPage1.UseVisualStyleBackColor = true;
            // 
            // gridControl1
            // 
            this.gridControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gridControl1.Location = new System.Drawing.Point(3, 3);
            this.gridControl1.MainView = this.gridView1;
            this.gridControl1.Name = "gridControl1";
            this.gridControl1.Size = new System.Drawing.Size(696, 382);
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
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", "{0:c2}")});
            this.TotalgridColumn.Visible = true;
            this.TotalgridColumn.VisibleIndex = 10;
            this.TotalgridColumn.Width = 250;
            // 
            // EstatusSATgridColumn
            // 
            this.EstatusSATgridColumn.Caption = "SAT";
            this.EstatusSATgridColumn.FieldName = "EstatusSAT";
            this.EstatusSATgridColumn.Name = "EstatusSATgridColumn";
            this.EstatusSATgridColumn.Visible = true;
            this.EstatusSATgridColumn.VisibleIndex = 8;
            // 
            // EstatusEmpresagridColumn
            // 
            this.EstatusEmpresagridColumn.Caption = "Empresa";
            this.EstatusEmpresagridColumn.FieldName = "EstatusEmpresa";
            this.EstatusEmpresagridColumn.Name = "EstatusEmpresagridColumn";
            this.EstatusEmpresagridColumn.Visible = true;
            this.EstatusEmpresagridColumn.VisibleIndex = 9;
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
            this.MonthComboBoxEdit.Location = new System.Drawing.Point(71, 39);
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
            this.MonthComboBoxEdit.Size = new System.Drawing.Size(78, 20);
            this.MonthComboBoxEdit.StyleController = this.layoutControl1;
            this.MonthComboBoxEdit.TabIndex = 2;
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.NominacheckEdit);
            this.layoutControl1.Controls.Add(this.panel1);
            this.layoutControl1.Controls.Add(this.ProveedorescheckEdit);
            this.layoutControl1.Controls.Add(this.SearchSimpleButton);
            this.layoutControl1.Controls.Add(this.ClientescheckEdit);
            this.layoutControl1.Controls.Add(this.AnioSpinEdit);
            this.layoutControl1.Controls.Add(this.MonthComboBoxEdit);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(525, 131, 650, 400);
            this.layoutControl1.Root = this.Root;
            this.layoutControl1.Size = new System.Drawing.Size(282, 414);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // NominacheckEdit
            // 
            this.NominacheckEdit.EditValue = true;
            this.NominacheckEdit.Location = new System.Drawing.Point(12, 141);
            this.NominacheckEdit.MenuManager = this.RibbonControl;
            this.NominacheckEdit.Name = "NominacheckEdit";
            this.NominacheckEdit.Properties.Caption = "Nomina";
            this.NominacheckEdit.Size = new System.Drawing.Size(258, 20);
            this.NominacheckEdit.StyleController = this.layoutControl1;
            this.NominacheckEdit.TabIndex = 6;
            this.NominacheckEdit.CheckedChanged += new System.EventHandler(this.OrigencheckEdit_CheckedChanged);
            // 
            // panel1
            // 
            this.panel1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.panel1.Controls.Add(this.CorrectoslabelControl);
            this.panel1.Controls.Add(this.TodoslabelControl);
            this.panel1.Controls.Add(this.DiferenteslabelControl);
            this.panel1.Controls.Add(this.SoloEmpresalabelControl);
            this.panel1.Controls.Add(this.SoloSATlabelControl);
            this.panel1.Controls.Add(this.panel4);
            this.panel1.Controls.Add(this.ResumenradioGroup);
            this.panel1.Controls.Add(this.panel5);
            this.panel1.Controls.Add(this.panel3);
            this.panel1.Controls.Add(this.panel2);
            this.panel1.Location = new System.Drawing.Point(12, 199);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(258, 192);
            this.panel1.TabIndex = 7;
            this.panel1.Paint += new System.Windows.Forms.PaintEventHandler(this.panel1_Paint);
            // 
            // CorrectoslabelControl
            // 
            this.CorrectoslabelControl.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.CorrectoslabelControl.Appearance.BackColor = System.Drawing.Color.White;
            this.CorrectoslabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, (System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline));
            this.CorrectoslabelControl.Appearance.Options.UseBackColor = true;
            this.CorrectoslabelControl.Appearance.Options.UseFont = true;
            this.CorrectoslabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
            this.CorrectoslabelControl.Location = new System.Drawing.Point(171, -36);
            this.CorrectoslabelControl.Name = "CorrectoslabelControl";
            this.CorrectoslabelControl.Size = new System.Drawing.Size(63, 13);
            this.CorrectoslabelControl.TabIndex = 5;
            this.CorrectoslabelControl.Text = "0";
            // 
            // TodoslabelControl
            // 
            this.TodoslabelControl.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.TodoslabelControl.Appearance.BackColor = System.Drawing.Color.White;
            this.TodoslabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, (System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline));
            this.TodoslabelControl.Appearance.Options.UseBackColor = true;
            this.TodoslabelControl.Appearance.Options.UseFont = true;
            this.TodoslabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
            this.TodoslabelControl.Location = new System.Drawing.Point(171, 106);
            this.TodoslabelControl.Name = "TodoslabelControl";
            this.TodoslabelControl.Size = new System.Drawing.Size(63, 17);
            this.TodoslabelControl.TabIndex = 9;
            this.TodoslabelControl.Text = "0";
            // 
            // DiferenteslabelControl
            // 
            this.DiferenteslabelControl.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.DiferenteslabelControl.Appearance.BackColor = System.Drawing.Color.White;
            this.DiferenteslabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, (System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline));
            this.DiferenteslabelControl.Appearance.Options.UseBackColor = true;
            this.DiferenteslabelControl.Appearance.Options.UseFont = true;
            this.DiferenteslabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
            this.DiferenteslabelControl.Location = new System.Drawing.Point(171, 69);
            this.DiferenteslabelControl.Name = "DiferenteslabelControl";
            this.DiferenteslabelControl.Size = new System.Drawing.Size(63, 17);
            this.DiferenteslabelControl.TabIndex = 8;
            this.DiferenteslabelControl.Text = "0";
            // 
            // SoloEmpresalabelControl
            // 
            this.SoloEmpresalabelControl.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.SoloEmpresalabelControl.Appearance.BackColor = System.Drawing.Color.White;
            this.SoloEmpresalabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, (System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline));
            this.SoloEmpresalabelControl.Appearance.Options.UseBackColor = true;
            this.SoloEmpresalabelControl.Appearance.Options.UseFont = true;
            this.SoloEmpresalabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
            this.SoloEmpresalabelControl.Location = new System.Drawing.Point(171, 34);
            this.SoloEmpresalabelControl.Name = "SoloEmpresalabelControl";
            this.SoloEmpresalabelControl.Size = new System.Drawing.Size(63, 17);
            this.SoloEmpresalabelControl.TabIndex = 7;
            this.SoloEmpresalabelControl.Text = "0";
            // 
            // SoloSATlabelControl
            // 
            this.SoloSATlabelControl.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.SoloSATlabelControl.Appearance.BackColor = System.Drawing.Color.White;
            this.SoloSATlabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, (System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline));
            this.SoloSATlabelControl.Appearance.Options.UseBackColor = true;
            this.SoloSATlabelControl.Appearance.Options.UseFont = true;
            this.SoloSATlabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
            this.SoloSATlabelControl.Location = new System.Drawing.Point(171, -1);
            this.SoloSATlabelControl.Name = "SoloSATlabelControl";
            this.SoloSATlabelControl.Size = new System.Drawing.Size(63, 17);
            this.SoloSATlabelControl.TabIndex = 6;
            this.SoloSATlabelControl.Text = "0";
            // 
            // panel4
            // 
            this.panel4.BackColor = System.Drawing.Color.SpringGreen;
            this.panel4.Location = new System.Drawing.Point(2, 71);
            this.panel4.Name = "panel4";
            this.panel4.Size = new System.Drawing.Size(15, 15);
            this.panel4.TabIndex = 2;
            // 
            // ResumenradioGroup
            // 
            this.ResumenradioGroup.Location = new System.Drawing.Point(23, 22);
            this.ResumenradioGroup.MenuManager = this.RibbonControl;
            this.ResumenradioGroup.Name = "ResumenradioGroup";
            this.ResumenradioGroup.Properties.Appearance.BackColor = System.Drawing.Color.White;
            this.ResumenradioGroup.Properties.Appearance.Options.UseBackColor = true;
            this.ResumenradioGroup.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Correctos"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Solo los tiene el SAT"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Solo los tiene la empresa"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Diferentes en Estatus"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Todos")});
            this.ResumenradioGroup.Size = new System.Drawing.Size(222, 189);
            this.ResumenradioGroup.TabIndex = 4;
            this.ResumenradioGroup.SelectedIndexChanged += new System.EventHandler(this.ResumenradioGroup_SelectedIndexChanged);
            // 
            // panel5
            // 
            this.panel5.BackColor = System.Drawing.Color.Silver;
            this.panel5.Location = new System.Drawing.Point(2, 143);
            this.panel5.Name = "panel5";
            this.panel5.Size = new System.Drawing.Size(15, 17);
            this.panel5.TabIndex = 3;
            // 
            // panel3
            // 
            this.panel3.BackColor = System.Drawing.Color.LightSkyBlue;
            this.panel3.Location = new System.Drawing.Point(2, 108);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(15, 15);
            this.panel3.TabIndex = 1;
            // 
            // panel2
            // 
            this.panel2.BackColor = System.Drawing.Color.White;
            this.panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel2.Location = new System.Drawing.Point(2, 36);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(15, 15);
            this.panel2.TabIndex = 0;
            // 
            // ProveedorescheckEdit
            // 
            this.ProveedorescheckEdit.EditValue = true;
            this.ProveedorescheckEdit.Location = new System.Drawing.Point(12, 117);
            this.ProveedorescheckEdit.MenuManager = this.RibbonControl;
            this.ProveedorescheckEdit.Name = "ProveedorescheckEdit";
            this.ProveedorescheckEdit.Properties.Caption = "Proveedores";
            this.ProveedorescheckEdit.Size = new System.Drawing.Size(258, 20);
            this.ProveedorescheckEdit.StyleController = this.layoutControl1;
            this.ProveedorescheckEdit.TabIndex = 5;
            this.ProveedorescheckEdit.CheckedChanged += new System.EventHandler(this.OrigencheckEdit_CheckedChanged);
            // 
            // SearchSimpleButton
            // 
            this.SearchSimpleButton.Location = new System.Drawing.Point(153, 39);
            this.SearchSimpleButton.Name = "SearchSimpleButton";
            this.SearchSimpleButton.Size = new System.Drawing.Size(101, 22);
            this.SearchSimpleButton.StyleController = this.layoutControl1;
            this.SearchSimpleButton.TabIndex = 3;
            this.SearchSimpleButton.Text = "Buscar";
            this.SearchSimpleButton.Click += new System.EventHandler(this.SearchSimpleButton_Click);
            // 
            // ClientescheckEdit
            // 
            this.ClientescheckEdit.EditValue = true;
            this.ClientescheckEdit.Location = new System.Drawing.Point(12, 93);
            this.ClientescheckEdit.MenuManager = this.RibbonControl;
            this.ClientescheckEdit.Name = "ClientescheckEdit";
            this.ClientescheckEdit.Properties.Caption = "Clientes";
            this.ClientescheckEdit.Size = new System.Drawing.Size(258, 20);
            this.ClientescheckEdit.StyleController = this.layoutControl1;
            this.ClientescheckEdit.TabIndex = 4;
            this.ClientescheckEdit.CheckedChanged += new System.EventHandler(this.OrigencheckEdit_CheckedChanged);
            // 
            // AnioSpinEdit
            // 
            this.AnioSpinEdit.EditValue = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.AnioSpinEdit.Location = new System.Drawing.Point(12, 39);
            this.AnioSpinEdit.Name = "AnioSpinEdit";
            this.AnioSpinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.AnioSpinEdit.Properties.DisplayFormat.FormatString = "{0:F0}";
            this.AnioSpinEdit.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.AnioSpinEdit.Properties.IsFloatValue = false;
            this.AnioSpinEdit.Properties.Mask.EditMask = "F00";
            this.AnioSpinEdit.Size = new System.Drawing.Size(55, 20);
            this.AnioSpinEdit.StyleController = this.layoutControl1;
            this.AnioSpinEdit.TabIndex = 0;
            // 
            // Root
            // 
            this.Root.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.Root.GroupBordersVisible = false;
            this.Root.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1,
            this.emptySpaceItem3,
            this.emptySpaceItem5,
            this.emptySpaceItem6,
            this.layoutControlItem7,
            this.simpleLabelItem1,
            this.simpleLabelItem2,
            this.layoutControlItem2,
            this.layoutControlItem6,
            this.simpleSeparator2,
            this.simpleLabelItem4,
            this.emptySpaceItem1,
            this.simpleSeparator3,
            this.emptySpaceItem2,
            this.layoutControlItem3,
            this.simpleSeparator1,
            this.simpleLabelItem3,
            this.layoutControlItem4,
            this.layoutControlItem5});
            this.Root.Name = "Root";
            this.Root.Size = new System.Drawing.Size(282, 414);
            this.Root.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.AnioSpinEdit;
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 27);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(59, 26);
            this.layoutControlItem1.Text = "Año";
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // emptySpaceItem3
            // 
            this.emptySpaceItem3.AllowHotTrack = false;
            this.emptySpaceItem3.Location = new System.Drawing.Point(0, 53);
            this.emptySpaceItem3.MaxSize = new System.Drawing.Size(262, 10);
            this.emptySpaceItem3.MinSize = new System.Drawing.Size(262, 10);
            this.emptySpaceItem3.Name = "emptySpaceItem3";
            this.emptySpaceItem3.Size = new System.Drawing.Size(262, 10);
            this.emptySpaceItem3.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.emptySpaceItem3.TextSize = new System.Drawing.Size(0, 0);
            // 
            // emptySpaceItem5
            // 
            this.emptySpaceItem5.AllowHotTrack = false;
            this.emptySpaceItem5.Location = new System.Drawing.Point(0, 383);
            this.emptySpaceItem5.Name = "emptySpaceItem5";
            this.emptySpaceItem5.Size = new System.Drawing.Size(262, 10);
            this.emptySpaceItem5.TextSize = new System.Drawing.Size(0, 0);
            // 
            // emptySpaceItem6
            // 
            this.emptySpaceItem6.AllowHotTrack = false;
            this.emptySpaceItem6.Location = new System.Drawing.Point(0, 0);
            this.emptySpaceItem6.Name = "emptySpaceItem6";
            this.emptySpaceItem6.Size = new System.Drawing.Size(262, 10);
            this.emptySpaceItem6.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlItem7
            // 
            this.layoutControlItem7.Control = this.panel1;
            this.layoutControlItem7.Location = new System.Drawing.Point(0, 187);
            this.layoutControlItem7.Name = "layoutControlItem7";
            this.layoutControlItem7.Size = new System.Drawing.Size(262, 196);
            this.layoutControlItem7.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem7.TextVisible = false;
            // 
            // simpleLabelItem1
            // 
            this.simpleLabelItem1.AllowHotTrack = false;
            this.simpleLabelItem1.Location = new System.Drawing.Point(0, 10);
            this.simpleLabelItem1.Name = "simpleLabelItem1";
            this.simpleLabelItem1.Size = new System.Drawing.Size(59, 17);
            this.simpleLabelItem1.Text = "Año";
            this.simpleLabelItem1.TextSize = new System.Drawing.Size(48, 13);
            // 
            // simpleLabelItem2
            // 
            this.simpleLabelItem2.AllowHotTrack = false;
            this.simpleLabelItem2.Location = new System.Drawing.Point(59, 10);
            this.simpleLabelItem2.Name = "simpleLabelItem2";
            this.simpleLabelItem2.Size = new System.Drawing.Size(203, 17);
            this.simpleLabelItem2.Text = "Mes:";
            this.simpleLabelItem2.TextSize = new System.Drawing.Size(48, 13);
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.MonthComboBoxEdit;
            this.layoutControlItem2.Location = new System.Drawing.Point(59, 27);
            this.layoutControlItem2.MinSize = new System.Drawing.Size(54, 24);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(82, 26);
            this.layoutControlItem2.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem2.Text = "Mes:";
            this.layoutControlItem2.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem2.TextVisible = false;
            // 
            // layoutControlItem6
            // 
            this.layoutControlItem6.Control = this.SearchSimpleButton;
            this.layoutControlItem6.Location = new System.Drawing.Point(141, 27);
            this.layoutControlItem6.Name = "layoutControlItem6";
            this.layoutControlItem6.Size = new System.Drawing.Size(105, 26);
            this.layoutControlItem6.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem6.TextVisible = false;
            // 
            // simpleSeparator2
            // 
            this.simpleSeparator2.AllowHotTrack = false;
            this.simpleSeparator2.Location = new System.Drawing.Point(0, 393);
            this.simpleSeparator2.Name = "simpleSeparator2";
            this.simpleSeparator2.Size = new System.Drawing.Size(262, 1);
            // 
            // simpleLabelItem4
            // 
            this.simpleLabelItem4.AllowHotTrack = false;
            this.simpleLabelItem4.Location = new System.Drawing.Point(0, 170);
            this.simpleLabelItem4.Name = "simpleLabelItem4";
            this.simpleLabelItem4.Size = new System.Drawing.Size(262, 17);
            this.simpleLabelItem4.Text = "Resumen:";
            this.simpleLabelItem4.TextSize = new System.Drawing.Size(48, 13);
            // 
            // emptySpaceItem1
            // 
            this.emptySpaceItem1.AllowHotTrack = false;
            this.emptySpaceItem1.Location = new System.Drawing.Point(0, 153);
            this.emptySpaceItem1.MaxSize = new System.Drawing.Size(262, 16);
            this.emptySpaceItem1.MinSize = new System.Drawing.Size(262, 16);
            this.emptySpaceItem1.Name = "emptySpaceItem1";
            this.emptySpaceItem1.Size = new System.Drawing.Size(262, 16);
            this.emptySpaceItem1.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.emptySpaceItem1.TextSize = new System.Drawing.Size(0, 0);
            // 
            // simpleSeparator3
            // 
            this.simpleSeparator3.AllowHotTrack = false;
            this.simpleSeparator3.Location = new System.Drawing.Point(0, 169);
            this.simpleSeparator3.Name = "simpleSeparator3";
            this.simpleSeparator3.Size = new System.Drawing.Size(262, 1);
            // 
            // emptySpaceItem2
            // 
            this.emptySpaceItem2.AllowHotTrack = false;
            this.emptySpaceItem2.Location = new System.Drawing.Point(246, 27);
            this.emptySpaceItem2.Name = "emptySpaceItem2";
            this.emptySpaceItem2.Size = new System.Drawing.Size(16, 26);
            this.emptySpaceItem2.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.ClientescheckEdit;
            this.layoutControlItem3.Location = new System.Drawing.Point(0, 81);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(262, 24);
            this.layoutControlItem3.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem3.TextVisible = false;
            // 
            // simpleSeparator1
            // 
            this.simpleSeparator1.AllowHotTrack = false;
            this.simpleSeparator1.Location = new System.Drawing.Point(0, 63);
            this.simpleSeparator1.Name = "simpleSeparator1";
            this.simpleSeparator1.Size = new System.Drawing.Size(262, 1);
            // 
            // simpleLabelItem3
            // 
            this.simpleLabelItem3.AllowHotTrack = false;
            this.simpleLabelItem3.Location = new System.Drawing.Point(0, 64);
            this.simpleLabelItem3.Name = "simpleLabelItem3";
            this.simpleLabelItem3.Size = new System.Drawing.Size(262, 17);
            this.simpleLabelItem3.Text = "Filtros:";
            this.simpleLabelItem3.TextSize = new System.Drawing.Size(48, 13);
            // 
            // layoutControlItem4
            // 
            this.layoutControlItem4.Control = this.ProveedorescheckEdit;
            this.layoutControlItem4.Location = new System.Drawing.Point(0, 105);
            this.layoutControlItem4.Name = "layoutControlItem4";
            this.layoutControlItem4.Size = new System.Drawing.Size(262, 24);
            this.layoutControlItem4.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem4.TextVisible = false;
            // 
            // layoutControlItem5
            // 
            this.layoutControlItem5.Control = this.NominacheckEdit;
            this.layoutControlItem5.Location = new System.Drawing.Point(0, 129);
            this.layoutControlItem5.Name = "layoutControlItem5";
            this.layoutControlItem5.Size = new System.Drawing.Size(262, 24);
            this.layoutControlItem5.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem5.TextVisible = false;
            // 
            // OrigenLabelControl
            // 
            this.OrigenLabelControl.Location = new System.Drawing.Point(467, 10);
            this.OrigenLabelControl.Name = "OrigenLabelControl";
            this.OrigenLabelControl.Size = new System.Drawing.Size(0, 13);
            this.OrigenLabelControl.TabIndex = 44;
            // 
            // splitContainerControl1
            // 
            this.splitContainerControl1.CollapsePanel = DevExpress.XtraEditors.SplitCollapsePanel.Panel1;
            this.splitContainerControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainerControl1.Location = new System.Drawing.Point(0, 0);
            this.splitContainerControl1.Name = "splitContainerControl1";
            // 
            // splitContainerControl1.Panel1
            // 
            this.splitContainerControl1.Panel1.Controls.Add(this.layoutControl1);
            this.splitContainerControl1.Panel1.Text = "Panel1";
            // 
            // splitContainerControl1.Panel2
            // 
            this.splitContainerControl1.Panel2.Controls.Add(this.tabControl1);
            this.splitContainerControl1.Panel2.Text = "Panel2";
            this.splitContainerControl1.Size = new System.Drawing.Size(1002, 414);
            this.splitContainerControl1.SplitterPosition = 282;
            this.splitContainerControl1.TabIndex = 48;
            // 
            // xANR110016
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
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.NominacheckEdit.Properties)).EndInit();
            this.panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ResumenradioGroup.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProveedorescheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientescheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AnioSpinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Root)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem7)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleLabelItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleLabelItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleSeparator2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleLabelItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleSeparator3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleSeparator1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleLabelItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerControl1)).EndInit();
            this.splitContainerControl1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.TabControl tabControl1;
        private AuditaNET.Controls.CTRL_GeneralAgrupacion ctrL_GeneralAgrupacion;
        private System.Windows.Forms.TabPage tabPage1;
        /// <summary>
        /// Its DataSource holds the DataTable sent with LOADGRID, which GetTotals reads back.
        /// </summary>
        private DevExpress.XtraGrid.GridControl gridControl1;
        /// <summary>
        /// Its DataSource is cast to DataView by the filter handlers, whose RowFilter then narrows
        /// the visible rows.
        /// </summary>
        private DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        private DevExpress.XtraGrid.Columns.GridColumn OrigengridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoComprobantegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SeriegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FoliogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaFacturaciongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TotalgridColumn;
        /// <summary>
        /// Read together with EstatusEmpresagridColumn by gridView1_RowStyle to pick the row
        /// colour.
        /// </summary>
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
        private System.Windows.Forms.Panel panel5;
        private DevExpress.XtraEditors.LabelControl OrigenLabelControl;
        /// <summary>
        /// Wait form used only by the PDF download; the other long steps use Splash.
        /// </summary>
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;
        /// <summary>
        /// Enabled and checked only when permission flag 5 is set.
        /// </summary>
        private DevExpress.XtraEditors.CheckEdit NominacheckEdit;
        private DevExpress.XtraEditors.CheckEdit ProveedorescheckEdit;
        private DevExpress.XtraEditors.CheckEdit ClientescheckEdit;
        private DevExpress.XtraBars.BarButtonItem DownloadPDFBarButtonItem;
        private DevExpress.XtraEditors.SplitContainerControl splitContainerControl1;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup Root;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem5;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem6;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem7;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem3;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem5;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem6;
        /// <summary>
        /// SelectedIndex picks the status filter; the search button and the origin boxes reset it
        /// to 4.
        /// </summary>
        private DevExpress.XtraEditors.RadioGroup ResumenradioGroup;
        private DevExpress.XtraLayout.SimpleLabelItem simpleLabelItem1;
        private DevExpress.XtraLayout.SimpleLabelItem simpleLabelItem2;
        private DevExpress.XtraLayout.SimpleSeparator simpleSeparator1;
        private DevExpress.XtraLayout.SimpleLabelItem simpleLabelItem3;
        private DevExpress.XtraLayout.SimpleSeparator simpleSeparator2;
        private DevExpress.XtraLayout.SimpleLabelItem simpleLabelItem4;
        private DevExpress.XtraLayout.SimpleSeparator simpleSeparator3;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem2;

        #endregion 
    }
}
