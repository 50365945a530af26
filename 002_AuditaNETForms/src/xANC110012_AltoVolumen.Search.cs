/*
 * Loads a monthly invoice summary and, from the groupings picked in it, the matching invoices for
 * the grid. Each handler uses bEnableEvents as a re-entry guard, clearing it on entry.
 * SearchSimpleButton_Click checks the year and month and starts SearchMonthlySummary on a worker
 * thread through callback. That worker stores the result in dtdataResumenMensual and reports
 * "FINISHED" or "ERROR" through callback.FireEvent. ctrL_GeneralAgrupacion1_FocuserRowChanged then
 * sums the "Comprobantes" counts of the selected groupings from that table to set the page count,
 * and starts SearchData through callback2. The two _OLD handlers run the same search synchronously
 * on the UI thread and fill the grid directly.
 */
using DevExpress.Utils;
using DevExpress.Utils.Extensions;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Registrator;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX;
using LORVAVEX.MINETRA.CoreFoundation;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.WinForms;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using System.Xml.Serialization;

namespace AuditaNET.Forms
{
    public partial class xANC110012_AltoVolumen : eBookGeneralRibbonForm
    {
        #region Form Events

        /// <summary>
        /// Only switches to the wait cursor and restores the cursor, the guard flag and the status
        /// message; it never cancels the close.
        /// </summary>
        private void xANC110012_AltoVolumen_FormClosing(object sender, FormClosingEventArgs e)
        {
            // While bEnableEvents is false another handler is running, so this one does nothing;
            // the finally block sets the flag back to true.
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    this.Cursor = Cursors.WaitCursor;
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    SetProgramMessage("");
                }
            }
        }

        /// <summary>
        /// Runs the monthly summary search synchronously on the UI thread. It resets the per-search
        /// invoice lists, the list of sources already queried and the tax tables, then fills the
        /// pivot control.
        /// </summary>
        private void SearchSimpleButton_Click_OLD(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    this.Cursor = Cursors.WaitCursor;

                    // Mostramos splashScreenManager1
                    if (!splashScreenManager1.IsSplashFormVisible)
                        splashScreenManager1.ShowWaitForm();

                    // Pumps pending window messages so the wait form and cursor are drawn before
                    // the synchronous queries block the UI thread.
                    Application.DoEvents();

                    // Any validation failure is thrown and lands in the catch below, which shows
                    // the message; the finally block still closes the wait form.
                    if (Convert.ToInt32(AnioSpinEdit.EditValue) < 2011)
                        throw new Exception("Debe establecer un año superior al 2010");

                    if (string.IsNullOrEmpty(MonthComboBoxEdit.SelectedItem.ToString()))
                        throw new Exception("Debe establecer un mes");


                    // Invoices and tax rows collect in these lists within one search, and the
                    // grouping handler appends to them. Recreating them here makes a new month
                    // start empty.
                    m_gMaestraCancList = new List<CLS_gMaestraInfo>();
                    m_gMaestraVigeList = new List<CLS_gMaestraInfo>();
                    this.OrigenesConsultados = new List<OrigenStruct>();                    
                    this.dtNombresImpuestos = new DataTable();
                    this.dtFacturasImpuestos = new DataTable();

                    splashScreenManager1.SetWaitFormDescription("Obteniendo el resumen mensual...");                    

                    // The pivot control gets the year and month name as state, while the query
                    // takes the month as SelectedIndex + 1. For example, the third item gives
                    // month 3.
                    ctrL_GeneralAgrupacion1.m_anio = Convert.ToInt32(AnioSpinEdit.EditValue);
                    ctrL_GeneralAgrupacion1.m_Mes = MonthComboBoxEdit.SelectedItem.ToString();
                    ctrL_GeneralAgrupacion1.IsCancelledVisible = this.m_IsCancelledVisible;
                    
                    // The summary honours the show-cancelled setting and the comma-separated
                    // source list in OrigenlabelControl.
                    ctrL_GeneralAgrupacion1.LoadPivotGridData(
                        CurrentSettings.m_gMaestraBAL.GetResumenMensual(
                         Convert.ToInt32(AnioSpinEdit.EditValue),
                         MonthComboBoxEdit.SelectedIndex + 1,
                         this.m_IsCancelledVisible,
                         OrigenlabelControl.Text));                    

                    ctrL_GeneralAgrupacion1.FocusedCellChanged();

                    // With ImportZalbeno off, both Zalbeno buttons are hidden. With it on, only
                    // the workers button is shown, and the export button's visibility is left as
                    // it was.
                    if (CurrentSettings.ImportZalbeno)
                        TrabajadoresZalbenobarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always;
                    else
                    {
                        ExportarZalbenobarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                        TrabajadoresZalbenobarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {                    
                    if (splashScreenManager1.IsSplashFormVisible)
                        splashScreenManager1.CloseWaitForm();   

                    bEnableEvents = true;
                    this.SetProgramMessage("");
                    this.Cursor = Cursors.Default;
                }
            }
        }


        /// <summary>
        /// Loads the invoices for the groupings selected in the pivot synchronously. Each source is
        /// queried at most once per search, results are accumulated, cancelled invoices are added
        /// when visible, and the filtered list goes to the grid with columns set by the invoice
        /// type.
        /// </summary>
        private void ctrL_GeneralAgrupacion1_FocuserRowChanged_OLD(object sender, EventArgs e)
        {
            try
            {
                // The grid is emptied first, so it stays empty when nothing is selected or a query
                // fails.
                ImportGrid2Control1.DataSource = null;
                if (ctrL_GeneralAgrupacion1.AgrupacionIdList.Count == 0)
                    TrabajadoresZalbenobarButtonItem.Enabled = false;

                string Origen = "";
                string TipoComprobante = "";
                string origenes = OrigenlabelControl.Text;
                bool Clientesselected = false;
                bool Proveedoresselected = false;
                bool Nominaselected = false;
                
                // Marks each of the three known sources that has at least one selected grouping,
                // looked up by Id and Origen in AgrupacionesList.
                foreach (int Agrupacion in ctrL_GeneralAgrupacion1.AgrupacionIdList)
                {
                    if (this.AgrupacionesList.Exists(x => x.Origen == "Clientes" && x.Id == Agrupacion))
                        Clientesselected = true;

                    if (this.AgrupacionesList.Exists(x => x.Origen == "Proveedores" && x.Id == Agrupacion))
                        Proveedoresselected = true;

                    if (this.AgrupacionesList.Exists(x => x.Origen == "Recibos de Nómina" && x.Id == Agrupacion))
                        Nominaselected = true;
                }

                // Sources with no selected grouping are removed from the local copy of the label
                // text, so only selected sources are queried. The label itself is not changed
                // here.
                if (!Clientesselected)
                    origenes = RemoveOrigen(origenes, "Clientes");
                else
                    AddOrigen("Clientes");

                if (!Proveedoresselected)
                    origenes = RemoveOrigen(origenes, "Proveedores");
                else
                    AddOrigen("Proveedores");

                if (!Nominaselected)
                    origenes = RemoveOrigen(origenes, "Recibos de Nómina");
                else
                    AddOrigen("Recibos de Nómina");

                // If every source was removed, no query runs and the code below works on whatever
                // m_gMaestraList already holds.
                if (!string.IsNullOrEmpty(origenes))
                {
                    if (!splashScreenManager1.IsSplashFormVisible)
                        splashScreenManager1.ShowWaitForm();

                    splashScreenManager1.SetWaitFormDescription("Obtener información del mes y año seleccionados...");

                    // The list is split on commas. Entries may carry single quotes, which are
                    // stripped only for the OrigenesConsultados lookup and UpdateOrigen; the query
                    // receives the entry as it is.
                    string[] Origenes = origenes.Split(',');
                    for (int i = 0; i < Origenes.Length; i++)
                    {
                        string origen = Origenes[i];
                        // Each source is queried only once per search. The quotes in the source
                        // list are stripped before it is matched against OrigenesConsultados, and
                        // UpdateOrigen marks the source as done once its invoices are loaded.
                        if (this.OrigenesConsultados.Exists(x => x.Nombre == origen.Replace("'", string.Empty) && x.Consultado == false))
                        {                            
                            // This query passes false as its third argument for every source.
                            // Cancelled records are split out by their Cancelado flag on the next
                            // lines.
                            List<CLS_gMaestraInfo> m_gMaestraList_ = this.CurrentSettings.m_gMaestraBAL.GetEntityObjectsbyMesAño(
                            MonthComboBoxEdit.SelectedItem.ToString(), Convert.ToInt32(AnioSpinEdit.EditValue), false, this.CurrentSettings.FieldsMaestra, origen);

                            this.m_gMaestraVigeList.AddRange(m_gMaestraList_.FindAll(x => x.Cancelado == false));
                            this.m_gMaestraCancList.AddRange(m_gMaestraList_.FindAll(x => x.Cancelado == true));

                            UpdateOrigen(origen.Replace("'", string.Empty));
                            

                            //  Obtenemos los impuestos
                            if (this.CurrentSettings.ShowTaxes)
                            {
                                base.SetProgramMessage(" Cargando Impuestos...");

                                DataTable Facturas_Impuestos_ = new DataTable();

                                // When ShowTaxesSum and ShowTaxesDetail are both set, the sum
                                // query wins. With neither set, the table stays empty and no
                                // columns are added.
                                if(this.CurrentSettings.ShowTaxesSum)
                                {
                                    // The AuditaNET satellite uses the plain query; every other
                                    // satellite type uses the 3_3 variant.
                                    Facturas_Impuestos_ = this.CurrentSatellite == SatelliteType.AuditaNET ?
                                    this.CurrentSettings.m_gMaestraBAL.GetFacturasAndImpuestosbyMesAñoSum(MonthComboBoxEdit.SelectedItem.ToString(), Convert.ToInt32(AnioSpinEdit.EditValue), origen) :
                                    this.CurrentSettings.m_gMaestraBAL.GetFacturasAndImpuestosbyMesAñoSum3_3(MonthComboBoxEdit.SelectedItem.ToString(), Convert.ToInt32(AnioSpinEdit.EditValue), origen);                                    
                                }                                    
                                else if (this.CurrentSettings.ShowTaxesDetail)
                                {
                                    Facturas_Impuestos_ = this.CurrentSatellite == SatelliteType.AuditaNET ?
                                        this.CurrentSettings.m_gMaestraBAL.GetFacturasAndImpuestosbyMesAño(MonthComboBoxEdit.SelectedItem.ToString(), Convert.ToInt32(AnioSpinEdit.EditValue), origen) :
                                        this.CurrentSettings.m_gMaestraBAL.GetFacturasAndImpuestosbyMesAño3_3(MonthComboBoxEdit.SelectedItem.ToString(), Convert.ToInt32(AnioSpinEdit.EditValue), origen);
                                }                                    

                                if (Facturas_Impuestos_ != null && Facturas_Impuestos_.Rows.Count > 0)
                                {
                                    // ToTable(true, "IMP") gives the distinct tax names of this
                                    // source, merged into the running list of names across
                                    // sources.
                                    DataTable dtNombresImpuestos_ = Facturas_Impuestos_.DefaultView.ToTable(true, new string[] { "IMP" });
                                    if (dtNombresImpuestos_ != null)
                                        this.dtNombresImpuestos.Merge(dtNombresImpuestos_);

                                    // Tax rows of every queried source accumulate here, presumably
                                    // for the unbound-column handler to read.
                                    this.dtFacturasImpuestos.Merge(Facturas_Impuestos_);
                                }

                                //  Recorremos la lista de impuestos para crear las columnas
                                foreach (DataRow Impuesto in this.dtNombresImpuestos.Rows)
                                {
                                    string FieldName = Impuesto["IMP"].ToString();

                                    //  Verificamos que un columna con el nombre del impuesto no exista

                                    int TotalColumns = ImportGrid1View.Columns.Count;
                                    // Counts the columns whose FieldName differs from the tax
                                    // name. With 10 columns and none named "IVA", the count is 10
                                    // and the column is added; if one matches, the count is 9 and
                                    // nothing happens.
                                    int CanANhadirColumna = 0;
                                    foreach (GridColumn col in ImportGrid1View.Columns)
                                    {
                                        if (FieldName != col.FieldName)
                                            CanANhadirColumna++;
                                    }

                                    // Each new tax column is unbound decimal data, shown as
                                    // currency ("c2"), with a column summary that sums its values.
                                    if (CanANhadirColumna == TotalColumns)
                                    {
                                        // Se añade la nueva columna
                                        GridColumn gridcol = this.ImportGrid1View.Columns.AddField(FieldName);
                                        gridcol.Name = FieldName;
                                        gridcol.Caption = FieldName;
                                        gridcol.Visible = true;
                                        gridcol.FieldName = FieldName;
                                        gridcol.UnboundType = DevExpress.Data.UnboundColumnType.Decimal;
                                        gridcol.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
                                        gridcol.DisplayFormat.FormatString = "c2";
                                        gridcol.SummaryItem.FieldName = gridcol.FieldName;
                                        gridcol.SummaryItem.DisplayFormat = "{0:C}";
                                        gridcol.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum;
                                        // The handler is attached once for each column added in
                                        // this loop.
                                        this.ImportGrid1View.CustomUnboundColumnData += this.ImportGrid1View_CustomUnboundColumnData;
                                        // Added field names are kept in columnasNuevas.
                                        this.columnasNuevas.Add(gridcol.FieldName);
                                    }
                                }

                                base.SetProgramMessage("");                                
                            }                            
                        }
                    }

                    // Rebuilt from the accumulated lists on each call. If Clientes was loaded
                    // earlier and Proveedores is now also selected, only Proveedores is queried,
                    // and the grid source holds both.
                    this.m_gMaestraList = new List<CLS_gMaestraInfo>();
                    
                    // Records with an ID of zero or less are left out of the active list.
                    if (this.m_gMaestraVigeList != null && this.m_gMaestraVigeList.Count > 0)
                        this.m_gMaestraList = this.m_gMaestraVigeList.FindAll(x => x.ID > 0);

                    // Cancelled records are added only when m_IsCancelledVisible is set.
                    if (this.m_gMaestraCancList != null && this.m_gMaestraCancList.Count > 0)
                        if (this.m_IsCancelledVisible)
                            this.m_gMaestraList.AddRange(this.m_gMaestraCancList);

                    // Sorting by ID interleaves the added cancelled records with the active ones.
                    this.m_gMaestraList.Sort((x, y) => x.ID.CompareTo(y.ID));
                }

                // Needs both loaded invoices and at least one selected grouping; otherwise the
                // grid stays empty from the start of the method.
                if (m_gMaestraList != null && m_gMaestraList.Count > 0 && this.ctrL_GeneralAgrupacion1.AgrupacionIdList != null && this.ctrL_GeneralAgrupacion1.AgrupacionIdList.Count > 0)
                {
                    this.Cursor = Cursors.WaitCursor;
                    TempGridCheckMarkSelection.ClearSelection();
                    // Only invoices whose AgrupacionId is in the selection reach the grid, in the
                    // order of the selection list.
                    List<CLS_gMaestraInfo> m_gMaestraListFilter = new List<CLS_gMaestraInfo>(); ;
                    TrabajadoresZalbenobarButtonItem.Enabled = false;

                    foreach (int Agrupacion in ctrL_GeneralAgrupacion1.AgrupacionIdList)
                    {
                        // A grouping with no loaded invoices adds nothing.
                        List<CLS_gMaestraInfo> listAgrupacion = m_gMaestraList.FindAll(x => x.AgrupacionId == Agrupacion);
                        if (listAgrupacion != null && listAgrupacion.Count > 0)
                        {
                            foreach (CLS_gMaestraInfo filtro in listAgrupacion)
                            {
                                // The Zalbeno workers button is enabled when any selected invoice
                                // is an "egreso" payroll receipt.
                                if (filtro.Origen.Trim() == "Recibos de Nómina" && string.Equals(filtro.TipoComprobante, "egreso"))
                                    TrabajadoresZalbenobarButtonItem.Enabled = true;

                                // Total, Subtotal, Iva and Descuento are each passed through
                                // ToCurrency with the record, then SeConvirtioMXN is set. These
                                // are the same objects held in m_gMaestraList.
                                filtro.Total = ToCurrency(filtro.Total, filtro);
                                filtro.Subtotal = ToCurrency(filtro.Subtotal, filtro);
                                filtro.Iva = ToCurrency(filtro.Iva, filtro);
                                filtro.Descuento = ToCurrency(filtro.Descuento, filtro);
                                filtro.SeConvirtioMXN = true;
                                m_gMaestraListFilter.Add(filtro);
                                // Origen and TipoComprobante end up holding the values of the last
                                // record processed, and only they choose the layout below.
                                Origen = filtro.Origen;
                                TipoComprobante = filtro.TipoComprobante.Trim().ToUpper();
                            }
                        }
                    }

                    // An empty Origen means no record passed the filter, so the column layout is
                    // left unchanged.
                    if (!string.IsNullOrEmpty(Origen))
                    {
                        verifyGridLayout(Origen);
                        // For "PAGO" records, the discount, total, currency, version and payment
                        // form/method columns are hidden, and the payment date and amount columns
                        // are shown.
                        if (TipoComprobante == "PAGO")
                        {
                            DescuentoGridColumn.Visible = false;
                            TotalGridColumn.Visible = false;
                            MonedaGridColumn.Visible = false;
                            VersionGridColumn.Visible = false;
                            FormaDePagoGridColumn.Visible = false;
                            MetodoDePagoGridColumn.Visible = false;
                            FechaPagoGridColumn.Visible = true;
                            MontoPagoGridColumn.Visible = true;
                        }
                        else
                        {
                            // For every other type, those columns are shown again and the payment
                            // amount is hidden. The payment date column stays visible only when
                            // the source is "Recibos de Nómina".
                            DescuentoGridColumn.Visible = true;
                            TotalGridColumn.Visible = true;
                            MonedaGridColumn.Visible = true;
                            VersionGridColumn.Visible = true;
                            FormaDePagoGridColumn.Visible = true;
                            MetodoDePagoGridColumn.Visible = true;

                            ///  Validamos la fecha de pago                            
                            if (!string.Equals(Origen, "Recibos de Nómina".Trim()))
                                FechaPagoGridColumn.Visible = false;

                            MontoPagoGridColumn.Visible = false;
                        }
                    }


                    ImportGrid2Control1.DataSource = m_gMaestraListFilter;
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
                // Whatever path the method took, the cursor, wait form, guard flag and status
                // message are restored.
                this.Cursor = Cursors.Default;
                if (splashScreenManager1.IsSplashFormVisible)
                    splashScreenManager1.CloseWaitForm();

                bEnableEvents = true;
                this.SetProgramMessage("");
            }
        }

        /// <summary>
        /// Starts the monthly summary query on a worker thread. The year and month are checked
        /// first, and each rejection restores bEnableEvents before returning.
        /// </summary>
        private void SearchSimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    // The summary starts only when no previous summary thread is alive. A click
                    // while one runs does nothing further.
                    if (callback.ThreadToRun == null || !callback.ThreadToRun.IsAlive)
                    {
                        if (Convert.ToInt32(AnioSpinEdit.EditValue) < 2011)
                        {
                            MessageBox.Show("Debe establecer un año superior al 2010.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            bEnableEvents = true;
                            return;
                        }

                        // With no month chosen SelectedItem is null, and this message is shown.
                        if (MonthComboBoxEdit.SelectedItem == null || string.IsNullOrEmpty(MonthComboBoxEdit.SelectedItem.ToString()))
                        {
                            MessageBox.Show("Debe establecer un mes.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            bEnableEvents = true;
                            return;
                        }

                        LoadingSplash.Show("Espere un momento", "Cargando resumen mensual...");

                        // MesSeleccionado and AnioSeleccionado keep the searched month and year,
                        // and the grouping handler reads them instead of the controls. Changing
                        // the controls after a search does not change the invoice query.
                        MesSeleccionado = MonthComboBoxEdit.SelectedItem.ToString();
                        AnioSeleccionado = Convert.ToInt32(AnioSpinEdit.EditValue);

                        // Paging goes back to page 1 and the RFC receptor, RFC emisor and UUID
                        // filters are cleared with their label, so the new month starts
                        // unfiltered.
                        PagetextEdit.Text = "1";  
                        _isOrigLoad = true;
                        _glbRFCReceptor = string.Empty;
                        _glbRFCEmisor = string.Empty;
                        _glbUUID = string.Empty;
                        lblBusquedaEspeciflabelControl.Text = string.Empty;
                        int Anio = AnioSeleccionado;
                        // The month number is the month name's position in the combo items plus
                        // one. For example, the first item gives 1.
                        int Mes = MonthComboBoxEdit.Properties.Items.IndexOf(MesSeleccionado) + 1;
                        string Origen = OrigenlabelControl.Text;

                        // The pivot and the paging buttons are disabled while the worker runs. On
                        // this path, this method does not enable them again.
                        ctrL_GeneralAgrupacion1.pivot.Enabled = false;
                        NextsimpleButton.Enabled = false;
                        PrevsimpleButton.Enabled = false;
                        base.SetProgramMessage("Cargando resumen mensual...");

                        // Year, month and source are copied into locals on the UI thread before
                        // the thread starts. m_IsCancelledVisible is read inside the lambda, when
                        // the thread runs.
                        callback.RunMethod(new Thread(() => SearchMonthlySummary(this.CurrentSettings.m_gMaestraBAL, Anio, Mes, m_IsCancelledVisible, Origen)));                        
                    }
                }
                catch (Exception ex)
                {
                    bEnableEvents = true;
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally { }
            }
        }

        /// <summary>
        /// Starts the invoice search for the selected groupings on a worker thread, after computing
        /// the page count from the monthly summary.
        /// </summary>
        private void ctrL_GeneralAgrupacion1_FocuserRowChanged(object sender, EventArgs e)
        {
            try
            {
                // A new search starts only when no invoice search thread is alive. Otherwise the
                // selection change is ignored.
                if (callback2.ThreadToRun == null || !callback2.ThreadToRun.IsAlive)
                {
                    bEnableEvents = false;

                    // The page box is set to "1" and then read back, so the page passed to
                    // SearchData is always 1 here.
                    PagetextEdit.Text = "1";                    
                    ctrL_GeneralAgrupacion1.pivot.Enabled = false;
                    NextsimpleButton.Enabled = false;
                    PrevsimpleButton.Enabled = false;
                    LoadingSplash.Show("Espere un momento", "Cargando comprobantes del mes y año seleccionado...");

                    string origenes = OrigenlabelControl.Text;
                    // Settings, satellite, source lists and flags are copied into locals for the
                    // lambda. The lists are references, so the worker shares the same List objects
                    // as the form.
                    List<int> AgrupacionIdList = ctrL_GeneralAgrupacion1.AgrupacionIdList;
                    int Anio = AnioSeleccionado;
                    int page = Convert.ToInt32(PagetextEdit.Text);
                    int filas = _Filas;
                    string Mes = MesSeleccionado;
                    xANC110012.GeneralSettings CurrentSettings_ = this.CurrentSettings;
                    SatelliteType CurrentSatellite_ = this.CurrentSatellite;
                    List<OrigenStruct> OrigenesConsultados_ = this.OrigenesConsultados;
                    bool IsCancelledVisible = this.m_IsCancelledVisible;
                    List<CLS_AgrupacionesInfo> AgrupacionesList_ = this.AgrupacionesList;

                    _isOrigLoad = true;
                    _glbRFCReceptor = string.Empty;
                    _glbRFCEmisor = string.Empty;
                    _glbUUID = string.Empty;
                    lblBusquedaEspeciflabelControl.Text = string.Empty;

                    // The page count comes from dtdataResumenMensual, filled by
                    // SearchMonthlySummary, so the summary search has to finish first. If the
                    // table is null, Select throws into the catch below.
                    int TotalPaginasCalculo = 0;                    
                    int TotalComprobantesCalculo = 0;                    
                    foreach (int valor in AgrupacionIdList)
                    {
                        // Selects the summary rows of one grouping with a filter such as
                        // "AgrupacionId=5".
                        DataRow[] rows = dtdataResumenMensual.Select(string.Format("AgrupacionId={0}", valor));
                        if (rows != null && rows.Count() > 0)
                        {
                            foreach (DataRow dr in rows)
                            {
                                // Single quotes are stripped from the cell, and blank or
                                // whitespace cells are skipped.
                                string CountDoc = dr["Comprobantes"].ToString().Replace("'", "");
                                if (!string.IsNullOrWhiteSpace(CountDoc))
                                {                                    
                                    // This adds the stripped CountDoc, so quotes in the cell do
                                    // not make Convert.ToInt32 throw.
                                    TotalComprobantesCalculo += Convert.ToInt32(CountDoc);
                                }
                            }
                        }
                    }

                    // Pages are the ceiling of invoices divided by _Filas. For example, 250
                    // invoices at 100 rows give 2.5, which becomes 3 pages.
                    double TotalComprobantes = Convert.ToDouble(TotalComprobantesCalculo);
                    double filtros = Convert.ToDouble(this._Filas);
                    double sumFiltros = TotalComprobantes / filtros;                    
                    TotalPaginasCalculo = (int)Math.Ceiling(sumFiltros);
                    // Zero invoices give zero pages, which is raised to 1 so the page box never
                    // reads 0.
                    if (TotalPaginasCalculo == 0)
                        TotalPaginasCalculo = 1;

                    TotalPagtextEdit.Text = TotalPaginasCalculo.ToString();

                    SetProgramMessage("Cargando comprobantes del mes y año seleccionado...");

                    // The three filters passed here were cleared just above, so they are empty
                    // strings.
                    callback2.RunMethod(new Thread(() => SearchData(
                         origenes, AgrupacionIdList, AgrupacionesList_, OrigenesConsultados_, CurrentSettings_, Anio, Mes, page, filas, CurrentSatellite_, IsCancelledVisible, 
                         _glbRFCReceptor, _glbRFCEmisor, _glbUUID, false, 0)));
                } 
            }
            catch (Exception ex)
            {
                // Undoes what the try block set up: the flag, the splash (if it exists), the pivot
                // and the paging buttons.
                bEnableEvents = true;
                LoadingSplash?.Hide();
                ctrL_GeneralAgrupacion1.pivot.Enabled = true;
                NextsimpleButton.Enabled = true;
                PrevsimpleButton.Enabled = true;
                MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }
        #endregion

        #region Métodos
        /// <summary>
        /// Runs on the worker thread. It settles the project connection, reloads the satellite
        /// settings, queries the monthly summary, stores it in dtdataResumenMensual and reports the
        /// result through callback instead of touching controls.
        /// </summary>
        private void SearchMonthlySummary(CLS_gMaestraBAL gMaestraBAL, int Anio, int Mes, bool MostrarCancelados, string Origen)
        {
            try
            {
                // First looks up a project by month, year and company RFC.
                string connectionString = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes.CLS_Proyectos.VerifySelectProject(Mes, Anio, CompanyInfo.Rfc);
                // If that gives no connection string, the project is selected by ProjectId, and
                // the string falls back to CONN_STRING_BOOK.
                if (string.IsNullOrWhiteSpace(connectionString))
                {
                    LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes.CLS_Proyectos.VerifySelectProject(ProjectId);
                    connectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK;
                }

                LoadSettingsSatellite();

                // The field holds an empty table while the query runs. If GetResumenMensual
                // throws, it stays empty, so a later grouping selection counts zero invoices and
                // shows 1 page.
                dtdataResumenMensual = new DataTable();               
                DataTable dtdataResumenMensual_ = gMaestraBAL.GetResumenMensual(Anio, Mes, MostrarCancelados, Origen);
                this.dtdataResumenMensual = dtdataResumenMensual_;

                // "FINISHED" carries the summary table in Obj.
                callback.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "FINISHED",
                    Obj = dtdataResumenMensual_
                });
            }
            catch (Exception ex)
            {
                // Every exception in this method becomes an "ERROR" response whose message is
                // prefixed with the method name, so nothing is thrown out of the worker thread.
                callback.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "ERROR",
                    MssgError = $"SearchMonthlySummary: {ex.Message}"
                });
            }
        }
        #endregion
    }
}
