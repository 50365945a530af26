/*
 * Audits a month of comprobantes by loading a table in which each row carries an EstatusSAT and an
 * EstatusEmpresa value, then lets the user filter, count, colour, view, print and download those
 * rows. Loading and radio filtering run on threads started through CallBack; those threads touch
 * no control and instead fire StepCustom messages (LOADGRID, WAITGRID, SETFILTER, GETTOTALS and
 * others) that EventCallBackGral turns into UI actions. The shared bEnableEvents flag is lowered
 * while an action runs and raised again in a finally block or by a NOWAITGRID or FINALLY message,
 * so clicks made in between are ignored. Permission flags decide which origin boxes are usable and
 * which rows get RFC and RazonSocial replaced by "*****", and every view, print and download
 * action refuses such rows. The Load handler must run first, because it creates CallBack, Splash,
 * the check-box selector and GeneralConfigInfo, which the other handlers use without null checks.
 */
#region Using Directives

using System;
using System.Collections;
using System.Data;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;

using ClosedXML.Excel;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.WinForms.eBook;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using CrystalDecisions.CrystalReports.Engine;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.EVRERA.Classes;
using CrystalDecisions.Shared;
using System.Threading;
using System.Text.RegularExpressions;
using DevExpress.XtraSplashScreen;
using LORVAVEX.EVRERA.Controls;
using System.Data.SqlClient;
using System.IO.Compression;
using ConnectorSATCore;

#endregion

namespace AuditaNET.Forms
{
    public partial class xANR110314 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        CLS_gMaestraBAL m_gMaestraBAL;

        #region Atributtes

        /// <summary>
        /// Created in the Load handler; background methods report through FireEvent and
        /// EventCallBackGral handles each message by its StepCustom text.
        /// </summary>
        LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack CallBack;
        /// <summary>
        /// Shown on WAITGRID and hidden on NOWAITGRID and FINALLY, so the wait message covers the
        /// whole time a background step runs.
        /// </summary>
        LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash Splash;
        /// <summary>
        /// Check-box selector over gridView1. The view, print and download actions read its ticked
        /// rows, not the focused row, and most of them clear the ticks in their finally block.
        /// </summary>
        private LORVAVEX.MINETRA.WinForms.Common.GridCheckBoxRowSelector TempGridCheckMarkSelection;
        /// <summary>
        /// Read once at load: TipoFecha picks the date the query filters by, and FormatOutputName
        /// shapes the names of downloaded XML files.
        /// </summary>
        CLS_GeneralConfig_Info GeneralConfigInfo;
        /// <summary>
        /// Only builds the controls. Data, permissions and the callback are set up later in the
        /// Load handler.
        /// </summary>
        public xANR110314()
        {
            InitializeComponent();
        }

        public Int32 SesionId { get; set; }

        public bool m_IsCancelledVisible { get; set; }
        #endregion

        #region Methods

        /// <summary>
        /// Preselects the current year and month. SelectedIndex is zero-based, so April (month 4)
        /// becomes index 3, and SearchSimpleButton_Click adds 1 to turn it back into 4.
        /// </summary>
        private void loadActualDate()
        {            
            AnioSpinEdit.EditValue = DateTime.Now.Year;            
            MonthComboBoxEdit.SelectedIndex = DateTime.Now.Month -1;

            bEnableEvents = true;

            // The flag is left lowered on return. The Load handler raises it again in its finally
            // block, so nothing that happens during setup fires the handlers.
            bEnableEvents = false; 
        }

