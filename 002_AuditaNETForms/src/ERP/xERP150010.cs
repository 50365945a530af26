/*
 * Reconciles payment complement records for a date range and shows them in a grouped, colour-coded
 * grid with per-category counts. The load handler or the search button starts ProcessPagos on a
 * worker thread through CallBack. When the dtPagos property holds rows, ProcessPagos marks each
 * SAT payment that matches an ERP row by UUID and appends the unmatched ERP rows; otherwise it
 * loads a ready report. Both workers report back only by firing CLS_BackgroundResponseInfo steps,
 * which EventCallBackGral turns into grid, splash, filter, total and message updates.
 * bEnableEvents is the shared guard that WAITGRID clears and NOWAITGRID and FINALLY set again.
 */
namespace AuditaNET.Forms.ERP
{
    #region ........ Using ........

    using DevExpress.Utils;
    using DevExpress.XtraBars;
    using DevExpress.XtraGrid.Columns;
    using DevExpress.XtraGrid.Views.Grid.ViewInfo;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP;
    using LORVAVEX.MINETRA.WinForms;
    using LORVAVEX.MINETRA.WinForms.Common.Classes;
    using LORVAVEX.EVRERA.BackgroundTask;
    using LORVAVEX.EVRERA.Controls;
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Data;
    using System.Data.SqlClient;
    using System.Drawing;
    using System.Linq;
    using System.Reflection;
    using System.Threading;
    using System.Windows.Forms;


    #endregion

    public partial class xERP150010 : eBookGeneralRibbonForm
    {
        #region ........ Declaraciones ........

        /// <summary>
        /// Created in the load handler; every worker step passes through it to EventCallBackGral,
        /// so searches and filters need the form to have loaded first.
        /// </summary>
        private CLS_BackgroundCallBack CallBack;
        private CTRL_LoadingSplash Splash;
        /// <summary>
        /// Holds the view taken from the grid by the radio handler; the SETFILTER step writes its
        /// RowFilter.
        /// </summary>
        private DataView dtRadioOption = new DataView();
        /// <summary>
        /// Set only by GetTotals from the grid source; the export and preview handlers treat null
        /// or zero rows as nothing loaded, so both refuse before the first search.
        /// </summary>
        private DataTable dt;

        #endregion

        #region .....General....

        #region ... Constructor ...

        /// <summary>
        /// Instancia del Constructor
        /// </summary>
        public xERP150010()
        {
            InitializeComponent();
        }
        #endregion

        #region ...........Propiedades.........

        /// <summary>
        /// Obtiene o establece la variable FInicio
        /// </summary>
        public string FInicio { get; set; }
        /// <summary>
        /// Obtiene o establece la variable FFin
        /// </summary>
        public string FFin { get; set; }
        /// <summary>
        /// Obtiene o establece la variable dtPagos
        /// </summary>
        public DataTable dtPagos { get; set; }
        #endregion
        #endregion

        #region ........ Controles y Eventos ...........
        private void xERP150010_Load(object sender, EventArgs e)
        {
            // bEnableEvents stays false until the finally block, so event handlers that check the
            // flag do nothing while the form loads.
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    Splash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.KeepWaitDialog, HorzAlignment.Default);
                    FormNameBarStaticItem.Caption = this.Name;
                    base.SetProgramMessage("Cargando información");
                    CallBack = new CLS_BackgroundCallBack();
                    // The subscription has to exist before the PerformClick below, because the
                    // click hands its work to CallBack and the worker's steps are delivered
                    // through this handler.
                    CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(EventCallBackGral);

