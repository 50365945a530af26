/*
 * Runs the paged document search of the high-volume screen on a background task, applies its
 * results on the UI through callback handlers, and holds the ribbon actions that work on rows
 * checked in the document grid. SearchData works out which origins the chosen groupings cover,
 * queries one page of records from the business layer of the current satellite, and reports each
 * step through callback2 as a string tag. Callback_GralCallBack2 reacts to those tags: NEWPAGE
 * clears the accumulated lists and tables, then FINISHED refills them and rebinds the grid, so the
 * two must arrive in that order. Callback_GralCallBack handles the same kind of tags for the pivot
 * summary. Most action handlers share bEnableEvents as a busy flag: they run only when it is true,
 * clear it while working and set it back afterwards.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Windows.Forms;

using DevExpress.Data;
using DevExpress.LookAndFeel;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;
using DevExpress.XtraGrid.Views.Layout;
using DevExpress.XtraLayout;
using DevExpress.XtraPivotGrid;
using DevExpress.XtraPrinting;
using DevExpress.XtraSplashScreen;

using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;

namespace AuditaNET.Forms
{
    public partial class xANC110012_AltoVolumen : eBookGeneralRibbonForm
    {
        #region TRHEADS
        /// <summary>
        /// Background worker for one page of the search. It never returns a value; every outcome
        /// goes out through callback2 as MESSAGE, CHANGEPAGE, NEWPAGE, ISESPEC, INFO, FINISHED or
        /// ERROR. FINISHED carries a dictionary with the vigentes list, the cancelled list and two
        /// tax tables. When origenes ends up empty, no query runs and FINISHED still arrives with
        /// empty lists.
        /// </summary>
        private void SearchData(string origenes, List<int> AgrupacionIdList, List<CLS_AgrupacionesInfo> AgrupacionesList,
          List<OrigenStruct> OrigenesConsultados, xANC110012.GeneralSettings CurrentSettings,
          int Anio, string Mes, int page, int filas, SatelliteType CurrentSatellite, bool IsCancelledVisible, string pRFCReceptor, string pRFCEmisor, string pUUID, Boolean isApage = false, int oper = 0)
        {
            try
            {
                bool HasProveedores = false;
                bool HasClientes = false;
                bool HasNominas = false;
                // While origins are being loaded, the RFC and UUID filters are cleared so the
                // query is not narrowed by values left over from an earlier search.
                if(_isOrigLoad)
                {
                    pRFCEmisor = string.Empty;
                    pRFCReceptor = string.Empty;
                    pUUID = string.Empty;
                }
                // A grouping counts toward an origin only if AgrupacionesList holds an entry with
                // both that Id and that Origen name. Ids in AgrupacionIdList with no match raise
                // no flag.
                foreach (int Agrupacion in AgrupacionIdList)
                {
                    if (AgrupacionesList.Exists(x => x.Origen == "Clientes" && x.Id == Agrupacion)) HasClientes = true;
                    if (AgrupacionesList.Exists(x => x.Origen == "Proveedores" && x.Id == Agrupacion)) HasProveedores = true;
                    if (AgrupacionesList.Exists(x => x.Origen == "Recibos de Nómina" && x.Id == Agrupacion)) HasNominas = true;
                }

                // RemoveOrigen returns a new string that must be assigned back, while AddOrigen is
                // called for its effect only. Afterwards origenes lists only the origins with at
                // least one selected grouping.
                if (!HasClientes) { origenes = RemoveOrigen(origenes, "Clientes"); }
                else AddOrigen("Clientes");

                if (!HasProveedores) { origenes = RemoveOrigen(origenes, "Proveedores"); }
                else AddOrigen("Proveedores");

                if (!HasNominas) { origenes = RemoveOrigen(origenes, "Recibos de Nómina"); }
                else AddOrigen("Recibos de Nómina");
                List<CLS_gMaestraInfo> PrimaryList = new List<CLS_gMaestraInfo>();
                List<CLS_gMaestraInfo> CanceledList = new List<CLS_gMaestraInfo>();

                DataTable dtRetencionesImpuestos = new DataTable();
                DataTable dtFacturasImp = new DataTable();

                // If every origin was removed above, this block is skipped and FINISHED is sent
                // with empty lists and tables.
                if (!string.IsNullOrEmpty(origenes))
                {
                    callback2.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "MESSAGE", StrValue = "Obtener información del mes y año seleccionados..." });

                    string[] OrigenesArray = origenes.Split(',');

                    foreach (string origen in OrigenesArray)
                    {
                        // Entries split from origenes may carry single quotes, so these are
                        // stripped before matching OrigenStruct.Nombre. When isApage is true,
                        // every listed origin is passed to UpdateOrigen, whether or not it was
                        // already consulted.
                        if (OrigenesConsultados.Exists(x => x.Nombre == origen.Replace("'", string.Empty) && !x.Consultado) || isApage)
                        {
                            UpdateOrigen(origen.Replace("'", string.Empty));
                        }
                    }

                    // Rows to skip for the requested page. For example, page 3 with filas 50 gives
                    // skip 100, so the query returns rows 101 to 150.
                    int skip = (page - 1) * filas;
                    List<CLS_gMaestraInfo> ListGeneral = new List<CLS_gMaestraInfo>();
                    // Only the AuditaNET and Guardata satellites are queried. AuditaNET uses a
                    // fresh CLS_gMaestraSAT_BAL, while Guardata uses the BAL held in
                    // CurrentSettings. Both get the same arguments, including a reference to
                    // callback2.
                    if (CurrentSatellite == SatelliteType.AuditaNET)
                    {
                        LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL comprobantesBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL();
                        ListGeneral = (List<CLS_gMaestraInfo>)comprobantesBAL.GetEntityObjectsbyMesAñoNewSP(Mes, Anio, false, "", DateTime.Now, DateTime.Now, false, skip, filas, origenes, AgrupacionIdList, IsCancelledVisible, ref this.callback2, pRFCReceptor, pRFCEmisor, pUUID);
                    }
                    if (CurrentSatellite == SatelliteType.Guardata)
                    {
                        ListGeneral = (List<CLS_gMaestraInfo>)CurrentSettings.m_gMaestraBAL.GetEntityObjectsbyMesAñoNewSP(Mes, Anio, false, "", DateTime.Now, DateTime.Now, false, skip, filas, origenes, AgrupacionIdList, IsCancelledVisible, ref this.callback2, pRFCReceptor, pRFCEmisor, pUUID);
                    }

                    if (!_isOrigLoad)
                    {
                        var paginas = 0;
                        var totalRegistros = 0;
                        totalRegistros = ListGeneral.Count;
                        Double total = Convert.ToDouble(totalRegistros);
                        Double filasGrid = Convert.ToDouble(_Filas);
                        Double totalPages = total / filasGrid;
                        paginas = (int)Math.Ceiling(totalPages);
                    }

                    if (ListGeneral != null && ListGeneral.Count > 0)
                    {
                        // Operations 1 and 2 both report the page actually fetched, so the page
                        // box shows it. Other values of oper leave that box alone.
                        if (oper == 1)
                        {
                            callback2.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CHANGEPAGE", IntValue = page});
                        }
                        if (oper == 2)
                        {
                            callback2.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CHANGEPAGE", IntValue = page });
                        }
                        // NEWPAGE must go out before FINISHED, because the UI handler empties its
                        // accumulated lists on NEWPAGE and fills them on FINISHED.
                        callback2.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "NEWPAGE" });
                        callback2.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ISESPEC", BoolValue = true });
                    }
                    else
                    {
                        // An empty page turns off the specific-search and export buttons only
                        // during origin loading. Otherwise those buttons keep their current state,
                        // and the user gets an INFO message naming the empty page.
                        if (_isOrigLoad)
                        {
                            callback2.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ISESPEC", BoolValue = false });
                        }
                        callback2.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "NEWPAGE" });
                        callback2.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "INFO", StrValue = string.Format("Página {0} sin registros", page) });
                    }

                    // The page is split on Cancelado, so every record goes into exactly one of the
                    // two lists.
                    PrimaryList.AddRange(ListGeneral.FindAll(x => !x.Cancelado));
                    CanceledList.AddRange(ListGeneral.FindAll(x => x.Cancelado));
                }

                // The two tax tables are always empty here. The receiving handler merges them
                // anyway, so the dictionary must always hold all four keys.
                Dictionary<string, object> retObj = new Dictionary<string, object>();
                retObj.Add("VIGENTES_LIST", PrimaryList);
                retObj.Add("CANCELADOS_LIST", CanceledList);
                retObj.Add("NOMBRES_IMPUESTOS", dtRetencionesImpuestos);
                retObj.Add("FACTURAS_IMPUESTOS", dtFacturasImp);

                callback2.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED", Obj = retObj });
            }
            catch (Exception ex)
            {
                // Any failure is turned into an ERROR step, prefixed with the method name, so the
                // UI handler can close the splash and re-enable controls.
                callback2.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = string.Format("SearchData: {0}", ex.Message) });
            }
        }

        /// <summary>
        /// UI-side handler for the pivot summary steps. It knows only ERROR, MESSAGE and FINISHED
        /// and ignores every other tag.
        /// </summary>
        private void Callback_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                switch (e.Response.StepCustom)
                {
                    // ERROR restores the UI before showing the message: the splash is closed, the
                    // pivot and the paging buttons are enabled again, and bEnableEvents is set
                    // back to true.
                    case "ERROR":
                        SetProgramMessage(String.Empty);
                        LoadingSplash.Hide();
                        ctrL_GeneralAgrupacion1.pivot.Enabled = true;
                        NextsimpleButton.Enabled = true;
                        PrevsimpleButton.Enabled = true;
                        MessageBox.Show(String.Format("El proceso terminó con error: {0}", e.Response.MssgError), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        bEnableEvents = true;
                        break;
                    case "MESSAGE":
                        SetProgramMessage(e.Response.StrValue);
                        break;
                    // This FINISHED resets the same lists that Callback_GralCallBack2 fills, then
                    // loads the pivot. Here Obj is expected to be a DataTable, not the dictionary
                    // that SearchData sends.
                    case "FINISHED":
                        
                        m_gMaestraCancList = new List<CLS_gMaestraInfo>();
                        m_gMaestraVigeList = new List<CLS_gMaestraInfo>();
                        OrigenesConsultados = new List<OrigenStruct>();
                        dtNombresImpuestos = new DataTable();
                        dtFacturasImpuestos = new DataTable();

                        // Year, month and the cancelled-visibility flag are copied into the
                        // grouping control before LoadPivotGridData, so the pivot is loaded with
                        // the current selection.
                        ctrL_GeneralAgrupacion1.m_anio = Convert.ToInt32(AnioSpinEdit.EditValue);
                        ctrL_GeneralAgrupacion1.m_Mes = MonthComboBoxEdit.SelectedItem.ToString();
                        ctrL_GeneralAgrupacion1.IsCancelledVisible = m_IsCancelledVisible;
                        ctrL_GeneralAgrupacion1.LoadPivotGridData(e.Response.Obj as DataTable);
                        ctrL_GeneralAgrupacion1.FocusedCellChanged();
                        break;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("Callback_GralCallBack: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }


        /// <summary>
        /// UI-side handler for the steps that SearchData raises on callback2. It updates paging
        /// boxes and buttons, clears and then refills the document lists, and binds the grid.
        /// Whatever happens inside FINISHED, its finally re-enables the pivot and the paging
        /// buttons and closes the splash.
        /// </summary>
        private void Callback_GralCallBack2(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                
                switch (e.Response.StepCustom)
                {
                    case "ERROR":
                        SetProgramMessage(String.Empty);
                        LoadingSplash.Hide();
                        ctrL_GeneralAgrupacion1.pivot.Enabled = true;
                        NextsimpleButton.Enabled = true;
                        PrevsimpleButton.Enabled = true;
                        MessageBox.Show(String.Format("El proceso terminó con error: {0}", e.Response.MssgError), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        bEnableEvents = true;
                        break;
                    case "INFO":
                        MessageBox.Show(String.Format("Información: {0}", e.Response.StrValue), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                    case "MESSAGE":
                        SetProgramMessage(e.Response.StrValue);
                        break;
                    // CHANGEPAGE and SETTOTALPAGE only write IntValue into the page box and the
                    // total-pages box.
                    case "CHANGEPAGE":
                        PagetextEdit.Text = e.Response.IntValue.ToString();
                        break;
                    case "SETTOTALPAGE":
                        TotalPagtextEdit.Text = e.Response.IntValue.ToString();
                        break;
                    // Starts a new page from scratch. Without this reset, FINISHED would add the
                    // new records to the previous page's lists.
                    case "NEWPAGE":
                        m_gMaestraCancList = new List<CLS_gMaestraInfo>();
                        m_gMaestraVigeList = new List<CLS_gMaestraInfo>();
                        OrigenesConsultados = new List<OrigenStruct>();
                        dtNombresImpuestos = new DataTable();
                        dtFacturasImpuestos = new DataTable();
                        break;
                    // One flag enables or disables all four search and export buttons together.
                    case "ISESPEC":
                        EspecificSearchbarButtonItem.Enabled = e.Response.BoolValue;
                        ExporExcelDetbarButtonItem.Enabled = e.Response.BoolValue;
                        Export2Excelday4FilebarButtonItem.Enabled = e.Response.BoolValue;
                        MasiveExportation2barButtonItem.Enabled = e.Response.BoolValue;
                        break;
                    case "FINISHED":
                        try
                        {
                            // The grid is unbound first, so a page with no records, or with no
                            // selected groupings, leaves the grid empty instead of showing old
                            // rows.
                            ImportGrid2Control1.DataSource = null;

                            if (ctrL_GeneralAgrupacion1.AgrupacionIdList.Count == 0)
                                TrabajadoresZalbenobarButtonItem.Enabled = false;

                            Dictionary<string, object> retObj = e.Response.Obj as Dictionary<string, object>;
                            
                            // Merge adds the rows of the received tables into the tables that
                            // NEWPAGE just recreated.
                            dtNombresImpuestos.Merge(retObj["NOMBRES_IMPUESTOS"] as DataTable);
                            dtFacturasImpuestos.Merge(retObj["FACTURAS_IMPUESTOS"] as DataTable);

                            List<CLS_gMaestraInfo> vigeList = retObj["VIGENTES_LIST"] as List<CLS_gMaestraInfo>;
                            List<CLS_gMaestraInfo> cancList = retObj["CANCELADOS_LIST"] as List<CLS_gMaestraInfo>;

                            if (vigeList != null && vigeList.Count > 0)
                                m_gMaestraVigeList.AddRange(vigeList);
                            if (cancList != null && cancList.Count > 0)
                                m_gMaestraCancList.AddRange(cancList);

                            m_gMaestraList = new List<CLS_gMaestraInfo>();

                            // The ID > 0 filter applies only to vigentes. Cancelled records are
                            // appended unfiltered, and only when m_IsCancelledVisible is true,
                            // before the combined list is sorted by ID.
                            if (m_gMaestraVigeList != null && m_gMaestraVigeList.Count > 0)
                                m_gMaestraList = m_gMaestraVigeList.FindAll(x => x.ID > 0);
                            if (m_gMaestraCancList != null && m_gMaestraCancList.Count > 0)
                                if (m_IsCancelledVisible)
                                    m_gMaestraList.AddRange(m_gMaestraCancList);

                            // Ordenar por ID
                            m_gMaestraList.Sort((x, y) => x.ID.CompareTo(y.ID));

                            // The grid is bound only when there are records and at least one
                            // grouping is selected. The check-mark selection is cleared first,
                            // because it would otherwise point at rows that are being replaced.
                            if (m_gMaestraList != null && m_gMaestraList.Count > 0 && ctrL_GeneralAgrupacion1.AgrupacionIdList != null && ctrL_GeneralAgrupacion1.AgrupacionIdList.Count > 0)
                            {
                                this.Cursor = Cursors.WaitCursor;
                                string sortFieldList = string.Empty;
                                string conditions = string.Empty;
                                TempGridCheckMarkSelection.ClearSelection();
                                if (!(string.IsNullOrEmpty(sortFieldList)))
                                {
                                    verifyGridLayout(sortFieldList);
                                }
                                ImportGrid2Control1.DataSource = m_gMaestraList;
                                ImportGrid1View.ExpandAllGroups();
                            }

                            // Whether the two Zalbeno buttons are shown depends on
                            // CurrentSettings.ImportZalbeno. The export button is only ever hidden
                            // here, never shown.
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
                            throw ex;
                        }
                        finally
                        {
                            // Runs on success or failure, returning the screen to an idle, usable
                            // state for the next search.
                            bEnableEvents = true;
                            SetProgramMessage("");

                            ctrL_GeneralAgrupacion1.pivot.Enabled = true;
                            NextsimpleButton.Enabled = true;
                            PrevsimpleButton.Enabled = true;
                            LoadingSplash.Hide();
                        }

                        break;
                }
            }
            catch (Exception ex)
            {
                // Catches anything rethrown from FINISHED or raised by other tags, then clears the
                // message, closes the splash and frees the busy flag.
                SetProgramMessage(String.Empty);
                LoadingSplash.Hide();
                MessageBox.Show(String.Format("Callback_GralCallBack2: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                bEnableEvents = true;
            }
            finally
            {
                // The wait cursor set while binding the grid is always cleared here.
                this.Cursor = Cursors.Default;
            }
        }

        #endregion

        #region ASIGNACION DE AGRUPACION

        /// <summary>
        /// Opens the grouping-assignment dialog for the rows checked in the grid. It does nothing
        /// when the busy flag is already cleared or no row is checked.
        /// </summary>
        private void AgrupacionBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            
            if (bEnableEvents)
            {
                // Clearing the flag blocks the other gated handlers until finally sets it back.
                bEnableEvents = !bEnableEvents;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        List<CLS_gMaestraInfo> ListGeneral = new List<CLS_gMaestraInfo>();
                        // Rows are collected by index from the check-mark selection and cast to
                        // CLS_gMaestraInfo.
                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            ListGeneral.Add(TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo);

                        if (ListGeneral.Count > 0)
                        {
                            // The dialog is modal, so the selection is cleared only after it
                            // closes, and the using block disposes it.
                            using (xANC140010 frmXANC140010 = new xANC140010())
                            {
                                frmXANC140010.gMaestraInfoList = ListGeneral;
                                frmXANC140010.CurrentSettings = CurrentSettings;
                                frmXANC140010.ShowDialog();
                            }
                            TempGridCheckMarkSelection.ClearSelection();
                        }
                    }
                }
                catch (Exception er)
                {
                    MessageBox.Show(er.Message + Environment.NewLine + er.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        #endregion

        #region AÑO DE ASIGNACION

        /// <summary>
        /// Moves the checked rows to another fiscal year, after a yes/no confirmation, through a
        /// modal dialog that gets the rows, the BAL and the satellite type.
        /// </summary>
        private void CambiarañoBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
       
            if (bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        DialogResult dr = MessageBox.Show("Confirma que desea mover los registros seleccionados a otro ejercicio?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information);
                        if (dr == DialogResult.Yes)
                        {
                            List<CLS_gMaestraInfo> ListGeneral = new List<CLS_gMaestraInfo>();
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                                ListGeneral.Add(TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo);

                            if (ListGeneral.Count > 0)
                            {
                                using (xANC150010 frmXANC150010 = new xANC150010())
                                {
                                    frmXANC150010.gMaestraInfoList = ListGeneral;
                                    frmXANC150010.gMaestraBal = CurrentSettings.m_gMaestraBAL;
                                    // CurrentSatellite is cast to the SatelliteType enum of
                                    // xANC110012 that the dialog expects.
                                    frmXANC150010.CurrentSatellite = (xANC110012.SatelliteType)CurrentSatellite;
                                    frmXANC150010.ShowDialog();
                                }
                                // reloadData runs once the dialog closes, whatever the user did
                                // inside it.
                                reloadData();
                            }
                        }
                    }
                }
                catch (Exception er)
                {
                    MessageBox.Show(er.Message + Environment.NewLine + er.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        #endregion
        #region ACTIVAR DESACTIVAR EL PREVIEW DEL GRID
        /// <summary>
        /// Flips ShowPreview on the document grid view each time it is clicked.
        /// </summary>
        private void ShowInfobarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (ImportGrid1View.OptionsView.ShowPreview)
            {
                ImportGrid1View.OptionsView.ShowPreview = false;
            }
            else
            {
                ImportGrid1View.OptionsView.ShowPreview = true;
            }
        }
        #endregion

        #region CANCELAR DOCUMENTOS EN GRID
        /// <summary>
        /// Cancels the checked documents one at a time on the satellite, logs each one that
        /// succeeds, and then reruns the search to refresh the grid.
        /// </summary>
        private void CancelarbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    // Nothing happens when every row is checked (IsSelectedAll) or none is, so
                    // this action only works on a partial selection.
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0 && !TempGridCheckMarkSelection.IsSelectedAll)
                    {
                        DialogResult dr = MessageBox.Show("Confirma que desea cancelar los documentos seleccionados?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information);
                        if (dr == DialogResult.Yes)
                        {
                            for (int currentdataset = 0; currentdataset < TempGridCheckMarkSelection.SelectedCount; currentdataset++)
                            {
                                CLS_gMaestraInfo temp = TempGridCheckMarkSelection.GetSelectedRow(currentdataset) as CLS_gMaestraInfo;
                                if (temp != null)
                                {
                                    // The record is marked cancelled in memory before
                                    // CancelOnSatellite is called. A bitacora entry named from
                                    // Serie and Folio is written only when that call returns true.
                                    temp.Cancelado = true;
                                    temp.Informacion = "Cancelado";
                                    temp.FechaCambioEstatus = DateTime.Now;
                                    if (CurrentSettings.m_gMaestraBAL.CancelOnSatellite(temp, CurrentSettings.FieldsMaestra))
                                    {
                                        if (CurrentSatellite == SatelliteType.AuditaNET)
                                            CLS_BitacoraBAL.PushBitacora("Canceladas", String.Format("{0}{1}.xml", temp.Serie, temp.Folio), "", 0, "Cancelada OK", temp.Origen, "");
                                        else
                                            CLS_BitacoraBAL.PushBitacora("Canceladas", String.Format("{0}{1}.xml", temp.Serie, temp.Folio), "", 0, "Cancelada OK", temp.Origen, "");
                                    }
                                }
                            }
                            // The flag is set to true only around PerformClick, so a search
                            // handler gated on the same flag can run. It is then cleared again
                            // until finally sets it back.
                            bEnableEvents = true;
                            SearchSimpleButton.PerformClick();
                            bEnableEvents = false;
                        }
                    }
                }
                catch (Exception er)
                {
                    MessageBox.Show(er.Message + Environment.NewLine + er.StackTrace, "Infromación", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        #endregion

        #region MOSTRAR CANCELADAS
        /// <summary>
        /// Toggles cancelled visibility and reloads the pivot directly from GetResumenMensual, with
        /// a splash wait form shown during the load. It does not check the busy flag and does not
        /// touch the document grid.
        /// </summary>
        private void ShowCancelledbarButtonItem_ItemClick_OLD(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (m_IsCancelledVisible)
                {
                    m_IsCancelledVisible = false;
                    ShowCancelledbarButtonItem.Caption = "Mostrar canceladas";
                }
                else
                {
                    m_IsCancelledVisible = true;
                    ShowCancelledbarButtonItem.Caption = "Ocultar canceladas";
                }
                this.Cursor = Cursors.WaitCursor;
                if (!splashScreenManager1.IsSplashFormVisible) splashScreenManager1.ShowWaitForm();
                splashScreenManager1.SetWaitFormDescription("Obteniendo el resumen mensual...");
                ctrL_GeneralAgrupacion1.m_anio = Convert.ToInt32(AnioSpinEdit.EditValue);
                ctrL_GeneralAgrupacion1.m_Mes = MonthComboBoxEdit.SelectedItem.ToString();
                ctrL_GeneralAgrupacion1.IsCancelledVisible = m_IsCancelledVisible;
                // MonthComboBoxEdit.SelectedIndex is zero-based, so 1 is added. For example, index
                // 0 becomes month 1.
                ctrL_GeneralAgrupacion1.LoadPivotGridData(CurrentSettings.m_gMaestraBAL.GetResumenMensual(Convert.ToInt32(AnioSpinEdit.EditValue), MonthComboBoxEdit.SelectedIndex + 1, m_IsCancelledVisible, OrigenlabelControl.Text));
                ctrL_GeneralAgrupacion1.FocusedCellChanged();
            }
            catch (Exception er)
            {
                MessageBox.Show(er.Message + Environment.NewLine + er.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                if (splashScreenManager1.IsSplashFormVisible) splashScreenManager1.CloseWaitForm();
                this.Cursor = Cursors.Default;
            }
        }

        #endregion

        #region METODO DE MOSTRAR DOCUMENTOS CANCELADOS
        /// <summary>
        /// Toggles whether cancelled documents are shown, updates the caption to match, and reruns
        /// the search so the grid and pivot reflect the new setting.
        /// </summary>
        private void ShowCancelledbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    m_IsCancelledVisible = !m_IsCancelledVisible;
                    ShowCancelledbarButtonItem.Caption = (m_IsCancelledVisible ? "Ocultar" : "Mostrar") + " canceladas";
                    // The flag is set back to true before PerformClick, so the search it triggers
                    // is not blocked by this handler's own guard.
                    bEnableEvents = true;
                    SearchSimpleButton.PerformClick();
                }
                catch (Exception er)
                {
                    MessageBox.Show(er.Message + Environment.NewLine + er.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                }
            }
        }
        #endregion
        /// <summary>
        /// Makes each added relation and its child table unique by appending DataSetCounter to
        /// their names, then increments the counter. For example, a child table named Detalle with
        /// the counter at 2 becomes Detalle2, and the next relation gets suffix 3. The action in
        /// the event arguments is not checked, so every collection change renames, and e must be a
        /// CollectionChangeEventArgs or the cast throws.
        /// </summary>
        private void Relations_CollectionChanged(object sender, EventArgs e)
        {
            CollectionChangeEventArgs args = ((CollectionChangeEventArgs)(e));
            DataRelation dr = ((DataRelation)(args.Element));
            dr.ChildTable.TableName = dr.ChildTable.TableName + DataSetCounter.ToString();
            dr.RelationName = dr.RelationName + DataSetCounter.ToString();
            DataSetCounter++;
        }
    }
}