        /// <summary>
        /// Runs on the thread started by SearchSimpleButton_Click and reads only its arguments.
        /// Order: clear the grid, show the wait splash, run the stored procedure, mask rows the
        /// user may not see, load the table, hide the splash, clear the ticks and recount the
        /// totals. On an exception it hides the splash and shows the message. The finally block
        /// always blanks the status text.
        /// </summary>
        private void LoadCFDIs(int anio, int mes, string _origen, string TipoFecha)
        {
            try
            {
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo
                {
                    StepCustom = "PROGRAMMESSAGE",
                    MssgGral = "Obteniendo los datos de comprobantes..."
                });

                // A null table empties the grid first, so rows from an earlier search do not stay
                // visible, or get ticked, while the new query runs.
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo
                {
                    StepCustom = "LOADGRID",
                    TableValue = null,
                });

                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo
                {
                    StepCustom = "WAITGRID",
                    StrValue = "Obteniendo los datos de comprobantes..."
                });

                Hashtable hstXML = new Hashtable();

                hstXML.Add("@ANIO", anio);
                hstXML.Add("@MES", mes);

                // Sends 1 only when the configured TipoFecha is exactly "Fecha de Timbrado". Any
                // other text, including an empty one, sends 0.
                hstXML.Add("@PORFECHATIMBRADO", TipoFecha == "Fecha de Timbrado" ? 1 : 0);

                // Receives the quoted, comma-separated list built in LoadUserPermissions, for
                // example "'Clientes','Proveedores'".
                hstXML.Add("@ORIGEN", _origen);

                // The last argument, 900, is the timeout value passed to the helper along with the
                // system connection string.
                DataTable dtComprobantes = LORVAVEX.EVRERA.DataAccess.SqlHelper
                    .GetTableFromStoredProcedure("usp_RPT_AUDITANET_AUDITORIACONIMPUESTOS", hstXML,
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString, 900);

                LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL permission =
                    new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL();

                // Flags are read by position. Here 0, 1 and 2 decide masking for Clientes,
                // Proveedores and Recibos de Nómina rows, and a null result masks nothing.
                CLS_PERMISOS per = permission.GetUserPermissionsOverAuditaNet();
                if (per != null)
                {
                    // The row loop runs only when at least one of the three flags is false. With
                    // all three true the table is used as returned.
                    if (!per[0] ||
                        !per[1] ||
                        !per[2])
                    {
                        foreach (DataRow dr in dtComprobantes.Rows)
                        {
                            string origen = dr["Origen"].ToString();

                            if (!per[0] &&
                                origen == "Clientes")
                            {
                                // The masking writes into the DataTable itself. Later actions spot
                                // protected rows by comparing RFC with this exact text, so the two
                                // must be changed together.
                                dr["RFC"] = "*****";
                                dr["RazonSocial"] = "*****";

                            }

                            if (!per[1] &&
                                origen == "Proveedores")
                            {
                                dr["RFC"] = "*****";
                                dr["RazonSocial"] = "*****";
                            }

                            if (!per[2] &&
                                origen == "Recibos de Nómina")
                            {
                                dr["RFC"] = "*****";
                                dr["RazonSocial"] = "*****";
                            }
                        }
                    }
                }
                
                // With no permission object, or with both per[5] and per[2] false, rows whose
                // Origen is Recibos de Nómina are dropped before loading.
                if (per == null || (!per[5] && !per[2]))
                {
                    DataRow[] rows = dtComprobantes.Select("Origen<>'Recibos de Nómina'");
                    // CopyToDataTable throws on an empty row set, so when only payroll rows came
                    // back nothing is loaded and the grid stays empty from the earlier null
                    // LOADGRID.
                    if (rows.Length > 0)
                    {
                        CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo
                        {
                            StepCustom = "LOADGRID",
                            TableValue = rows.CopyToDataTable(),
                        });
                    }
                }
                else
                {
                    CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo
                    {
                        StepCustom = "LOADGRID",
                        TableValue = dtComprobantes,
                    });
                }

                // Raises bEnableEvents and hides the splash, ending the lock that WAITGRID set.
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo
                {
                    StepCustom = "NOWAITGRID"
                });

                // Ticks may still point at rows of the previous table, so they are cleared once
                // the new data is in place.
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo
                {
                    StepCustom = "CLEARSELECTION"
                });

                // Totals are recounted only when one of per[0], per[1], per[2] or per[5] is true.
                // Otherwise, and when per is null, the labels keep their earlier values.
                if (per != null && (per[0] 
                    || per[1] 
                    || per[2] 
                    || per[5]))
                {
                    CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo
                    {
                        StepCustom = "GETTOTALS"
                    });
                }
            }
            catch (Exception ex)
            {
                // The splash is hidden before the message box so it does not cover the error, and
                // hiding it also raises bEnableEvents again.
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo
                {
                    StepCustom = "NOWAITGRID"
                });

                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWMSSG",
                    MssgGral = ex.Message
                });
            }
            finally
            {
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo
                {
                    StepCustom = "PROGRAMMESSAGE",
                    MssgGral = string.Empty
                });
            }
        }

        /// <summary>
        /// Turns the layout text into UTF-8 bytes in a memory stream, positions it at the start and
        /// lets the grid view restore its layout from that stream.
        /// </summary>
        private void restoreFromStream(string resource, DevExpress.XtraGrid.Views.Grid.GridView view)
        {
            System.IO.Stream strm = new System.IO.MemoryStream(System.Text.Encoding.UTF8.GetBytes(resource));
            strm.Seek(0, System.IO.SeekOrigin.Begin);

            view.RestoreLayoutFromStream(strm);
        }

        private void GetTotals()
        {
            // LOADGRID stores a DataTable as DataSource, so this cast holds. A null source means
            // no search has loaded data yet.
            DataTable dt = (DataTable)this.gridControl1.DataSource;

            // With no table or no rows the labels keep whatever they showed before; they are not
            // reset to 0.
            if (dt != null && dt.Rows.Count > 0)
            {
                // Counting the filtered copy rather than the view means a radio row filter does
                // not change these numbers; only the origin boxes do.
                DataTable _dtTemp1 = GetComprobantesFiltrados(dt);

                // Each Compute result is checked for null and DBNull before conversion. The {0:N0}
                // format adds group separators, so 1234 is shown as 1,234.
                object oCorrectos = _dtTemp1.Compute("count(uuid)", "EstatusSAT = EstatusEmpresa");

                if (oCorrectos != null && oCorrectos != System.DBNull.Value)
                    this.CorrectoslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(oCorrectos));


                object oSolosSAT = _dtTemp1.Compute("Count(uuid)", "EstatusSAT is not null and EstatusEmpresa is null");

                if (oSolosSAT != null && oSolosSAT != System.DBNull.Value)
                    this.SoloSATlabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(oSolosSAT));


                object oSoloEmpresa = _dtTemp1.Compute("Count(uuid)", "EstatusSAT is null and EstatusEmpresa is not null");

                if (oSoloEmpresa != null && oSoloEmpresa != System.DBNull.Value)
                    this.SoloEmpresalabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(oSoloEmpresa));


                object oDiferentes = _dtTemp1.Compute("Count(uuid)", "EstatusSAT is not null and EstatusEmpresa is not null and EstatusSAT <> EstatusEmpresa");

                if (oDiferentes != null && oDiferentes != System.DBNull.Value)
                    this.DiferenteslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(oDiferentes));

                // An empty filter counts every row of the filtered copy.
                object oTodos = _dtTemp1.Compute("Count(uuid)", "");

                if (oTodos != null && oTodos != System.DBNull.Value)
                    this.TodoslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(oTodos));

                // The copy exists only for these counts and is released once they are done.
                _dtTemp1.Dispose();
            }
        }

        private void LoadUserPermissions()
        {
            try
            {
                LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL permission =
                    new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL();

                CLS_PERMISOS per = permission.GetUserPermissionsOverAuditaNet();
                if (per != null)
                {
                    // Unticking raises CheckedChanged, but bEnableEvents is false during Load, so
                    // OrigencheckEdit_CheckedChanged returns at once.
                    if (!per[0])
                    {
                        this.ClientescheckEdit.Checked = false;
                        this.ClientescheckEdit.Enabled = false;
                    }

                    if (!per[1])
                    {
                        this.ProveedorescheckEdit.Checked = false;
                        this.ProveedorescheckEdit.Enabled = false;
                    }

                    if (!per[5])
                    {
                        this.NominacheckEdit.Checked = false;
                        this.NominacheckEdit.Enabled = false;
                    }

                    if (per[0])
                    {
                        // The label starts empty, so the first entry gets no leading comma and
                        // every later one does.
                        this.OrigenLabelControl.Text += this.OrigenLabelControl.Text != string.Empty ? ",'Clientes'" : "'Clientes'";
                    }

                    if (per[1])
                    {
                        this.OrigenLabelControl.Text += this.OrigenLabelControl.Text != string.Empty ? ",'Proveedores'" : "'Proveedores'";
                    }

                    if (per[5])
                    {
                        this.OrigenLabelControl.Text += this.OrigenLabelControl.Text != string.Empty ? ",'Recibos de Nómina'" : "'Recibos de Nómina'";
                    }
                }
            }
            catch (Exception ex)
            {
                // A failure leaves the boxes and the origin list as far as they had been set, and
                // the form keeps loading.
                MessageBox.Show(string.Format("LoadUserPermissions: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Same five counts as GetTotals, but only for UUIDs listed in UUIDProce and over the whole
        /// table, with no origin filter. UUIDProce goes inside an IN (...) clause, so it must
        /// already be a comma-separated list of quoted values such as "'u1','u2'".
        /// </summary>
        private void GetTotalesSeleccionados(string UUIDProce)
        {
            try
            {
                if (TempGridCheckMarkSelection.SelectedCount > 0)
                {
                    DataTable dt = (DataTable)this.gridControl1.DataSource;
                    // The cast assumes the DataTable stored by LOADGRID, as in GetTotals.
                    object oCorrectos = dt.Compute("count(uuid)",
                        string.Format("EstatusSAT = EstatusEmpresa and UUID in ({0})", UUIDProce));

                    if (oCorrectos != null && oCorrectos != System.DBNull.Value)
                        this.CorrectoslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(oCorrectos));

                    object oSolosSAT = dt.Compute("Count(uuid)",
                        string.Format("EstatusSAT is not null and EstatusEmpresa is null and UUID in ({0})", UUIDProce));

                    if (oSolosSAT != null && oSolosSAT != System.DBNull.Value)
                        this.SoloSATlabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(oSolosSAT));

                    object oSoloEmpresa = dt.Compute("Count(uuid)",
                        string.Format("EstatusSAT is null and EstatusEmpresa is not null and UUID in ({0})", UUIDProce));

                    if (oSoloEmpresa != null && oSoloEmpresa != System.DBNull.Value)
                        this.SoloEmpresalabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(oSoloEmpresa));

                    object oDiferentes = dt.Compute("Count(uuid)",
                        string.Format("EstatusSAT is not null and EstatusEmpresa is not null and EstatusSAT <> EstatusEmpresa and UUID in ({0})", UUIDProce));

                    if (oDiferentes != null && oDiferentes != System.DBNull.Value)
                        this.DiferenteslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(oDiferentes));

                    object oTodos = dt.Compute("Count(uuid)",
                        string.Format("UUID in ({0})", UUIDProce));

                    if (oTodos != null && oTodos != System.DBNull.Value)
                        this.TodoslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(oTodos));
                }
                else
                {
                    ResumenradioGroup.SelectedIndex = 4;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información",
                    MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Builds a table with the same columns, because Clone copies only the schema, and fills it
        /// with the rows of each ticked origin in turn. Rows whose Origen matches none of the three
        /// names are never included. With every box unticked the result is empty and all counts
        /// become 0.
        /// </summary>
        private DataTable GetComprobantesFiltrados(DataTable dtComprobantes)
        {
            DataTable _dtTemp1 = dtComprobantes.Clone();

            if (this.ClientescheckEdit.Checked)
            {
                DataRow[] rows = dtComprobantes.Select("Origen = 'Clientes'");
                if (rows != null && rows.Length > 0)
                {
                    // The Length check keeps CopyToDataTable from being called with no rows. The
                    // overload used here appends to the existing table instead of creating a new
                    // one.
                    rows.CopyToDataTable(_dtTemp1, LoadOption.PreserveChanges);
                }
            }

            if (this.ProveedorescheckEdit.Checked)
            {
                DataRow[] rows = dtComprobantes.Select("Origen = 'Proveedores'");
                if (rows != null && rows.Length > 0)
                {
                    rows.CopyToDataTable(_dtTemp1, LoadOption.PreserveChanges);
                }
            }

            if (this.NominacheckEdit.Checked)
            {
                DataRow[] rows = dtComprobantes.Select("Origen = 'Recibos de Nómina'");
                if (rows != null && rows.Length > 0)
                {
                    rows.CopyToDataTable(_dtTemp1, LoadOption.PreserveChanges);
                }
            }

            return _dtTemp1;
        }

        private void getResumenRadioGroup(DataView dgvSource, int RadioButtonOption)
        {
            try
            {
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo
                {
                    StepCustom = "PROGRAMMESSAGE",
                    StrValue = "Guardando los datos modificados..."
                });

                if (dgvSource != null)
                {
                    // Checks the underlying table's row count rather than the visible rows, so a
                    // view already filtered down to nothing can still get a new filter.
                    if (dgvSource.Table.Rows.Count > 0)
                    {
                        CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo
                        {
                            StepCustom = "WAITGRID",
                            StrValue = "Filtrando los datos..."
                        });

                        switch (RadioButtonOption)
                        {
                            case 0:
                                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo
                                {
                                    StepCustom = "SETFILTER",
                                    StrValue = "EstatusSAT = EstatusEmpresa",
                                });

                                break;
                            case 1:
                                // Matches every row whose EstatusEmpresa is null, whatever its
                                // EstatusSAT holds.
                                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo
                                {
                                    StepCustom = "SETFILTER",
                                    StrValue = "EstatusEmpresa is null",
                                });

                                break;
                            case 2:
                                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo
                                {
                                    StepCustom = "SETFILTER",
                                    StrValue = "EstatusSAT is null",
                                });

                                break;
                            case 3:
                                // Both values must be present and unequal; rows with a missing
                                // side belong to options 1 and 2 instead.
                                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo
                                {
                                    StepCustom = "SETFILTER",
                                    StrValue = "EstatusEmpresa is not null and EstatusSAT is not null and EstatusEmpresa <> EstatusSAT",
                                });
                                break;
                            case 4:
                            default:
                                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo
                                {
                                    StepCustom = "SETFILTER",
                                    StrValue = "",
                                });
                                break;
                        }

                        // Ticks on rows that the new filter hides are removed, so no action works
                        // on rows the user can no longer see.
                        CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo
                        {
                            StepCustom = "CLEARSELECTION",
                        });

                        CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo()
                        {
                            StepCustom = "GETTOTALS"
                        });
                    }
                }
            }
            catch (Exception ex)
            {
                // The message box shows the stack trace along with the message.
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    StrValue = ex.Message + Environment.NewLine + ex.StackTrace
                });
            }
            finally
            {
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo()
                {
                    StepCustom = "FINALLY",
                });
            }
        }

        #endregion

        #region Events Forms
        /// <summary>
        /// Runs once with events lowered, so setting the year, month and origin boxes fires no
        /// handlers. It raises the flag in its finally block even after an error. CallBack is
        /// created and subscribed last, so an exception earlier in the block leaves it unset.
        /// </summary>
        private void xANR110012_Load(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    // The splash is attached to this form and is later shown by WAITGRID messages.
                    Splash = new LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash(this,
                            LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash.eLoadingType.eBook,
                            DevExpress.Utils.HorzAlignment.Default);

                    //Setup toolbar captions
                    FormNameBarStaticItem.Caption = this.Name;

                    SetProgramMessage("Cargando información");

                    CLS_GeneralConfig_BAL GeneralConfigBAL =
                        new CLS_GeneralConfig_BAL();
                    GeneralConfigInfo = GeneralConfigBAL.GetGeneralConfigInfo();

                    loadActualDate();

                    // Must exist before any data is loaded: CLEARSELECTION and every action
                    // handler read it.
                    TempGridCheckMarkSelection = new LORVAVEX.MINETRA.WinForms.Common.GridCheckBoxRowSelector(this.gridView1);

                    LoadUserPermissions();

                    CallBack = new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack();
                    // This subscription routes every FireEvent from LoadCFDIs and
                    // getResumenRadioGroup to EventCallBackGral.
                    CallBack.GralCallBack += new EventHandler<LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponse>(EventCallBackGral);
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información",
                        MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    // Raised here rather than earlier so that nothing set during loading triggers
                    // a handler.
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
                    // A year of 2010 or earlier is rejected before any query runs.
                    if (Convert.ToInt32(AnioSpinEdit.EditValue) < 2011)
                        throw new Exception("Debe establecer un año superior al 2010");

                    if (string.IsNullOrEmpty(MonthComboBoxEdit.SelectedItem.ToString()))
                        throw new Exception("Debe establecer un mes");

                    // When the index changes, this runs the radio handler, which clears any radio
                    // filter on the current view before new data arrives.
                    this.ResumenradioGroup.SelectedIndex = 4;

                    int anio = Convert.ToInt32(AnioSpinEdit.EditValue);
                    int mes = this.MonthComboBoxEdit.SelectedIndex + 1;
                    string origen = this.OrigenLabelControl.Text;
                    string TipoFecha = GeneralConfigInfo.TipoFecha;

                    // RunMethod starts LoadCFDIs on the new thread. Its progress arrives only as
                    // callback messages.
                    CallBack.RunMethod(new Thread(() => LoadCFDIs(anio, mes, origen, TipoFecha)));

                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información",
                        MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
        }

        /// <summary>
        /// Dispatches background messages by their StepCustom text; unknown texts and a null
        /// Response do nothing. The texts must match those used in LoadCFDIs and
        /// getResumenRadioGroup exactly, since a misspelt step is silently ignored.
        /// </summary>
        private void EventCallBackGral(object sender, LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponse e)
        {
            if (e.Response != null)
            {
                switch (e.Response.StepCustom)
                {
                    case "LOADGRID":
                        // A null TableValue clears the grid, and a table replaces the grid's data.
                        this.gridControl1.DataSource = e.Response.TableValue;
                        break;
                    case "WAITGRID":
                        // Lowers the flag, so clicks made while data loads are ignored until
                        // NOWAITGRID or FINALLY raises it.
                        this.bEnableEvents = false;
                        Splash.Show("Espere un momento", e.Response.StrValue);
                        break;
                    case "NOWAITGRID":
                        this.bEnableEvents = true;
                        Splash.Visible = false;
                        break;
                    case "CLEARSELECTION":
                        this.TempGridCheckMarkSelection.ClearSelection();
                        break;
                    case "PROGRAMMESSAGE":
                        this.SetProgramMessage(e.Response.MssgGral);
                        break;
                    case "SHOWMSSG":
                        this.SetProgramMessage(e.Response.MssgGral);
                        MessageBox.Show(e.Response.MssgGral, "Información",
                        MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                    case "GETTOTALS":
                        this.GetTotals();
                        break;
                    case "GETDATAVIEW":
                        dtRadioOption = (DataView)e.Response.Obj;
                        break;
                    case "SETFILTER":
                        // dtRadioOption is the DataView taken from gridView1.DataSource.
                        // OrigencheckEdit_CheckedChanged sets RowFilter on that same view, so a
                        // radio filter and an origin filter replace each other rather than
                        // combine.
                        dtRadioOption.RowFilter = e.Response.StrValue;
                        break;
                    case "ERROR":
                        MessageBox.Show(e.Response.StrValue, "Información",
                        MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                    case "FINALLY":
                        // Sent after every radio filter run, and it also releases the flag when an
                        // error occurred.
                        this.bEnableEvents = true;
                        if (Splash != null)
                            Splash.Visible = false;

                        this.Cursor = Cursors.Default;
                        this.SetProgramMessage("");
                        break;
                }
            }
        }
        #endregion

        #region UC Events
        /// <summary>
        /// Toggles the grid's find panel, so one button both opens and closes the search box.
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
            // Opens the grid's print preview directly, without any background step.
            this.gridView1.ShowPrintPreview();
        }

        private void ExcelbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {            
            // Passes the grid control to the shared export helper, which exports it to Excel and
            // opens the file.
            LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(this.gridControl1);
        }

        /// <summary>
        /// Prints every ticked row in one report. It stops if any row is masked or if origins
        /// differ, picks the report from the first row, passes all IdgMaestra values as one
        /// comma-separated criterion and inserts a QR image per row first. Example: rows with ids
        /// 15 and 22 give the criterion "15,22". The inner finally deletes the QR images even when
        /// PerformReport throws.
        /// </summary>
        private void RPTbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;

                try
                {
                    if (TempGridCheckMarkSelection != null &&
                    TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        string _origen = null;
                        //Obtenemos el reporte de comprobantes
                        CLS_ReportBAL ReportBAL = new CLS_ReportBAL();
                        CLS_ReportInfo ReportInfo;

                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            DataRowView View = ((DataRowView)
                                TempGridCheckMarkSelection.GetSelectedRow(i));

                            // The return exits early, but the outer finally still clears the ticks
                            // and restores the flag and cursor.
                            if (View["RFC"].ToString() == "*****")
                            {
                                MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.", "Importante"
                                    , MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                return;
                            }

                            if (string.IsNullOrEmpty(_origen))
                                _origen = View["Origen"].ToString();
                            else
                            {
                                // Origins are compared case-insensitively.
                                if (string.Compare(_origen, View["Origen"].ToString(), true) != 0)
                                {
                                    MessageBox.Show("Unicamente debe seleccionar comprobantes del mismo origen.",
                                        "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                    return;
                                }
                            }
                        }

                        CLS_gMaestraInfo gMaestraInfo = null;
                        DataRowView viewRow = ((DataRowView)
                                TempGridCheckMarkSelection.GetSelectedRow(0));

                        // Only the first ticked row decides between the SAT-side report names held
                        // in the fields and the names GetRecibos and GetComprobantes. Later rows
                        // share its origin but may come from either side.
                        if (!string.IsNullOrEmpty(viewRow["EstatusSAT"].ToString()))
                        {
                            CLS_gMaestraSAT_BAL gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                            gMaestraInfo = gMaestraSAT_BAL.GetEntityObjects(Convert.ToInt32(viewRow["IdgMaestra"]));
                            if (string.Equals(gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                            {
                                ReportInfo = ReportBAL.GetReport(ReportNamegRecibos);
                            }
                            else
                            {
                                ReportInfo = ReportBAL.GetReport(ReportNamegComprobante);
                            }
                        }
                        else
                        {
                            gMaestraInfo = new CLS_gMaestraBAL().GetEntityObjects(Convert.ToInt32(viewRow["IdgMaestra"]));
                            if (string.Equals(gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                            {
                                ReportInfo = ReportBAL.GetReport("GetRecibos");
                            }
                            else
                            {
                                ReportInfo = ReportBAL.GetReport("GetComprobantes");
                            }
                        }

                        if (ReportInfo == null)
                        {
                            // An unknown report name leads to this exception, which the outer
                            // catch shows as a message.
                            throw new Exception("No se ha encontrado el reporte.");
                        }

                        //Agregamos los criterios correspondientes
                        ArrayList Criteria = new ArrayList();

                        string gMaestraIds = string.Empty;
                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            DataRowView View = ((DataRowView)
                                TempGridCheckMarkSelection.GetSelectedRow(i));

                            // Appends ids in tick order, with a comma only after the first one.
                            gMaestraIds = string.IsNullOrEmpty(gMaestraIds) ? View["IdgMaestra"].ToString() :
                                string.Format("{0},{1}", gMaestraIds, View["IdgMaestra"].ToString());
                        }

                        Criteria.Add(gMaestraIds);

                        CLS_QRCodeBAL qrBAL = new CLS_QRCodeBAL();
                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            DataRowView qrRow = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i);
                            // Each row is reloaded from the side its own EstatusSAT points to: an
                            // empty value means the CLS_gMaestraBAL side.
                            gMaestraInfo = string.IsNullOrEmpty(qrRow["EstatusSAT"].ToString()) ?
                                new CLS_gMaestraBAL().GetEntityObjects(Convert.ToInt32(qrRow["IdgMaestra"])) :
                                new CLS_gMaestraSAT_BAL().GetEntityObjects(Convert.ToInt32(qrRow["IdgMaestra"]));
                            CLS_gComprobanteInfo compInfo = new CLS_gComprobanteInfo();
                            // The comprobante record is read through CLS_gComproanteSAT_BAL for
                            // both sides, and a QR image is inserted only when it is found.
                            compInfo = ((CLS_gComprobanteBAL)(new CLS_gComproanteSAT_BAL())).GetEntityObject(gMaestraInfo.ID);
                            if (compInfo != null)
                            {
                                // The QR image is stored under key 99 for every document, so the
                                // report can print it. It is removed again after the report is
                                // performed.
                                qrBAL.BuildAndInsertQRCode(
                                99,
                                gMaestraInfo.ID,
                                gMaestraInfo.Total,
                                gMaestraInfo.TipoDeCambio,
                                gMaestraInfo.VersionCFDI,
                                compInfo.SelloCFD,
                                gMaestraInfo.RFCEmisor,
                                gMaestraInfo.RFCReceptor,
                                gMaestraInfo.uuid,
                                2);
                            }
                        }
                       
                        //Imprimimos el documento en cuestión
                        CLS_Report Report = new CLS_Report();
                        Report.connectionString = CONFIG.SystemConnectionString;
                        try
                        {
                            Report.PerformReport(ReportInfo.Id, Criteria, 0);
                        }
                        finally
                        {
                            // Runs whether or not the report succeeded, and removes the key-99 QR
                            // entry for every ticked row.
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                qrBAL.DeleteQRCode(99, Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i))["IdgMaestra"]));
                            }
                        }
                    }


                }
                catch (Exception EDBUG)
                {
                    MessageBox.Show(EDBUG.Message, "Información",
                        MessageBoxButtons.OK, MessageBoxIcon.Information);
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
        /// Shows only the first ticked row, in an xANV100010 dialog that the using block disposes
        /// afterwards. Masked rows get a message instead. The entity comes from the side chosen by
        /// EstatusSAT, and when its uuid is longer than 36 characters, the length of a hyphenated
        /// UUID text, the XML is taken from GetGenericXML instead.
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
                        CLS_gMaestraInfo gMaestraInfo = null;

                        DataRowView viewRow = ((DataRowView)
                            TempGridCheckMarkSelection.GetSelectedRow(0));

                        // Protected rows are recognised by the exact mask text LoadCFDIs wrote
                        // into RFC.
                        if (viewRow["RFC"].ToString() != "*****")
                        {
                            if (!string.IsNullOrEmpty(viewRow["EstatusSAT"].ToString()))
                            {

                                CLS_gMaestraSAT_BAL gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();

                                gMaestraInfo = gMaestraSAT_BAL
                                    .GetEntityObjects(Convert.ToInt32(viewRow["IdgMaestra"]));

                                // Only uuids longer than 36 characters take this path; the others
                                // keep the XML loaded with the entity.
                                if (gMaestraInfo.uuid.Length > 36)
                                {
                                    gMaestraInfo.XML = gMaestraSAT_BAL.GetGenericXML(gMaestraInfo.uuid);
                                }
                            }
                            else
                            {
                                CLS_gMaestraBAL gMaestraBAL = new CLS_gMaestraBAL();

                                gMaestraInfo = gMaestraBAL
                                .GetEntityObjects(Convert.ToInt32(viewRow["IdgMaestra"]));

                                if (gMaestraInfo.uuid.Length > 36)
                                {
                                    gMaestraInfo.XML = gMaestraBAL.GetGenericXML(gMaestraInfo.uuid);
                                }
                            }

                            if (gMaestraInfo != null)
                            {
                                using (xANV100010 x = new xANV100010())
                                {
                                    x.gMaestraInfo = gMaestraInfo;
                                    x.ShowDialog();
                                }
                            }

                        }
                        else
                        {
                            MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado."
                                , "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }
                }
                catch (Exception EDBUG)
                {
                    MessageBox.Show(EDBUG.Message, "Información",
                        MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {

                    // Ticks are cleared even when the dialog was not shown, so the user must tick
                    // again for the next action.
                    TempGridCheckMarkSelection.ClearSelection();

                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        private void gridView1_RowCellStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs e)
        {
        }

        /// <summary>
        /// Colours rows to match the legend squares beside the radio items: LightSkyBlue when
        /// EstatusSAT is empty, SpringGreen when EstatusEmpresa is empty, Silver when both exist
        /// and differ. Rows with equal values keep the default colour, which matches the white
        /// square.
        /// </summary>
        private void gridView1_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e)
        {
            try
            {
                // Negative handles are group rows, which have no cell values to compare.
                if (e.RowHandle >= 0)
                {
                    // EstatusSAT is tested first, so a row with both values empty is coloured
                    // LightSkyBlue.
                    if (string.IsNullOrEmpty(this.gridView1.GetRowCellValue(e.RowHandle, EstatusSATgridColumn).ToString().Trim()))
                    {
                        e.Appearance.BackColor = System.Drawing.Color.LightSkyBlue;
                    }
                    else if (string.IsNullOrEmpty(this.gridView1.GetRowCellValue(e.RowHandle, EstatusEmpresagridColumn).ToString().Trim()))
                    {
                        e.Appearance.BackColor = System.Drawing.Color.SpringGreen;
                    }
                    else if (string.Compare(this.gridView1.GetRowCellValue(e.RowHandle, EstatusEmpresagridColumn).ToString(), this.gridView1.GetRowCellValue(e.RowHandle, EstatusSATgridColumn).ToString(), true) != 0)
                    {
                        e.Appearance.BackColor = System.Drawing.Color.Silver;
                    }
                }
            }
            catch (Exception)
            { }
        }

        /// <summary>
        /// Writes each ticked row's XML into a chosen folder and logs each write. Whitespace
        /// between tags is removed first, so "&lt;a&gt;\n  &lt;b/&gt;" becomes
        /// "&lt;a&gt;&lt;b/&gt;". A masked row stops the loop at once, and files written for
        /// earlier rows stay in the folder. The file name comes from GetMaestraOutputFileName with
        /// the configured FormatOutputName.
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
                        FolderBrowserDialog FolderD = new FolderBrowserDialog();
                        // The dialog result is not checked; an empty SelectedPath is the only sign
                        // of a cancel.
                        FolderD.ShowDialog();

                        if (!string.IsNullOrEmpty(FolderD.SelectedPath))
                        {
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                CLS_gMaestraInfo gMaestraInfo = null;
                                DataRowView View = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i));

                                if (View["RFC"].ToString() == "*****")
                                {
                                    MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.",
                                    "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                    return;
                                }

                                string outputFileName = string.Empty;

                                if (!string.IsNullOrEmpty(View["EstatusSAT"].ToString()))
                                {
                                    CLS_gMaestraSAT_BAL gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();

                                    gMaestraInfo = gMaestraSAT_BAL
                                    .GetEntityObjects(Convert.ToInt32(View["IdgMaestra"]));

                                    if (gMaestraInfo.uuid.Length > 36)
                                    {
                                        gMaestraInfo.XML = gMaestraSAT_BAL.GetGenericXML(gMaestraInfo.uuid);
                                    }

                                    outputFileName = gMaestraSAT_BAL
                                        .GetMaestraOutputFileName(gMaestraInfo, GeneralConfigInfo.FormatOutputName);
                                }
                                else
                                {
                                    CLS_gMaestraBAL gMaestraBAL = new CLS_gMaestraBAL();

                                    gMaestraInfo = gMaestraBAL.GetEntityObjects(Convert.ToInt32(View["IdgMaestra"]));

                                    if (gMaestraInfo.uuid.Length > 36)
                                    {
                                        gMaestraInfo.XML = gMaestraBAL.GetGenericXML(gMaestraInfo.uuid);
                                    }

                                    outputFileName = gMaestraBAL
                                        .GetMaestraOutputFileName(gMaestraInfo, GeneralConfigInfo.FormatOutputName);
                                }

                                if (gMaestraInfo != null)
                                {                                    
                                    // The whole document is trimmed first, then only whitespace
                                    // that sits between a closing and an opening angle bracket is
                                    // removed. Text inside elements keeps its spaces.
                                    string sPropuse = gMaestraInfo.XML.Trim();
                                    sPropuse = Regex.Replace(sPropuse, @">\s+<", @"><");

                                    // A file with the same name is overwritten, so two rows that
                                    // map to the same output name leave only the last one.
                                    using (StreamWriter SW = new StreamWriter(Path.Combine(FolderD.SelectedPath, string.Format("{0}.xml", outputFileName))))
                                    {
                                        SW.Write(sPropuse);
                                    }

                                    // The log entry names the file as Serie-Folio.xml, which can
                                    // differ from the name actually written.
                                    CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", string.Format("{0}-{1}.xml", gMaestraInfo.Serie, gMaestraInfo.Folio),
                                        "", 0, "Descarga OK", gMaestraInfo.Origen, "");
                                }
                            }

                            // Shown once after the loop, and only when every ticked row was
                            // written.
                            MessageBox.Show("Archivos descargados.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }
                }
                catch (Exception EDBUG)
                {
                    MessageBox.Show(EDBUG.Message, "Información",
                       MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    TempGridCheckMarkSelection.ClearSelection();

                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }


        #endregion

        /// <summary>
        /// Lowers the flag and starts getResumenRadioGroup with the grid's current DataView and the
        /// chosen index, both captured here on the form. The flag comes back through the FINALLY
        /// message, or in the catch here if starting the thread fails. Before any search the
        /// DataView is null, so no filter is set but FINALLY still arrives.
        /// </summary>
        private void ResumenradioGroup_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    this.Cursor = Cursors.WaitCursor;

                    // The cast assumes the grid's DataSource is a DataView; a null source passes
                    // through unchanged.
                    dtRadioOption = (DataView)this.gridView1.DataSource;

                    int RadioButtonOption = ResumenradioGroup.SelectedIndex;

                    // Handles pending window messages before the thread starts, so the wait cursor
                    // is shown while filtering.
                    Application.DoEvents();

                    CallBack.RunMethod(new Thread(() => getResumenRadioGroup(dtRadioOption, RadioButtonOption)));
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información",
                        MessageBoxButtons.OK, MessageBoxIcon.Information);

                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    this.SetProgramMessage("");
                }
            }
        }

        private void TempGridCheckMarkSelection_CheckValueChanged(object sender, int rowHandle)
        {

        }

        /// <summary>
        /// Shared by the three origin boxes. It builds an OR filter from the ticked origins, sets
        /// it as the grid view's RowFilter, clears the ticks and recounts totals. Example: Clientes
        /// and Nomina ticked gives "Origen = 'Clientes' Or Origen = 'Recibos de Nómina'". This
        /// filter replaces any radio filter on the same view.
        /// </summary>
        private void OrigencheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            if (!bEnableEvents)
                return;

            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;

                    if (this.gridView1.DataSource != null)
                    {
                        DataView dtTemp1 = (DataView)this.gridView1.DataSource;

                        if (dtTemp1 != null)
                        {
                            if (dtTemp1.Table.Rows.Count > 0)
                            {
                                String strFilterExpr = string.Empty;

                                // Each term is prefixed with " Or " only when an earlier term
                                // exists, so the expression never starts with an operator.
                                strFilterExpr = ClientescheckEdit.Checked ? "Origen = 'Clientes'" : "";

                                strFilterExpr += ProveedorescheckEdit.Checked ? string.IsNullOrEmpty(strFilterExpr) ? "Origen = 'Proveedores'" : " Or Origen = 'Proveedores'" : "";

                                strFilterExpr += NominacheckEdit.Checked ? string.IsNullOrEmpty(strFilterExpr) ? "Origen = 'Recibos de Nómina'" : " Or Origen = 'Recibos de Nómina'" : "";

                                // With nothing ticked, the filter matches only rows with an empty
                                // Origen, which in effect hides every row.
                                strFilterExpr += string.IsNullOrEmpty(strFilterExpr) ? "Origen = ''" : "";

                                dtTemp1.RowFilter = strFilterExpr;

                                this.TempGridCheckMarkSelection.ClearSelection();

                                this.GetTotals();
                            }
                        }
                    }
                }
            }
            catch
            {
                // Errors are swallowed; the finally block still restores the flag and the cursor.
                return;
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
        /// Writes one PDF per ticked row, named after its uuid, into a chosen folder, with a wait
        /// form counting "i de n". A stored attachment is copied as it is; otherwise the row's
        /// Crystal report is exported. Each row's QR image is inserted before its PDF is made and
        /// deleted right after. A masked row closes the wait form and stops, keeping earlier files.
        /// Unlike the other actions, the ticks are not cleared afterwards.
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
                        FolderBrowserDialog FolderD = new FolderBrowserDialog();
                        FolderD.ShowDialog();

                        if (!string.IsNullOrEmpty(FolderD.SelectedPath))
                        {
                            // The wait form is opened only if it is not already visible, so
                            // showing it twice cannot fail.
                            if (!splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.ShowWaitForm();
                                splashScreenManager1.SetWaitFormCaption("Exportando PDF");
                                splashScreenManager1.SetWaitFormDescription("...");
                            }

                            CrystalDecisions.CrystalReports.Engine.ReportDocument cryRpt = null;

                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                splashScreenManager1.SetWaitFormDescription(string.Format("{0} de {1}", (i + 1), TempGridCheckMarkSelection.SelectedCount));

                                DataRowView View = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i));

                                if (View["RFC"].ToString() == "*****")
                                {
                                    if (splashScreenManager1.IsSplashFormVisible)
                                    {
                                        splashScreenManager1.CloseWaitForm();
                                    }

                                    MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.",
                                    "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                    return;
                                }

                                CLS_gMaestraSAT_BAL gMaestraSAT_BAL =
                                    new CLS_gMaestraSAT_BAL();

                                splashScreenManager1.SetWaitFormDescription(string.Format("{0} de {1}", (i + 1), TempGridCheckMarkSelection.SelectedCount));

                                // An empty EstatusSAT means the row is loaded from the
                                // CLS_gMaestraBAL side, and it also chooses between the two
                                // families of report names below.
                                bool esSAT = !string.IsNullOrEmpty(View["EstatusSAT"].ToString());
                                CLS_gMaestraInfo gMaestraInfo = esSAT ? gMaestraSAT_BAL
                                    .GetEntityObjects(Convert.ToInt32(View["IdgMaestra"])) :
                                    new CLS_gMaestraBAL().GetEntityObjects(Convert.ToInt32(View["IdgMaestra"]));

                                // Two rows with the same uuid write the same file, so the later
                                // one replaces the earlier.
                                string outputFileName = string.Format("{0}.PDF", gMaestraInfo.uuid);
                                string filePath = Path.Combine(FolderD.SelectedPath, outputFileName);

                                CLS_QRCodeBAL qrBAL = new CLS_QRCodeBAL();
                                CLS_gComprobanteInfo compInfo = new CLS_gComprobanteInfo();
                                compInfo = ((CLS_gComprobanteBAL)(new CLS_gComproanteSAT_BAL())).GetEntityObject(gMaestraInfo.ID);
                                if (compInfo != null)
                                {
                                    qrBAL.BuildAndInsertQRCode(
                                    99,
                                    gMaestraInfo.ID,
                                    gMaestraInfo.Total,
                                    gMaestraInfo.TipoDeCambio,
                                    gMaestraInfo.VersionCFDI,
                                    compInfo.SelloCFD,
                                    gMaestraInfo.RFCEmisor,
                                    gMaestraInfo.RFCReceptor,
                                    gMaestraInfo.uuid,
                                    2);
                                }

                                // A stored PDF attachment is written as-is when IdPDF is positive.
                                // Otherwise the PDF is rendered from the Crystal report of the row's side,
                                // using this one document's id as the @gMaestraIds criterion.
                                if (gMaestraInfo.IdPDF > 0)
                                {
                                    CLS_FileAttachInfo fileInfo = new CLS_FileAttachInfo();
                                    
                                    CLS_FileAttach attachBAL = new CLS_FileAttach();

                                    fileInfo = attachBAL.GetFileAttach(gMaestraInfo.IdPDF, true);
                                    {
                                        if (fileInfo != null)
                                        {
                                            // An attachment with no positive Id writes no file and
                                            // no log entry, and the loop moves on without any
                                            // message.
                                            if (fileInfo.Id > 0)
                                            {
                                                LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(filePath, fileInfo.FileData);

                                                // This log entry joins Serie and Folio with no
                                                // separator, unlike the XML download.
                                                CLS_BitacoraBAL.PushBitacora("Descargas de PDF", string.Format("{0}{1}.pdf", gMaestraInfo.Serie, gMaestraInfo.Folio),
                                                    "", 0, "Descarga OK", gMaestraInfo.Origen, "");
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    //Obtenemos el reporte de comprobantes
                                    CLS_ReportBAL ReportBAL = new CLS_ReportBAL();
                                    CLS_ReciboBAL Receibe = new CLS_ReciboBAL();

                                    CLS_ReportInfo ReportInfo;
                                    if (string.Equals(gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                                    {
                                        ReportInfo = ReportBAL.GetReport(esSAT ? ReportNamegRecibos : "GetRecibos");
                                    }
                                    else
                                    {
                                        ReportInfo = ReportBAL.GetReport(esSAT ? ReportNamegComprobante : "GetComprobantes");
                                    }

                                    if (ReportInfo == null)
                                    {
                                        throw new Exception("No se ha encontrado el reporte.");
                                    }

                                    // Report files are resolved under an RPT folder in the current
                                    // working directory, so that directory must not have changed.
                                    string rptFilePath = ReportBAL
                                        .GetRPTFilePath(Path.Combine(Environment.CurrentDirectory, "RPT"), ReportInfo.Id);

                                    Hashtable htCriteria = new Hashtable();
                                    // Each PDF gets a report run for this single document's id.
                                    htCriteria.Add("@gMaestraIds", gMaestraInfo.ID.ToString());

                                    // The using block disposes the report document after each
                                    // export, before the next row loads its own.
                                    using (cryRpt = LORVAVEX.MINETRA.WinForms.eBOOK.CLS_Report.LoadRPT(rptFilePath, htCriteria))
                                    {
                                        cryRpt.ExportToDisk(ExportFormatType.PortableDocFormat, filePath);
                                    }
                                }

                                // Deletes the QR entry under the same id it was inserted with, so
                                // only one row's key-99 image exists at a time.
                                qrBAL.DeleteQRCode(99, gMaestraInfo.ID);
                            }

                            if (splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.CloseWaitForm();
                            }

                            MessageBox.Show("Archivos descargados.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }
                }
                catch (Exception EDBUG)
                {
                    // The wait form is closed before the error box so it does not hide the
                    // message.
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }

                    MessageBox.Show(string.Format("DownloadPDFbarButtonItem_ItemClick: {0}", EDBUG.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                finally
                {
                    // The flag and cursor are restored on every path, including the early return
                    // for a masked row.
                    this.Cursor = Cursors.Default;
                    bEnableEvents = true;
                }
            }

        }
    }
}