                    // When both date strings are supplied, they are parsed by Convert.ToDateTime,
                    // the search runs at once, and the date editors and search button are hidden
                    // so the range can't be changed. An unparseable string throws and ends in the
                    // message box below.
                    if (!string.IsNullOrEmpty(FInicio) && !string.IsNullOrEmpty(FFin))
                    {
                        FIniciodateEdit.EditValue = Convert.ToDateTime(FInicio);
                        FfindateEdit.EditValue = Convert.ToDateTime(FFin);
                        BuscarsimpleButton.PerformClick();
                        FfindateEdit.Visible = false;
                        FIniciodateEdit.Visible = false;
                        FechaIniciolabelControl.Visible = false;
                        FechaFinlabelControl.Visible = false;
                        BuscarsimpleButton.Visible = false;
                    }
                    else
                    {
                        // With no preset range, both editors start at today, which gives a one-day
                        // range until the user changes it.
                        FIniciodateEdit.EditValue = DateTime.Now;
                        FfindateEdit.EditValue = DateTime.Now;
                    }

                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    SetProgramMessage("");
                }
            }
        }
        private void BuscarsimpleButton_Click(object sender, EventArgs e)
        {
            try
            {
                // The editor text, not EditValue, is tested and passed on, so the worker receives
                // the dates as they are displayed.
                if (!string.IsNullOrWhiteSpace(FIniciodateEdit.Text) && !string.IsNullOrWhiteSpace(FfindateEdit.Text))
                {

                    // The dates are copied into locals before the thread starts, so the worker
                    // never reads the editors.
                    string FechaInicio = FIniciodateEdit.Text;
                    string FechaFinal = FfindateEdit.Text;
                    bool eventosPrevios = bEnableEvents;
                    bEnableEvents = false;
                    ResumenradioGroup.SelectedIndex = 3;
                    bEnableEvents = eventosPrevios;
                    CallBack.RunMethod(new Thread(() => { ProcessPagos(FechaInicio, FechaFinal); }));
                }
            }
            catch (Exception ex)
            {

                MessageBox.Show(string.Format("BuscarsimpleButton_Click:{0}", ex.Message));
            }
        }
        private void ResumenradioGroup_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                // The flag is set back to true only by the FINALLY step that getResumenRadioGroup
                // always fires, or by the catch block below.
                bEnableEvents = false;

                try
                {

                    this.Cursor = Cursors.WaitCursor;

                    // The view is captured here on the UI thread; the worker gets it only to test
                    // for rows, and SETFILTER later changes this same field.
                    dtRadioOption = (DataView)PagosgridView.DataSource;

                    int RadioButtonOption = ResumenradioGroup.SelectedIndex;
                    // Pending window messages, such as the cursor change, are handled before the
                    // worker starts.
                    Application.DoEvents();

                    CallBack.RunMethod(new Thread(() => { getResumenRadioGroup(dtRadioOption, RadioButtonOption); }));

                }
                catch (Exception ex)
                {

                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    SetProgramMessage("");
                }
            }
        }
        private void PagosgridView_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e)
        {
            try
            {
                // Negative handles, such as group rows, keep the default look.
                if (e.RowHandle >= 0)
                {

                    // Flags are compared as trimmed text. Auditanet "1" with PagoERP "0" gives
                    // SpringGreen, Auditanet "0" with PagoERP "1" gives LightSkyBlue, and any
                    // other pair keeps the default colour. Any exception, such as a null cell
                    // value, leaves the default look too.
                    if (PagosgridView.GetRowCellValue(e.RowHandle, AuditanetSatgridColumn).ToString().Trim().Equals("1") && PagosgridView.GetRowCellValue(e.RowHandle, EmpresagridColumn).ToString().Trim().Equals("0"))
                    {
                        e.Appearance.BackColor = Color.SpringGreen;
                    }
                    else if (PagosgridView.GetRowCellValue(e.RowHandle, AuditanetSatgridColumn).ToString().Trim().Equals("0") && PagosgridView.GetRowCellValue(e.RowHandle, EmpresagridColumn).ToString().Trim().Equals("1"))
                    {
                        e.Appearance.BackColor = Color.LightSkyBlue;
                    }

                }
            }
            catch (Exception)
            {
            }
        }
        /// <summary>
        /// The export uses the grid control, so it writes what the grid shows, including any radio
        /// filter, although the check uses the full table.
        /// </summary>
        private void ExportarExcelbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (dt != null && dt.Rows.Count > 0)
                {
                    CLS_Excel.ExportAndOpenExcelFile(PagosgridControl);
                }
                else
                {
                    MessageBox.Show("No Hay datos para  Exportar en Excel", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);

                }

            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("ExportarExcelbarButtonItem_ItemClick:{0}", ex.Message));
            }
        }
        private void BuscarbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // The same ribbon button shows the grid's find panel or hides it.
            if (PagosgridView.IsFindPanelVisible)
            {
                PagosgridView.HideFindPanel();
            }
            else
            {
                PagosgridView.ShowFindPanel();
            }
        }
        private void PrintPreviewbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (dt != null && dt.Rows.Count > 0)
            {
                PagosgridView.ShowPrintPreview();
            }
            else
            {
                MessageBox.Show("No Hay datos para Vista Previa", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);

            }
        }
        #endregion

        #region ...... Metodos ....
        /// <summary>
        /// Dispatches on StepCustom; an unknown step, or a null Response, does nothing.
        /// </summary>
        private void EventCallBackGral(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                if (e.Response != null)
                {
                    switch (e.Response.StepCustom)
                    {
                        case "LOADGRID":
                            // A null TableValue empties the grid; ProcessPagos sends one before
                            // loading.
                            PagosgridControl.DataSource = e.Response.TableValue;
                            break;
                        case "PROGRAMMESSAGE":
                            SetProgramMessage(e.Response.MssgGral);
                            break;
                        case "WAITGRID":
                            // Events stay off while the splash is shown, so radio changes are
                            // ignored until NOWAITGRID or FINALLY.
                            bEnableEvents = false;
                            Splash.Show("Espere un momento", e.Response.StrValue);
                            break;

                        case "NOWAITGRID":
                            bEnableEvents = true;
                            Splash.Hide();
                            break;

                        case "SHOWMSSG":
                            SetProgramMessage(e.Response.MssgGral);
                            MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            break;

                        case "GETTOTALS":
                            GetTotals();
                            break;

                        case "SETFILTER":
                            // The filter is applied to the view captured by the radio handler, so
                            // it only works after that handler has run.
                            dtRadioOption.RowFilter = e.Response.StrValue;
                            break;

                        case "FINALLY":
                            bEnableEvents = true;
                            Splash.Hide();
                            this.Cursor = Cursors.Default;
                            SetProgramMessage("");
                            break;
                        default:
                            break;
                    }
                }

            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("EventCallBackGral: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

        }
        /// <summary>
        /// Reads the grid's DataTable and fills the four count labels, or zeros all four when the
        /// table is null or empty.
        /// </summary>
        private void GetTotals()
        {
            try
            {
                dt = (DataTable)PagosgridControl.DataSource;

                if (dt != null && dt.Rows.Count > 0)
                {

                    object IguialesSAT = dt.Compute("count(UUIDPAGO)", "Auditanet = PagoERP");
                    if (IguialesSAT != null && IguialesSAT != DBNull.Value)
                    {
                        CorrectoslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(IguialesSAT));
                    }

                    object SoloSAT = dt.Compute("Count(UUIDPAGO)", "Auditanet = 1 and PagoERP =0");
                    if (SoloSAT != null && SoloSAT != DBNull.Value)
                    {
                        SoloSATlabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(SoloSAT));
                    }

                    object soloAuditanet = dt.Compute("Count(UUIDPAGO)", "PagoERP=1 and Auditanet=0");
                    if (soloAuditanet != null && soloAuditanet != DBNull.Value)
                    {
                        SoloEmpresalabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(soloAuditanet));
                    }

                    object todos = dt.Compute("Count(UUIDPAGO)", "");
                    if (todos != null && todos != DBNull.Value)
                    {
                        TodoslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(todos));
                    }

                    // The field keeps its reference after Dispose, and the export and preview
                    // checks still read its row count.
                    dt.Dispose();
                }
                else
                {
                    CorrectoslabelControl.Text = "0";
                    SoloSATlabelControl.Text = "0";
                    SoloEmpresalabelControl.Text = "0";
                    TodoslabelControl.Text = "0";
                }

            }
            catch (Exception ex)
            {
                // Only the message is kept in the new exception, so the original stack trace is
                // lost to the caller.
                throw new Exception(string.Format("GetTotals: {0}", ex.Message));
            }
        }
        private void ProcessPagos(string FechaInicio, string FechaFin)
        {
            try
            {
                // WAITGRID turns events off and shows the splash; the LOADGRID with a null table
                // then empties the grid before the new data arrives.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "WAITGRID", StrValue = "Obteniendo los datos de comprobantes..." });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "LOADGRID", TableValue = null });

                CLS_PagosERP_BAL PagosERP = new CLS_PagosERP_BAL();
                DataTable dtPagosSAT = null;
                // A non-empty dtPagos selects matching mode. It must have UUIDComplementoSAT,
                // UUIDPago, NoDocumentoPago, SeriePago, RazonSocial, RFC, FechaPago and MontoPago
                // columns, and the loaded SAT table must have UUIDPago, PagoERP and
                // NoDocumentoPago columns.
                if (dtPagos != null && dtPagos.Rows.Count > 0)
                {

                    dtPagosSAT = PagosERP.CargarPagosSAT(FechaInicio, FechaFin);
                    dtPagos.Dispose();
                    DataRow[] dtrPagos;
                    // Each SAT payment with a UUID is looked up first by UUIDComplementoSAT and
                    // then, if nothing matched, by UUIDPago. Rows with a null or empty UUID are
                    // never matched.
                    foreach (DataRow dtrRowPagos in dtPagosSAT.Rows)
                    {
                        dtrPagos = null;

                        if (dtrRowPagos["UUIDPago"] != DBNull.Value && !string.IsNullOrEmpty(dtrRowPagos["UUIDPago"].ToString()))
                        {
                            dtrPagos = dtPagos.Select(string.Format("UUIDComplementoSAT = '{0}'", dtrRowPagos["UUIDPago"]));
                        }

                        if ((dtrPagos == null || dtrPagos.Length == 0) && dtrRowPagos["UUIDPago"] != DBNull.Value && !string.IsNullOrEmpty(dtrRowPagos["UUIDPago"].ToString()))
                        {
                            dtrPagos = dtPagos.Select(string.Format("UUIDPago = '{0}'", dtrRowPagos["UUIDPago"]));
                        }


                        if (dtrPagos != null && dtrPagos.Length != 0)
                        {
                            // On a match the SAT row is marked as present in the ERP and takes its
                            // document number. Only the first matched ERP row is removed, so it
                            // can't match a second SAT row and won't show up later as a leftover.
                            dtrRowPagos["PagoERP"] = 1;
                            dtrRowPagos["NoDocumentoPago"] = dtrPagos[0]["NoDocumentoPago"].ToString();
                            dtPagosSAT.AcceptChanges();
                            dtPagos.Rows.Remove(dtrPagos[0]);
                            dtPagos.AcceptChanges();
                        }
                    }
                    //recorrer los que sobran
                    var sobrantes = from pagos in dtPagos.AsEnumerable()
                                    select new
                                    {
                                        // ERP rows left over are renamed to the SAT column names
                                        // and flagged Auditanet 0, PagoERP 1. Field<DateTime> and
                                        // Field<double> throw on DBNull, so a leftover with a null
                                        // FechaPago or MontoPago ends the run through the SHOWMSSG
                                        // step.
                                        NoDocumentoPago = pagos.Field<string>("NoDocumentoPago"),
                                        SeriePago = pagos.Field<string>("SeriePago"),
                                        UUIDPago = pagos.Field<string>("UUIDPago"),
                                        RazonSocialProveedor = pagos.Field<string>("RazonSocial"),
                                        RFCProveedor = pagos.Field<string>("RFC"),
                                        FechaPago = pagos.Field<DateTime>("FechaPago"),
                                        MontoPago = pagos.Field<double>("MontoPago"),
                                        Auditanet = 0,
                                        PagoERP = 1
                                    };

                    // Merge matches columns by name, so the property names above must equal the
                    // SAT table's columns; a name that differs becomes a new column.
                    DataTable dtSobrantes = ConvertToDataTable(sobrantes);
                    dtPagosSAT.Merge(dtSobrantes);
                }
                else
                {
                    // With no ERP table supplied, the report comes back ready to show, with no
                    // matching done here.
                    dtPagosSAT = PagosERP.CargarReportePagos(FechaInicio, FechaFin);
                }

                // Totals are always requested, so an empty result resets the counts.
                if (dtPagosSAT != null && dtPagosSAT.Rows.Count > 0)
                {
                    // A null or empty result skips this step, so the grid keeps the null source it
                    // got at the start.
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "LOADGRID", TableValue = dtPagosSAT });
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "GETTOTALS" });
            }
            catch (Exception ex)
            {

                // Any failure in loading or matching is shown in a message box on the UI side, and
                // then the finally step still resets the form.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWMSSG", MssgGral = ex.Message });
            }
            finally
            {
                // FINALLY is sent even after an error, so the splash, cursor, message and event
                // flag are always reset.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINALLY" });
            }
        }
        /// <summary>
        /// Builds one column per public property, typed by that property, and adds one row per item
        /// with the values in the same property order. Example: the leftover projection has nine
        /// properties, so the table has nine columns. An empty source gives columns and no rows.
        /// </summary>
        private DataTable ConvertToDataTable<TSource>(IEnumerable<TSource> source)
        {
            PropertyInfo[] props = typeof(TSource).GetProperties();
            DataTable dt = new DataTable();
            dt.Columns.AddRange(props.Select(p => new DataColumn(p.Name, p.PropertyType)).ToArray());
            source.ToList().ForEach(
                    i => dt.Rows.Add(props.Select(p => p.GetValue(i, null)).ToArray())
                );
            return dt;
        }
        private void getResumenRadioGroup(DataView dt, int radioButtonOption)
        {
            try
            {
                // An empty or null view skips the wait, filter and totals steps, but the finally
                // block still sends FINALLY, which sets the event flag back.
                if (dt != null && dt.Table.Rows.Count > 0)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "WAITGRID", StrValue = "Filtrando los datos..." });
                    // Index 0 shows rows whose two flags are equal, index 1 shows rows with
                    // PagoERP 0, index 2 shows rows with Auditanet 0, and index 3 or any other
                    // value clears the filter.
                    switch (radioButtonOption)
                    {
                        case 0:
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SETFILTER", StrValue = "Auditanet = PagoERP" });
                            break;
                        case 1:
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SETFILTER", StrValue = "PagoERP=0" });
                            break;
                        case 2:
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SETFILTER", StrValue = "Auditanet=0" });
                            break;
                        case 3:
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SETFILTER", StrValue = "" });
                            break;
                        default:
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SETFILTER", StrValue = "" });
                            break;
                    }

                    // The counts are recomputed from the full table, so the labels don't change
                    // with the filter.
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "GETTOTALS" });
                }


            }
            catch (Exception ex)
            {
                // EventCallBackGral has no ERROR case, so this step reaches its default branch.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", StrValue = ex.Message + Environment.NewLine + ex.StackTrace });
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINALLY" });
            }
        }
        #endregion
    }
}
