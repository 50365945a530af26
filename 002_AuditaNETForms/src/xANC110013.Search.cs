/*
 * Loads the month's tax vouchers into the form in two stages and exports vouchers to Excel. A
 * search click checks the year and month, saves them in AnioSeleccionado and MesSeleccionado, and
 * loads the monthly summary on a worker thread through callback. A change of focused row in the
 * grouping control then loads the vouchers for the selected groupings through callback2, using
 * that saved year and month. Each worker reports back only through FireEvent, with a StepCustom of
 * "MESSAGE", "EXPORT", "FINISHED" or "ERROR". The flag bEnableEvents blocks overlapping searches,
 * and the methods ending in _OLD do the same work synchronously on the UI thread.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.XtraBars;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.EVRERA.BusinessLayer;
using DevExpress.XtraGrid.Columns;
using DevExpress.Export;
using DevExpress.XtraPrinting;
using System.Diagnostics;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.EVRERA.BackgroundTask;
using DevExpress.Spreadsheet;
using DevExpress.Spreadsheet.Functions;
using DevExpress.Export.Implementation;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;

namespace AuditaNET.Forms
{
    public partial class xANC110013 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Runs the monthly summary search on the UI thread: it checks the inputs, clears every
        /// per-search cache, fills the pivot grid and then sets the visibility of the Zalbeno bar
        /// buttons.
        /// </summary>
        private void SearchSimpleButton_Click_OLD(object sender, EventArgs e)
        {
            // The flag works as a reentry guard, so a click does nothing while it is false; the
            // finally block sets it back to true on success and on error.
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;

                try
                {
                    this.Cursor = Cursors.WaitCursor;
                    if (!splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.ShowWaitForm();
                    }
                    // Pumps pending messages so the wait form can paint before the blocking calls
                    // below hold the UI thread.
                    Application.DoEvents();

                    // The year must be 2011 or later, so 2010 throws and 2011 passes; each
                    // validation throws into the catch block below, which shows the message to the
                    // user.
                    if (Convert.ToInt32(AnioSpinEdit.EditValue) < 2011)
                    {
                        throw new Exception("Debe establecer un año superior al 2010");
                    }

                    if (string.IsNullOrEmpty(MonthComboBoxEdit.SelectedItem.ToString()))
                    {
                        throw new Exception("Debe establecer un mes");
                    }

                    // Clears the voucher lists, the queried-origin records and both tax tables, so
                    // the next row change loads everything again for the new year and month.
                    m_gMaestraCancList = new List<CLS_gMaestraInfo>();
                    m_gMaestraVigeList = new List<CLS_gMaestraInfo>();
                    this.OrigenesConsultados = new List<OrigenStruct>();
                    this.dtNombresImpuestos = new DataTable();
                    this.dtFacturasImpuestos = new DataTable();

                    splashScreenManager1.SetWaitFormDescription("Obteniendo el resumen mensual...");

                    ctrL_GeneralAgrupacion1.m_anio = Convert.ToInt32(AnioSpinEdit.EditValue);
                    ctrL_GeneralAgrupacion1.m_Mes = MonthComboBoxEdit.SelectedItem.ToString();

                    // The month is sent as the zero-based combo index plus one, so the first item
                    // gives month 1 and the third gives month 3.
                    ctrL_GeneralAgrupacion1.LoadPivotGridData(CurrentSettings.m_gMaestraBAL.GetResumenMensual(Convert.ToInt32(AnioSpinEdit.EditValue), (MonthComboBoxEdit.SelectedIndex + 1), false,
                    this.OrigenlabelControl.Text));

                    // Calls FocusedCellChanged after the data is loaded so the control acts on its
                    // newly focused cell.
                    ctrL_GeneralAgrupacion1.FocusedCellChanged();

                    // When ImportZalbeno is set, only the workers button is shown and the export
                    // button keeps whatever visibility it already had; otherwise both are hidden.
                    if (CurrentSettings.ImportZalbeno)
                        TrabajadoresZalbenobarButtonItem.Visibility = BarItemVisibility.Always;
                    else
                    {
                        ExportarZalbenobarButtonItem.Visibility = BarItemVisibility.Never;
                        TrabajadoresZalbenobarButtonItem.Visibility = BarItemVisibility.Never;
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    // Runs on every exit from the try block: it closes the wait form only if it is
                    // open, restores the event flag, clears the status message and resets the
                    // cursor.
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                    this.bEnableEvents = true;
                    SetProgramMessage("");

                    this.Cursor = Cursors.Default;
                }
            }
        }


        /// <summary>
        /// Loads and shows the vouchers for the groupings selected in the pivot, synchronously. It
        /// narrows the origin list to the origins those groupings use, loads each not-yet-queried
        /// origin once, merges valid and cancelled vouchers by the status filter, converts the
        /// amounts and binds the result to the grid.
        /// </summary>
        private void ctrL_GeneralAgrupacion1_FocuserRowChanged_OLD(object sender, EventArgs e)
        {


            //触发事件将清空数据
            try
            {
                ImportGrid2Control1.DataSource = null;

                // With no groupings selected the workers button is disabled, but the method still
                // goes on and clears nothing else.
                if (ctrL_GeneralAgrupacion1.AgrupacionIdList.Count == 0)
                {
                    TrabajadoresZalbenobarButtonItem.Enabled = false;
                }


                // After the filter loop below, this holds the origin of the last voucher added,
                // and it decides the grid layout.
                string origenFilter = string.Empty;

                // After the loop this holds the last voucher's type, trimmed and upper-cased, and
                // it decides which payment columns are shown.
                string TipoComprobante = string.Empty;

                //恢复当前选中的origen
                string origenes = this.OrigenlabelControl.Text;

                //是否查询客户
                bool queryClientesData = false;

                //是否查询proveedor
                bool queryProveedorData = false;

                //是否查询Recibos de Nómina
                bool queryRecibosNominaData = false;

                // Sets one flag for each of the three known origins that any selected grouping
                // belongs to; groupings with any other origin set no flag.
                foreach (int Agrupacion in ctrL_GeneralAgrupacion1.AgrupacionIdList)
                {
                    if (AgrupacionesList.Exists(x => x.Origen == "Clientes" && x.Id == Agrupacion))
                        queryClientesData = true;
                    if (AgrupacionesList.Exists(x => x.Origen == "Proveedores" && x.Id == Agrupacion))
                        queryProveedorData = true;
                    if (AgrupacionesList.Exists(x => x.Origen == "Recibos de Nómina" && x.Id == Agrupacion))
                        queryRecibosNominaData = true;
                }

                // Removes an origin nobody asked for from the working string and registers one
                // that was asked for; the other two origins follow the same pattern.
                if (!queryClientesData)
                {
                    origenes = this.RemoveOrigen(origenes, "Clientes");
                }
                else
                {
                    AddOrigen("Clientes");
                }


                if (!queryProveedorData)
                {
                    origenes = this.RemoveOrigen(origenes, "Proveedores");
                }
                else
                {
                    AddOrigen("Proveedores");
                }

                if (!queryRecibosNominaData)
                {
                    origenes = this.RemoveOrigen(origenes, "Recibos de Nómina");
                }
                else
                {
                    AddOrigen("Recibos de Nómina");
                }




                // If every origin was removed, nothing is loaded, but the filtering block below
                // still runs on whatever m_gMaestraList already holds.
                if (!string.IsNullOrEmpty(origenes))
                {
                    //splash
                    if (!splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.ShowWaitForm();
                    }
                    splashScreenManager1.SetWaitFormDescription("Obtener información del mes y año seleccionados...");

                    // The label text is read as a comma-separated list, and single quotes are
                    // removed from each item before it is compared with the names in
                    // OrigenesConsultados.
                    string[] arrOrigenes = origenes.Split(',');
                    for (int iO = 0; iO < arrOrigenes.Length; iO++)
                    {
                        string origen = arrOrigenes[iO];

                        //aqui vamos a cargar los archivos del mes y año selecionados
                        if (OrigenesConsultados.Exists(x => x.Nombre == origen.Replace("'", string.Empty) && !x.Consultado))
                        {
                            this.UpdateOrigen(origen.Replace("'", string.Empty));

                            // The query gets the origin with its quotes still on; only the
                            // matching against OrigenesConsultados uses the unquoted name.
                            List<CLS_gMaestraInfo> List = CurrentSettings.m_gMaestraBAL.GetEntityObjectsbyMesAño(MonthComboBoxEdit.SelectedItem.ToString(),
                                    Convert.ToInt32(AnioSpinEdit.EditValue),
                                    false,
                                    CurrentSettings.FieldsMaestra,
                                    origen);

                            // Valid and cancelled vouchers build up across all the origins loaded
                            // in this pass.
                            m_gMaestraVigeList.AddRange(List.FindAll(x => x.Cancelado == false));
                            m_gMaestraCancList.AddRange(List.FindAll(x => x.Cancelado == true));

                            if (CurrentSettings.ShowTaxes)
                            {
                                SetProgramMessage(" Cargando Impuestos...");

                                DataTable dt = new DataTable();

                                // ShowTaxesSum is tested before ShowTaxesDetail; if neither is
                                // set, dt stays an empty table and nothing is merged. The
                                // AuditaNET satellite uses the plain query, and any other
                                // satellite uses the 3_3 variant.
                                if (CurrentSettings.ShowTaxesSum)
                                {
                                    if (CurrentSatellite == SatelliteType.AuditaNET)
                                        dt = CurrentSettings.m_gMaestraBAL.GetFacturasAndImpuestosbyMesAñoSum(MonthComboBoxEdit.SelectedItem.ToString(),
                                        Convert.ToInt32(AnioSpinEdit.EditValue),
                                        origen);
                                    else
                                        dt = CurrentSettings.m_gMaestraBAL.GetFacturasAndImpuestosbyMesAñoSum3_3(MonthComboBoxEdit.SelectedItem.ToString(),
                                        Convert.ToInt32(AnioSpinEdit.EditValue),
                                        origen);
                                }
                                else if (CurrentSettings.ShowTaxesDetail)
                                {
                                    if (CurrentSatellite == SatelliteType.AuditaNET)
                                        dt = CurrentSettings.m_gMaestraBAL.GetFacturasAndImpuestosbyMesAño(MonthComboBoxEdit.SelectedItem.ToString(),
                                        Convert.ToInt32(AnioSpinEdit.EditValue),
                                        origen);
                                    else
                                        dt = CurrentSettings.m_gMaestraBAL.GetFacturasAndImpuestosbyMesAño3_3(MonthComboBoxEdit.SelectedItem.ToString(),
                                        Convert.ToInt32(AnioSpinEdit.EditValue),
                                        origen);
                                }

                                if (dt != null && dt.Rows.Count > 0)
                                {
                                    // Makes a one-column table of the distinct IMP values, that
                                    // is, one row for each tax name in the result.
                                    DataTable gDt = dt.DefaultView.ToTable(true, "IMP");

                                    if (gDt != null)
                                        dtNombresImpuestos.Merge(gDt);

                                    dtFacturasImpuestos.Merge(dt);
                                }

                                // Goes over every tax name gathered so far, including those from
                                // origins loaded earlier, and adds a grid column only for names
                                // that have none yet.
                                foreach (DataRow row in dtNombresImpuestos.Rows)
                                {
                                    var rowValue = row["IMP"].ToString();

                                    int totalCols = ImportGrid1View.Columns.Count;

                                    int contThis = 0;

                                    foreach (DevExpress.XtraGrid.Columns.GridColumn col in ImportGrid1View.Columns)
                                    {
                                        // Counts the columns whose field name differs from the tax
                                        // name. For example, with 5 columns and none named after
                                        // the tax, the count reaches 5, equals totalCols, and a
                                        // new column is added; one match makes it 4 and nothing is
                                        // added.
                                        if (rowValue != col.FieldName)
                                        {
                                            contThis += 1;
                                        }
                                    }

                                    if (contThis == totalCols)
                                    {
                                        // The new column is an unbound decimal shown in currency
                                        // format with two decimals, and its footer sums the
                                        // column.
                                        DevExpress.XtraGrid.Columns.GridColumn gridColumn = ImportGrid1View.Columns.AddField(rowValue);
                                        gridColumn.Name = rowValue;
                                        gridColumn.Caption = rowValue;
                                        gridColumn.Visible = true;
                                        gridColumn.FieldName = rowValue;
                                        gridColumn.UnboundType = DevExpress.Data.UnboundColumnType.Decimal;
                                        gridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
                                        gridColumn.DisplayFormat.FormatString = "c2";

                                        gridColumn.SummaryItem.FieldName = gridColumn.FieldName;
                                        gridColumn.SummaryItem.DisplayFormat = "{0:C}";
                                        gridColumn.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum;
                                        // Removing the handler before adding it keeps exactly one
                                        // subscription, however many tax columns are added.
                                        ImportGrid1View.CustomUnboundColumnData -= ImportGrid1View_CustomUnboundColumnData;
                                        ImportGrid1View.CustomUnboundColumnData += ImportGrid1View_CustomUnboundColumnData;

                                        // Records the field name of each column added here in
                                        // columnasNuevas.
                                        columnasNuevas.Add(gridColumn.FieldName);

                                    }

                                }

                                SetProgramMessage("");
                            }
                        }
                    }


                    // The displayed list is rebuilt each time from the accumulated valid and
                    // cancelled lists.
                    m_gMaestraList = new List<CLS_gMaestraInfo>();

                    if (m_gMaestraVigeList != null && m_gMaestraVigeList.Count > 0)
                    {
                        // An empty status filter counts as selecting every status, so valid
                        // vouchers are included either when nothing is selected or when "Vigente"
                        // is.
                        if (ctrL_GeneralAgrupacion1.EstatusList.Count == 0 || ctrL_GeneralAgrupacion1.EstatusList.Contains("Vigente"))
                        {
                            // FindAll returns a new list holding only vouchers with a positive ID,
                            // so the AddRange below does not grow m_gMaestraVigeList itself.
                            m_gMaestraList = m_gMaestraVigeList.FindAll(x => x.ID > 0);
                        }
                    }

                    if (m_gMaestraCancList != null && m_gMaestraCancList.Count > 0)
                    {
                        if (ctrL_GeneralAgrupacion1.EstatusList.Count == 0 || ctrL_GeneralAgrupacion1.EstatusList.Contains("Cancelado"))
                        {
                            m_gMaestraList.AddRange(m_gMaestraCancList);
                        }
                    }

                    // Sorts by ID so that valid and cancelled vouchers appear in one merged order.
                    m_gMaestraList.Sort((x, y) => x.ID.CompareTo(y.ID));
                }

                // Filtering and binding need both loaded vouchers and at least one selected
                // grouping; otherwise the grid keeps the null data source set at the start.
                if (m_gMaestraList != null && m_gMaestraList.Count > 0 && ctrL_GeneralAgrupacion1.AgrupacionIdList != null && ctrL_GeneralAgrupacion1.AgrupacionIdList.Count > 0)
                {
                    this.Cursor = Cursors.WaitCursor;

                    // Clears the check-mark selection before new rows are bound, so no earlier
                    // selection carries over.
                    TempGridCheckMarkSelection.ClearSelection();

                    List<CLS_gMaestraInfo> FilteredList = new List<CLS_gMaestraInfo>();

                    foreach (int Agrupacion in ctrL_GeneralAgrupacion1.AgrupacionIdList)
                    {
                        // Collects vouchers in the order of the selected groupings, so a voucher
                        // appears once for each selected grouping whose ID it carries.
                        List<CLS_gMaestraInfo> l = m_gMaestraList.FindAll(x => x.AgrupacionId == Agrupacion);

                        if (l != null && l.Count > 0)
                        {
                            // The workers button is set again for each voucher, so its final state
                            // comes only from the last voucher processed.
                            foreach (CLS_gMaestraInfo obj in l)
                            {
                                if (obj.Origen.Trim() == "Recibos de Nómina" && string.Equals(obj.TipoComprobante, "egreso"))
                                    TrabajadoresZalbenobarButtonItem.Enabled = true;
                                else
                                    TrabajadoresZalbenobarButtonItem.Enabled = false;

                                //Aplico esta funcion para multimoneda solo para las columnas Total
                                obj.Total = ToCurrency(obj.Total, obj);

                                obj.Subtotal = ToCurrency(obj.Subtotal, obj);

                                obj.Iva = ToCurrency(obj.Iva, obj);

                                obj.Descuento = ToCurrency(obj.Descuento, obj);

                                // Marks the voucher as already converted by ToCurrency.
                                obj.SeConvirtioMXN = true;

                                FilteredList.Add(obj);

                                origenFilter = obj.Origen;
                                TipoComprobante = obj.TipoComprobante.Trim().ToUpper();
                            }
                        }
                    }

                    if (!string.IsNullOrEmpty(origenFilter))
                    {
                        this.verifyGridLayout(origenFilter);

                        // Payment vouchers show the payment date and amount and hide the columns
                        // for discount, total, currency, version, payment form and payment method.
                        // A type read as " pago" becomes "PAGO" after Trim and ToUpper and takes
                        // this branch.
                        if (TipoComprobante == "PAGO")
                        {
                            this.DescuentoGridColumn.Visible = false;
                            this.TotalGridColumn.Visible = false;
                            this.MonedaGridColumn.Visible = false;
                            this.VersionGridColumn.Visible = false;
                            this.FormaDePagoGridColumn.Visible = false;
                            this.MetodoDePagoGridColumn.Visible = false;
                            this.FechaPagoGridColumn.Visible = true;
                            this.MontoPagoGridColumn.Visible = true;
                        }
                        else
                        {
                            this.DescuentoGridColumn.Visible = true;
                            this.TotalGridColumn.Visible = true;
                            this.MonedaGridColumn.Visible = true;
                            this.VersionGridColumn.Visible = true;
                            this.FormaDePagoGridColumn.Visible = true;
                            this.MetodoDePagoGridColumn.Visible = true;

                            // For other voucher types the payment date is hidden, except for
                            // Recibos de Nómina, where it keeps the visibility it already had.
                            if (!string.Equals(origenFilter, "Recibos de Nómina".Trim()))
                                this.FechaPagoGridColumn.Visible = false;

                            this.MontoPagoGridColumn.Visible = false;
                        }
                    }

                    ImportGrid2Control1.DataSource = FilteredList;

                    // Expands every group before the refresh, so the rows appear expanded.
                    ImportGrid1View.ExpandAllGroups();


                    ImportGrid2Control1.RefreshDataSource();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                // Restores the cursor, closes the wait form if it is open and sets the event flag
                // to true, even though this method never set it to false.
                this.Cursor = Cursors.Default;
                if (splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                }
                this.bEnableEvents = true;
                SetProgramMessage("");
            }
        }


        /// <summary>
        /// Checks the search inputs, saves the chosen year and month, and starts the monthly
        /// summary on a worker thread through callback. Results come back through callback's
        /// events.
        /// </summary>
        private void SearchSimpleButton_Click(object sender, EventArgs e)
        {
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;

                try
                {
                    // Starts work only if no earlier summary thread is still running; a click
                    // during a load starts nothing.
                    if (callback.ThreadToRun == null || !callback.ThreadToRun.IsAlive)
                    {
                        // There is no finally block here, so each early return restores the event
                        // flag itself.
                        if (Convert.ToInt32(AnioSpinEdit.EditValue) < 2011)
                        {
                            MessageBox.Show("Debe establecer un año superior al 2010.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);

                            this.bEnableEvents = true;
                            return;
                        }

                        // A null SelectedItem is treated the same as an empty month, so ToString
                        // is never called on null.
                        if (MonthComboBoxEdit.SelectedItem == null || string.IsNullOrEmpty(MonthComboBoxEdit.SelectedItem.ToString()))
                        {
                            MessageBox.Show("Debe establecer un mes.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);

                            this.bEnableEvents = true;
                            return;
                        }

                        LoadingSplash.Show("Espere un momento", "Cargando resumen mensual...");

                        // Saves the year and month used for this summary, so the later voucher
                        // load uses them even if the controls change in the meantime.
                        MesSeleccionado = MonthComboBoxEdit.SelectedItem.ToString();
                        AnioSeleccionado = Convert.ToInt32(AnioSpinEdit.EditValue);
                        var IntAnio = this.AnioSeleccionado;
                        // The month number is the item's position in the combo list plus one, so
                        // the first item gives 1.
                        var IntMes = this.MonthComboBoxEdit.Properties.Items.IndexOf(this.MesSeleccionado) + 1;
                        string Origen = this.OrigenlabelControl.Text;

                        // Disables the pivot while the summary loads, so the user cannot change
                        // rows and start a voucher load at the same time.
                        ctrL_GeneralAgrupacion1.pivot.Enabled = false;

                        SetProgramMessage("Cargando resumen mensual...");

                        // The thread body uses only values captured in locals, so the worker never
                        // reads WinForms controls, which may only be used from the UI thread.
                        callback.RunMethod(new Thread(() =>
                        {
                            SearchMonthlySummary(CurrentSettings.m_gMaestraBAL, IntAnio, IntMes, Origen);
                        }));

                    }
                }
                catch (Exception ex)
                {
                    // Only the error path restores the flag here; after a successful start it
                    // stays false.
                    this.bEnableEvents = true;

                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }

            }
        }


        /// <summary>
        /// Starts the voucher load for the selected groupings on a worker thread through callback2,
        /// using the year and month saved by the last search. A row change while a load is running
        /// starts nothing.
        /// </summary>
        private void ctrL_GeneralAgrupacion1_FocuserRowChanged(object sender, EventArgs e)
        {
            try
            {
                if (callback2.ThreadToRun == null || !callback2.ThreadToRun.IsAlive)
                {
                    // Sets the event flag to false and disables the pivot before the work starts;
                    // neither is set back in this method on success.
                    this.bEnableEvents = false;

                    ctrL_GeneralAgrupacion1.pivot.Enabled = false;
                    LoadingSplash.Show("Espere un momento", "Cargando comprobantes del mes y año seleccionado...");

                    //恢复当前选中的origen
                    string origenes = this.OrigenlabelControl.Text;

                    // Copies the references into locals so the thread does not read form fields;
                    // the list locals still point to the same list objects as the fields.
                    List<int> AgrupacionIdList = this.ctrL_GeneralAgrupacion1.AgrupacionIdList;
                    int Anio = this.AnioSeleccionado;
                    string Mes = this.MesSeleccionado;
                    xANC110012.GeneralSettings CurrentSettings_ = this.CurrentSettings;
                    SatelliteType CurrentSatellite_ = this.CurrentSatellite;
                    List<OrigenStruct> OrigenesConsultados_ = this.OrigenesConsultados;
                    List<CLS_AgrupacionesInfo> AgrupacionesList_ = this.AgrupacionesList;

                    SetProgramMessage("Cargando comprobantes del mes y año seleccionado...");

                    callback2.RunMethod(new Thread(() =>
                    {
                        SearchData(origenes, AgrupacionIdList, AgrupacionesList_, OrigenesConsultados_, CurrentSettings_, Anio, Mes, CurrentSatellite_);
                    }));
                }
            }
            catch (Exception ex)
            {
                this.bEnableEvents = true;

                MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        #region Thread


        /// <summary>
        /// Runs on the worker thread. It fetches the monthly summary and reports "FINISHED" with
        /// the table in Obj; any exception is caught and reported as "ERROR" with a message
        /// prefixed by the method name, never rethrown.
        /// </summary>
        private void SearchMonthlySummary(CLS_gMaestraBAL gMaestraBAL, int Anio, int Mes, string Origen)
        {
            try
            {
                DataTable response = gMaestraBAL.GetResumenMensual(Anio, Mes, false, Origen);

                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "FINISHED",
                    Obj = response
                });
            }
            catch (Exception e)
            {
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    MssgError = string.Format("SearchMonthlySummary: {0}", e.Message)
                });
            }
        }

        /// <summary>
        /// Runs on the worker thread. It works out which origins the groupings need, loads every
        /// listed origin not yet queried, splits the vouchers into valid and cancelled lists and
        /// reports them in a dictionary with "FINISHED"; any failure is reported as "ERROR".
        /// </summary>
        private void SearchData(string origenes, List<int> AgrupacionIdList, List<CLS_AgrupacionesInfo> AgrupacionesList, List<OrigenStruct> OrigenesConsultados, xANC110012.GeneralSettings CurrentSettings,
                int Anio, string Mes, SatelliteType CurrentSatellite)
        {
            try
            {
                //是否查询客户
                bool queryClientesData = false;

                //是否查询proveedor
                bool queryProveedorData = false;

                //是否查询Recibos de Nómina
                bool queryRecibosNominaData = false;

                // Uses the same rule as the UI version: one flag for each of the three known
                // origins that appears among the selected groupings.
                foreach (int Agrupacion in AgrupacionIdList)
                {
                    if (AgrupacionesList.Exists(x => x.Origen == "Clientes" && x.Id == Agrupacion))
                        queryClientesData = true;
                    if (AgrupacionesList.Exists(x => x.Origen == "Proveedores" && x.Id == Agrupacion))
                        queryProveedorData = true;
                    if (AgrupacionesList.Exists(x => x.Origen == "Recibos de Nómina" && x.Id == Agrupacion))
                        queryRecibosNominaData = true;
                }

                if (!queryClientesData)
                {
                    origenes = this.RemoveOrigen(origenes, "Clientes");
                }
                else
                {
                    AddOrigen("Clientes");
                }


                if (!queryProveedorData)
                {
                    origenes = this.RemoveOrigen(origenes, "Proveedores");
                }
                else
                {
                    AddOrigen("Proveedores");
                }

                if (!queryRecibosNominaData)
                {
                    origenes = this.RemoveOrigen(origenes, "Recibos de Nómina");
                }
                else
                {
                    AddOrigen("Recibos de Nómina");
                }

                // These lists are local and new on each call, so the result holds only the
                // vouchers loaded by this call.
                List<CLS_gMaestraInfo> m_gMaestraVigeList = new List<CLS_gMaestraInfo>();
                List<CLS_gMaestraInfo> m_gMaestraCancList = new List<CLS_gMaestraInfo>();

                // Both tax tables are sent exactly as they were created here; nothing in this
                // method adds rows to them.
                DataTable dtNombresImpuestos = new DataTable();
                DataTable dtFacturasImpuestos = new DataTable();

                if (!string.IsNullOrEmpty(origenes))
                {
                    // Sends status text in StrValue as a "MESSAGE" step before the queries start.
                    callback2.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "MESSAGE",
                        StrValue = "Obtener información del mes y año seleccionados..."
                    });

                    string[] arrOrigenes = origenes.Split(',');
                    // An origin is marked as queried only after every origin loaded, so one whose load
                    // failed is queried again on the next selection.
                    var consultados = new List<string>();
                    for (int iO = 0; iO < arrOrigenes.Length; iO++)
                    {
                        string origen = arrOrigenes[iO];

                        //aqui vamos a cargar los archivos del mes y año selecionados
                        if (OrigenesConsultados.Exists(x => x.Nombre == origen.Replace("'", string.Empty) && !x.Consultado))
                        {
                            // Saves the unquoted name so the origin can be marked as queried after
                            // the loop.
                            consultados.Add(origen.Replace("'", string.Empty));

                            // Reads the general configuration again for each origin, so the choice
                            // of query below follows the current setting.
                            generalConfig = generalConfigBAL.GetGeneralConfigInfo();
                            List<CLS_gMaestraInfo> List = new List<CLS_gMaestraInfo>();
                            // When EstadoDeCuentaCombustible is set, the vouchers come from
                            // GetEntityObjectsbyMesAño2; otherwise they come from
                            // GetEntityObjectsbyMesAño, with the same arguments.
                            if (generalConfig.EstadoDeCuentaCombustible)
                            {
                                List = CurrentSettings.m_gMaestraBAL.GetEntityObjectsbyMesAño2(Mes, Anio, false, CurrentSettings.FieldsMaestra, origen);
                            }
                            else
                            {
                                List = CurrentSettings.m_gMaestraBAL.GetEntityObjectsbyMesAño(Mes, Anio, false, CurrentSettings.FieldsMaestra, origen);
                            }
                            m_gMaestraVigeList.AddRange(List.FindAll(x => x.Cancelado == false));
                            m_gMaestraCancList.AddRange(List.FindAll(x => x.Cancelado == true));
                        }
                    }
                    consultados.ForEach(UpdateOrigen);
                }

                // The result is passed as one object under four fixed keys, and the receiver must
                // look them up by exactly these strings.
                Dictionary<string, object> datosImpuestos = new Dictionary<string, object>();
                datosImpuestos.Add("VIGENTES_LIST", m_gMaestraVigeList);
                datosImpuestos.Add("CANCELADOS_LIST", m_gMaestraCancList);
                datosImpuestos.Add("NOMBRES_IMPUESTOS", dtNombresImpuestos);
                datosImpuestos.Add("FACTURAS_IMPUESTOS", dtFacturasImpuestos);

                callback2.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "FINISHED",
                    Obj = datosImpuestos
                });


            }
            catch (Exception e)
            {
                // The error message starts with "SearchData:", which tells it apart from errors
                // raised by the summary search.
                callback2.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    MssgError = string.Format("SearchData: {0}", e.Message)
                });
            }
        }
        #endregion

        /// <summary>
        /// Fetches the vouchers for the given month, year, tax type and origins and reports them
        /// through callback_Excel in the order "MESSAGE", "EXPORT" and "FINISHED"; a failure sends
        /// only "ERROR". It writes no file itself, and the file name only travels with the "EXPORT"
        /// step.
        /// </summary>
        private void ExportExcel(
            int Anio,
            string Mes,
            int TipoImpuesto,
            string Origenes,
            CLS_gMaestraBAL gMaestraBAL,
            CLS_gMaestraInfo.FieldNames FieldsMaestra, string FileName)
        {
            try
            {
                bEnableEvents = false;

                // This message step puts its text in MssgGral, while SearchData puts its status
                // text in StrValue.
                callback_Excel.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "MESSAGE",
                    MssgGral = "Obteniendo comprobantes..."
                });

                DataTable data = gMaestraBAL.GetComprobantesByMesAñoAndImpuestos(
                    Mes,
                    Anio,
                    FieldsMaestra,
                    TipoImpuesto,
                    Origenes);

                // Sends the fetched table in Obj and the target file name in StrValue.
                callback_Excel.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "EXPORT",
                    Obj = data,
                    StrValue = FileName
                });

                // "FINISHED" is sent only after "EXPORT" returns, so it always follows the export
                // step.
                callback_Excel.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "FINISHED"
                });

            }
            catch (Exception e)
            {
                // Unlike the other workers, this one reports the raw exception message with no
                // method-name prefix.
                callback_Excel.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    MssgError = e.Message
                });
            }
        }

    }
}
