/*
 * Handles the results of background queries for this form and the ribbon commands that act on the
 * invoices ticked in its grid. The two background callbacks branch on the response's step label:
 * an error restores the splash, pivot and event gate, a message updates the status text, and a
 * finish either resets the per-query lists and tables and loads the pivot, or merges the query's
 * tax columns and invoice lists and binds the filtered, converted invoices to the grid. The second
 * callback appends to the lists and tables that the first one recreates, so its results accumulate
 * until the first finishes again. Every ribbon handler except the preview toggle uses the shared
 * bEnableEvents flag as a re-entry gate: it returns when the flag is false, clears it while
 * working and sets it again in a finally block.
 */
using DevExpress.XtraEditors;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.MINETRA.WinForms;
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using System.ComponentModel;
using DevExpress.XtraScheduler;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using DevExpress.XtraBars;
using Microsoft.VisualBasic.CompilerServices;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;
using System.Xml;
using System.Data.OleDb;
using AuditaNET.Forms.Grupos;
using System.IO;

namespace AuditaNET.Forms
{
    public partial class xANC110010_MISATIX : eBookGeneralRibbonForm
    {

        #region Methods
        /// <summary>
        /// Background callback that loads the pivot. An error resets the UI and reports MssgError,
        /// a message updates the status bar, and a finish starts a fresh result set and feeds the
        /// returned table to the grouping control.
        /// </summary>
        private void Callback_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                switch (e.Response.StepCustom)
                {
                    case "ERROR":
                        {
                            // Status text, splash, pivot and gate are all restored here because
                            // the failed background step will not reach any later branch that
                            // would do it.
                            SetProgramMessage(string.Empty);
                            LoadingSplash.Hide();
                            ctrL_GeneralAgrupacion1.pivot.Enabled = true;
                            MessageBox.Show(string.Format("El proceso terminó con error: {0}", e.Response.MssgError), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            bEnableEvents = true;
                            break;
                        }

                    case "MESSAGE":
                        {
                            this.SetProgramMessage(e.Response.StrValue);
                            break;
                        }

                    case "FINISHED":
                        {
                            // Recreating these collections discards the previous search, since the
                            // second callback only appends to them with AddRange and Merge;
                            // without this reset, rows from earlier searches would pile up.
                            m_gMaestraCancList = new List<CLS_gMaestraInfo>();
                            m_gMaestraVigeList = new List<CLS_gMaestraInfo>();
                            OrigenesConsultados = new List<OrigenStruct>();
                            dtNombresImpuestos = new DataTable();
                            dtFacturasImpuestos = new DataTable();

                            // Year and month come from the current filter controls; a non-numeric
                            // year or an empty month selection throws, and the outer catch reports
                            // it.
                            ctrL_GeneralAgrupacion1.m_anio = Convert.ToInt32(AnioSpinEdit.EditValue);
                            ctrL_GeneralAgrupacion1.m_Mes = MonthComboBoxEdit.SelectedItem.ToString();

                            // The as cast passes null when the response object is not a DataTable.
                            ctrL_GeneralAgrupacion1.LoadPivotGridData(e.Response.Obj as DataTable);
                            ctrL_GeneralAgrupacion1.FocusedCellChanged();

                            break;
                        }
                }
            }
            catch (Exception ex)
            {
                // Exceptions raised here are reported but not rethrown; unlike the error branch,
                // this path does not hide the splash or reopen the event gate.
                MessageBox.Show(string.Format("Callback_GralCallBack: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

        }

        /// <summary>
        /// Background callback that fills the invoice grid. On finish it merges the tax tables,
        /// adds one currency column per new tax name, appends the current and cancelled lists,
        /// filters them by the selected statuses, orders them by grouping and ID, and binds the
        /// result; error and message steps behave as in the first callback.
        /// </summary>
        private void Callback_GralCallBack2(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                Dictionary<string, object> ConsultaDictionary;
                List<CLS_gMaestraInfo> gMVigentes;
                List<CLS_gMaestraInfo> gMCancelados;

                switch (e.Response.StepCustom)
                {
                    case "ERROR":
                        {
                            SetProgramMessage(string.Empty);
                            LoadingSplash.Hide();
                            ctrL_GeneralAgrupacion1.pivot.Enabled = true;
                            MessageBox.Show(string.Format("El proceso terminó con error: {0}", e.Response.MssgError), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            bEnableEvents = true;
                            break;
                        }

                    case "MESSAGE":
                        {
                            SetProgramMessage(e.Response.StrValue);
                            break;
                        }

                    case "FINISHED":
                        {
                            try
                            {
                                // The grid is unbound first, so it stays empty whenever the
                                // binding block further down is skipped or throws.
                                ImportGrid2Control1.DataSource = null;

                                // With no grouping selected the binding block is skipped, so the
                                // workers button is switched off here instead.
                                if (ctrL_GeneralAgrupacion1.AgrupacionIdList.Count == 0)
                                    TrabajadoresZalbenobarButtonItem.Enabled = false;

                                // The response is a dictionary keyed by tax names, tax rows per
                                // invoice, and the current and cancelled invoice lists; a missing
                                // key throws and ends up in the outer catch.
                                ConsultaDictionary = e.Response.Obj as Dictionary<string, object>;
                                // Merge appends to the tables the first callback recreated; by
                                // default DataTable.Merge also adds any columns the target lacks,
                                // so an empty table takes the incoming schema.
                                dtNombresImpuestos.Merge(ConsultaDictionary["NOMBRES_IMPUESTOS"] as DataTable);
                                dtFacturasImpuestos.Merge(ConsultaDictionary["FACTURAS_IMPUESTOS"] as DataTable);
                                if (dtNombresImpuestos != null && dtNombresImpuestos.Rows.Count > 0)
                                {
                                    foreach (DataRow drImptosNombre in dtNombresImpuestos.Rows)
                                    {
                                        // Each IMP value names a tax that should appear as its own
                                        // grid column.
                                        string SaltoColumna = drImptosNombre["IMP"].ToString();
                                        DevExpress.XtraGrid.Columns.GridColumn col;

                                        // iCountFields counts the columns whose field name differs
                                        // from the tax, so the two counts are equal only when no
                                        // column has that name. Example: 10 columns, one of them
                                        // "IVA": tax "IVA" gives 9 against 10 and is skipped,
                                        // while an absent tax gives 10 against 10 and is added.
                                        int iCountColumns = ImportGrid1View.Columns.Count;
                                        int iCountFields = 0;
                                        foreach (DevExpress.XtraGrid.Columns.GridColumn gridColumn in ImportGrid1View.Columns)
                                        {
                                            if (SaltoColumna != gridColumn.FieldName)
                                                iCountFields += 1;
                                        }
                                        if (iCountColumns == iCountFields)
                                        {
                                            col = ImportGrid1View.Columns.AddField(SaltoColumna);
                                            col.Name = SaltoColumna;
                                            col.Caption = SaltoColumna;
                                            col.Visible = true;
                                            col.FieldName = SaltoColumna;
                                            // The column is unbound, so its values come from
                                            // ImportGrid1View_CustomUnboundColumnData; it shows
                                            // currency with two decimals and sums in the footer.
                                            col.UnboundType = DevExpress.Data.UnboundColumnType.Decimal;
                                            col.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
                                            col.DisplayFormat.FormatString = "c2";
                                            col.SummaryItem.FieldName = col.FieldName;
                                            col.SummaryItem.DisplayFormat = "{0:C}";
                                            col.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum;
                                            // Removing before adding keeps exactly one
                                            // subscription, so the handler is not called several
                                            // times per cell when many tax columns are added or
                                            // the callback runs again.
                                            ImportGrid1View.CustomUnboundColumnData -= new DevExpress.XtraGrid.Views.Base.CustomColumnDataEventHandler(ImportGrid1View_CustomUnboundColumnData);
                                            ImportGrid1View.CustomUnboundColumnData += new DevExpress.XtraGrid.Views.Base.CustomColumnDataEventHandler(ImportGrid1View_CustomUnboundColumnData);
                                            columnasNuevas.Add(col.FieldName);
                                        }
                                    }
                                }

                                // The as casts give null for a value of another type, and the null
                                // checks below then skip that list.
                                gMVigentes = ConsultaDictionary["VIGENTES_LIST"] as List<CLS_gMaestraInfo>;
                                gMCancelados = ConsultaDictionary["CANCELADOS_LIST"] as List<CLS_gMaestraInfo>;

                                if (gMVigentes != null && gMVigentes.Count > 0)
                                    m_gMaestraVigeList.AddRange(gMVigentes);

                                if (gMCancelados != null && gMCancelados.Count > 0)
                                    m_gMaestraCancList.AddRange(gMCancelados);


                                // The displayed list is rebuilt from both accumulated lists on
                                // every finish, according to the status filter.
                                m_gMaestraList = new List<CLS_gMaestraInfo>();

                                if (m_gMaestraVigeList != null && m_gMaestraVigeList.Count > 0)
                                {
                                    // An empty status list means no filter. The current invoices
                                    // are assigned first and keep only positive IDs; the cancelled
                                    // ones are appended afterwards, so this order must hold or the
                                    // assignment would discard them.
                                    if (ctrL_GeneralAgrupacion1.EstatusList.Count == 0 || ctrL_GeneralAgrupacion1.EstatusList.Contains("Vigente"))
                                        m_gMaestraList = m_gMaestraVigeList.FindAll(delegate (CLS_gMaestraInfo x)
                                        {
                                            return x.ID > 0;

                                        });
                                }

                                if (m_gMaestraCancList != null && m_gMaestraCancList.Count > 0)
                                {
                                    if (ctrL_GeneralAgrupacion1.EstatusList.Count == 0 || ctrL_GeneralAgrupacion1.EstatusList.Contains("Cancelado"))
                                        m_gMaestraList.AddRange(m_gMaestraCancList);
                                }

                                // Ascending ID order carries into each grouping's subset below,
                                // because FindAll keeps list order.
                                m_gMaestraList.Sort(delegate (CLS_gMaestraInfo x, CLS_gMaestraInfo y)
                                {
                                    return x.ID.CompareTo(y.ID);
                                });

                                // Binding needs at least one invoice and at least one grouping;
                                // otherwise the grid stays unbound from the start of this branch.
                                if (m_gMaestraList != null && m_gMaestraList.Count > 0 &&
                                    ctrL_GeneralAgrupacion1.AgrupacionIdList != null &&
                                    ctrL_GeneralAgrupacion1.AgrupacionIdList.Count > 0)
                                {
                                    Cursor = Cursors.WaitCursor;
                                    string Origen = string.Empty;
                                    string TipoFactura = string.Empty;
                                    // Rows are about to be replaced, so stale checkmarks are
                                    // dropped.
                                    TempGridCheckMarkSelection.ClearSelection();

                                    List<CLS_gMaestraInfo> gMaestralist = new List<CLS_gMaestraInfo>();
                                    // The workers button starts off and is switched on only when a
                                    // payroll expense invoice turns up in the loop.
                                    TrabajadoresZalbenobarButtonItem.Enabled = false;

                                    // Rows are grouped in the order of AgrupacionIdList. Invoices
                                    // whose AgrupacionId is not in the list are left out, and a
                                    // repeated grouping ID would add its invoices twice.
                                    foreach (var Agrupacion in ctrL_GeneralAgrupacion1.AgrupacionIdList)
                                    {
                                        List<CLS_gMaestraInfo> gMaestraByAgrupacion = m_gMaestraList.FindAll(delegate (CLS_gMaestraInfo x)
                                        {
                                            return x.AgrupacionId == Agrupacion;
                                        });

                                        if (gMaestraByAgrupacion != null && gMaestraByAgrupacion.Count > 0)
                                        {
                                            foreach (CLS_gMaestraInfo gM in gMaestraByAgrupacion)
                                            {
                                                // Any payroll expense invoice enables the workers
                                                // button, which starts disabled for the grid.
                                                if (gM.Origen.Trim() == "Recibos de Nómina" && string.Equals(gM.TipoComprobante, "egreso"))
                                                    TrabajadoresZalbenobarButtonItem.Enabled = true;

                                                // The four amounts go through ToCurrency with the
                                                // invoice as context, and SeConvirtioMXN then marks
                                                // the invoice as converted.
                                                gM.Total = ToCurrency(gM.Total, gM);
                                                gM.Subtotal = ToCurrency(gM.Subtotal, gM);
                                                gM.Iva = ToCurrency(gM.Iva, gM);
                                                gM.Descuento = ToCurrency(gM.Descuento, gM);
                                                gM.SeConvirtioMXN = true;

                                                gMaestralist.Add(gM);

                                                // Origen and TipoFactura are overwritten on every
                                                // pass, so the column layout below follows the last
                                                // invoice processed.
                                                Origen = gM.Origen;
                                                TipoFactura = gM.TipoComprobante.Trim().ToUpper();

                                            }
                                        }
                                    }

                                    //Oculta/Muestra Columnas dependiendo del Origen
                                    if (!string.IsNullOrEmpty(Origen))
                                    {
                                        // Column visibility is first set for the origin, then
                                        // adjusted for the document type.
                                        verifyGridLayout(Origen);

                                        // TipoFactura was trimmed and upper-cased, so " pago "
                                        // also matches. Payment documents swap the amount and
                                        // currency columns for the payment date and amount.
                                        if (TipoFactura == "PAGO")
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
                                            DescuentoGridColumn.Visible = true;
                                            TotalGridColumn.Visible = true;
                                            MonedaGridColumn.Visible = true;
                                            VersionGridColumn.Visible = true;
                                            FormaDePagoGridColumn.Visible = true;
                                            MetodoDePagoGridColumn.Visible = true;

                                            // For payroll receipts the payment date column keeps
                                            // whatever visibility it already had; for every other
                                            // origin it is hidden.
                                            if (!string.Equals(Origen.Trim(), "Recibos de Nómina"))
                                                FechaPagoGridColumn.Visible = false;

                                            MontoPagoGridColumn.Visible = false;
                                        }
                                    }

                                    // The grid binds the grouped, converted list, not
                                    // m_gMaestraList, and all groups are expanded.
                                    ImportGrid2Control1.DataSource = gMaestralist;
                                    ImportGrid1View.ExpandAllGroups();

                                }

                                // The ImportZalbeno setting shows the workers button; when it is
                                // off, both the workers and export buttons are hidden. The export
                                // button is not touched when the setting is on.
                                if (CurrentSettings_MISATIX.ImportZalbeno)
                                    TrabajadoresZalbenobarButtonItem.Visibility = BarItemVisibility.Always;
                                else
                                {
                                    ExportarZalbenobarButtonItem.Visibility = BarItemVisibility.Never;
                                    TrabajadoresZalbenobarButtonItem.Visibility = BarItemVisibility.Never;
                                }

                            }
                            catch (Exception ex)
                            {
                                // Rethrowing runs the finally block below first and then passes
                                // the exception to the outer catch, which reports it.
                                throw ex;
                            }
                            finally
                            {
                                // This runs on success and failure alike, so the gate, status
                                // text, pivot and splash are always restored once a finish step
                                // has been handled.
                                bEnableEvents = true;
                                SetProgramMessage(string.Empty);
                                ctrL_GeneralAgrupacion1.pivot.Enabled = true;
                                LoadingSplash.Hide();
                            }

                            break;
                        }
                }
                return;
            }
            catch (Exception ex)
            {
                // Reports failures from any step and restores the gate; the pivot is re-enabled
                // only by the inner finally.
                SetProgramMessage(string.Empty);
                LoadingSplash.Hide();
                MessageBox.Show(string.Format("Callback_GralCallBack2: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                bEnableEvents = true;
                return;
            }
            finally
            {

                // Runs for every step, so the cursor changed during binding is always restored.
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Copies the ticked rows into a list and opens xANC140010 modally with them and the
        /// current settings, then clears the ticks once the dialog closes.
        /// </summary>
        private void AgrupacionBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                // Inside this guard the flag is true, so the negation simply closes the gate.
                bEnableEvents = !bEnableEvents;
                Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        List<CLS_gMaestraInfo> Invoices = new List<CLS_gMaestraInfo>();
                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            // The as cast adds null for a row of another type, and such nulls
                            // still count toward Invoices.Count.
                            Invoices.Add(TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo);
                        }

                        if (Invoices.Count > 0)
                        {
                            using (xANC140010 f = new xANC140010())
                            {
                                f.gMaestraInfoList = Invoices;
                                f.CurrentSettings_Misatix = CurrentSettings_MISATIX;
                                f.ShowDialog();
                            }
                            TempGridCheckMarkSelection.ClearSelection();
                        }
                    }

                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// After a confirmation, passes the ticked rows, the data-access object and the satellite
        /// type to xANC150010, then reloads the data once the dialog closes, whatever the dialog's
        /// result.
        /// </summary>
        private void CambiarañoBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        if (MessageBox.Show("Confirma que desea mover los registros seleccionados a otro ejercicio?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            List<CLS_gMaestraInfo> Invoices = new List<CLS_gMaestraInfo>();
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                Invoices.Add(TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo);
                            }

                            if (Invoices.Count > 0)
                            {
                                using (xANC150010 f = new xANC150010())
                                {
                                    f.gMaestraInfoList = Invoices;
                                    f.gMaestraBal = CurrentSettings_MISATIX.m_gMaestraBAL;
                                    f.CurrentSatellite_Misatix = CurrentSatellite_MISATIX;
                                    f.ShowDialog();
                                }

                                reloadData();
                            }
                        }

                    }

                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Toggles the grid's preview rows; this handler has no gate, so it works while other
        /// commands are running.
        /// </summary>
        private void ShowInfobarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if(ImportGrid1View.OptionsView.ShowPreview)
            {
                ImportGrid1View.OptionsView.ShowPreview = false;
            }
            else
            {
                ImportGrid1View.OptionsView.ShowPreview = true;
            }

        }

        /// <summary>
        /// Marks each ticked row as cancelled, persists it through CancelOnSatellite, logs the
        /// successful ones, then reruns the search. It needs at least one tick and does nothing
        /// when every row is ticked.
        /// </summary>
        private void CancelarbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0 && !TempGridCheckMarkSelection.IsSelectedAll)
                    {
                        if (MessageBox.Show("Confirma que desea cancelar los documentos seleccionados?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                CLS_gMaestraInfo row = TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;
                                if (row != null)
                                {
                                    // The row is changed in memory before it is persisted, so it
                                    // stays marked even when CancelOnSatellite returns false; only
                                    // a true result writes a log entry named from Serie and Folio.
                                    row.Cancelado = true;
                                    row.Informacion = "Cancelado";
                                    row.FechaCambioEstatus = System.DateTime.Now;

                                    if (CurrentSettings_MISATIX.m_gMaestraBAL.CancelOnSatellite(row, CurrentSettings_MISATIX.FieldsMaestra))
                                    {
                                        if (CurrentSatellite_MISATIX == SatelliteType.AuditaNET)
                                            CLS_BitacoraBAL.PushBitacora("Canceladas", string.Format("{0}{1}.xml", row.Serie, row.Folio), "", 0, "Cancelada OK", row.Origen, "");
                                        else
                                            CLS_BitacoraBAL.PushBitacora("Canceladas", string.Format("{0}{1}.xml", row.Serie, row.Folio), "", 0, "Cancelada OK", row.Origen, "");
                                    }

                                }
                            }

                            // The gate is opened just for the search click, so a handler guarded
                            // by the same flag is not skipped; closing it again leaves the
                            // reopening to the finally block.
                            bEnableEvents = true;
                            SearchSimpleButton.PerformClick();
                            bEnableEvents = false;
                        }
                    }

                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Infromación", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Runs while ReadXml infers the schema. Each new relation gets the running counter
        /// appended to its child table name and to its own name, so repeated element names still
        /// give unique tables. Example: the first relation's child "Child" becomes "Child0", and
        /// the next relation's child becomes "Child1".
        /// </summary>
        private void Relations_CollectionChanged(object sender, System.EventArgs e)
        {
            DataRelation relation = (DataRelation)((System.ComponentModel.CollectionChangeEventArgs)e).Element;
            relation.ChildTable.TableName = relation.ChildTable.TableName + DataSetCounter.ToString();
            relation.RelationName = relation.RelationName + DataSetCounter.ToString();
            DataSetCounter += 1;
        }

        /// <summary>
        /// For each ticked invoice, loads its stored XML, strips any addenda, reads the total, asks
        /// EstatusAnteSAT for the status by both RFCs, the total and the uuid, and aligns the
        /// Cancelado flag with the answer. At the end it shows counts and refreshes through the
        /// search button.
        /// </summary>
        private void ValidarVsSATBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (!bEnableEvents)
                return;
            bEnableEvents = false;
            try
            {
                string MessageBoxText;
                int iCancelSAT = 0;
                int iCancelSistema = 0;
                int iNoEncontSAT = 0;

                // Throwing goes to the catch; the finally still clears the ticks and triggers the
                // search.
                if (TempGridCheckMarkSelection.SelectedCount == 0)
                    throw new Exception("No se ha seleccionado ningún comprobante para validar.");

                CLS_ComprobanteBAL ComporBAL = new CLS_ComprobanteBAL();
                for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                {

                    // The wait form is shown on first use; DoEvents lets it repaint its
                    // description during this synchronous loop.
                    if (!splashScreenManager1.IsSplashFormVisible)
                        splashScreenManager1.ShowWaitForm();

                    splashScreenManager1.SetWaitFormDescription(string.Format("Validando {0} de {1}", (i + 1).ToString(), TempGridCheckMarkSelection.SelectedCount.ToString()));
                    System.Windows.Forms.Application.DoEvents();

                    CLS_gMaestraInfo row = TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;

                    if (row != null)
                    {
                        // Counts rows already cancelled in the system before their status is
                        // checked.
                        if (row.Cancelado)
                        {
                            iCancelSistema += 1;
                        }

                        row.XML = CurrentSettings_MISATIX.m_gMaestraBAL.GetXML(row.ID);
                        if (!string.IsNullOrEmpty(row.XML))
                        {
                            bool Valido = true;
                            XmlDocument xmlDoc = new XmlDocument();
                            // With a null resolver, external resources referenced by the XML are
                            // not fetched.
                            xmlDoc.XmlResolver = null;
                            DataSet XMLDataset = new DataSet();
                            xmlDoc.LoadXml(row.XML);

                            XmlReader xNodeReader;
                            // When an addenda exists, it is removed and reading starts at its
                            // former parent node instead of the document root.
                            XmlNode AddendaNode = new CLS_AddendaBAL().GetAddendaNode(xmlDoc.InnerXml);

                            if (AddendaNode != null)
                            {
                                XmlNode parentNode = AddendaNode.ParentNode;
                                XmlDocument doc = parentNode.OwnerDocument;
                                parentNode.RemoveChild(AddendaNode);

                                System.Text.StringBuilder sb = new System.Text.StringBuilder();
                                System.IO.StringWriter sw = new System.IO.StringWriter(sb);
                                XmlTextWriter xw = new XmlTextWriter(sw);
                                doc.WriteTo(xw);

                                xNodeReader = new XmlNodeReader(parentNode);
                            }
                            else
                                xNodeReader = new XmlNodeReader(xmlDoc);


                            // The counter is reset per document, so the relation suffixes start
                            // from 0 each time.
                            DataSetCounter = 0;
                            XMLDataset.Relations.CollectionChanged += new CollectionChangeEventHandler(Relations_CollectionChanged);
                            XMLDataset.ReadXml(xNodeReader);
                            double dblTotal = Convert.ToDouble(XMLDataset.Tables[0].Rows[0]["total"].ToString());

                            string EstatusStr = ComporBAL.EstatusAnteSAT(row.RFCEmisor, row.RFCReceptor, dblTotal, row.uuid);

                            // Any status other than "VIGENTE" or "CANCELADO" counts as not found
                            // and leaves the row unchanged.
                            if (EstatusStr != "VIGENTE" && EstatusStr != "CANCELADO")
                                iNoEncontSAT += 1;


                            if (EstatusStr == "VIGENTE" || EstatusStr == "CANCELADO")
                            {
                                Valido = (EstatusStr == "VIGENTE") ? true : false;
                                if (!Valido)
                                    iCancelSAT += 1;

                                // Persists only when the SAT status disagrees with the row.
                                // Example: a row not cancelled with status "CANCELADO" gives
                                // Valido false, so Cancelado false differs from true and the row
                                // is set cancelled; a cancelled row reported "VIGENTE" is set back
                                // to valid.
                                if (row.Cancelado != !Valido)
                                {
                                    row.Cancelado = !Valido;
                                    row.Informacion = (Valido) ? "Documento Válido" : "Cancelado";
                                    if (CurrentSettings_MISATIX.m_gMaestraBAL.CancelOnSatellite(row, CurrentSettings_MISATIX.FieldsMaestra))
                                    {
                                        splashScreenManager1.SetWaitFormDescription(string.Format("Guardando Estatus de Factura {0} de {1}", (i + 1).ToString(), TempGridCheckMarkSelection.SelectedCount.ToString()));
                                        System.Windows.Forms.Application.DoEvents();
                                    }
                                }
                            }

                        }
                    }
                    else
                    {
                        // Reached when the ticked row is not a CLS_gMaestraInfo.
                        splashScreenManager1.SetWaitFormDescription(string.Format("No se encontró Factura {0} de {1}", (i + 1).ToString(), TempGridCheckMarkSelection.SelectedCount.ToString()));
                        System.Windows.Forms.Application.DoEvents();
                    }
                }

                if (splashScreenManager1.IsSplashFormVisible)
                    splashScreenManager1.CloseWaitForm();

                // The summary is built by repeated String.Format calls, each appending one count
                // and a line break.
                MessageBoxText = String.Format("El proceso de validación ha finalizado, se encontraron: {0}", Environment.NewLine);

                MessageBoxText = String.Format("{0}{1}" + " comprobantes cancelados en SAT." + "{2}", MessageBoxText, iCancelSAT, Environment.NewLine);
                MessageBoxText = String.Format("{0}{1}" + " comprobantes cancelados en el Sistema." + "{2}", MessageBoxText, iCancelSistema, Environment.NewLine);
                MessageBoxText = String.Format("{0}{1}" + " comprobantes NO encontrados en el SAT." + "{2}{2}", MessageBoxText, iNoEncontSAT, Environment.NewLine);


                MessageBoxText = String.Format("{0}" + "Los comprobantes han sido actualizados en base a la información del SAT, de la siguiente manera: {1}", MessageBoxText, Environment.NewLine);

                MessageBoxText = String.Format("{0}{1}" + " comprobantes cancelados en SAT." + "{2}", MessageBoxText, iCancelSAT, Environment.NewLine);
                MessageBoxText = String.Format("{0}{1}" + " comprobantes cancelados en el Sistema." + "{2}", MessageBoxText, iCancelSAT, Environment.NewLine);


                MessageBox.Show(MessageBoxText, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Informacion ", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                // The finally clears the ticks and reopens the gate before the search click, so a
                // search handler guarded by the same flag runs even after an error.
                TempGridCheckMarkSelection.ClearSelection();
                SetProgramMessage(String.Empty);
                bEnableEvents = true;
                Cursor = Cursors.Default;
                if (splashScreenManager1.IsSplashFormVisible)
                    splashScreenManager1.CloseWaitForm();

                SearchbarButtonItem.PerformClick();

            }

        }

        /// <summary>
        /// Collects the IDs of the ticked invoices as strings, skipping rows that are not
        /// CLS_gMaestraInfo, and passes them to DesmarcarPoliza in a single call.
        /// </summary>
        private void DesmarcarPolizaBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    Cursor = Cursors.WaitCursor;
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        List<string> CFDiIDs = new List<string>();
                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            CLS_gMaestraInfo row = TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;
                            if (row != null)
                            {
                                CFDiIDs.Add(row.ID.ToString());
                            }
                        }


                        CurrentSettings_MISATIX.m_gMaestraBAL.DesmarcarPoliza(CFDiIDs);

                        TempGridCheckMarkSelection.ClearSelection();
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("DesmarcarPolizaBarButtonItem_ItemClick: {0}", ex.Message));
                }
                finally
                {
                    SetProgramMessage("");
                    Cursor = Cursors.Default;
                    bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Opens the xANC290010 dialog modally with the current satellite and settings, keeping the
        /// gate closed until it returns.
        /// </summary>
        private void VerGruposBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {

            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    using (xANC290010 f = new xANC290010() { CurrentSatellite_Misatix = CurrentSatellite_MISATIX, CurrentSettings_Misatix = CurrentSettings_MISATIX })
                        f.ShowDialog();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(String.Format("VerGruposBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }

        }

        /// <summary>
        /// Requires at least one tick, then opens xANC300010 with the ticked rows and the selected
        /// period. The thrown messages go to the catch, which shows them, and the finally restores
        /// the gate and cursor.
        /// </summary>
        private void CrearGrupoBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (!bEnableEvents)
                return;
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    if (TempGridCheckMarkSelection == null)
                        throw new Exception("Debe seleccionar al menos un Comprobante para hacer el Grupo.");
                    if (TempGridCheckMarkSelection.SelectedCount <= 0)
                        throw new Exception("Debe seleccionar al menos un Comprobante para hacer el Grupo.");

                    List<CLS_gMaestraInfo> selection = new List<CLS_gMaestraInfo>();
                    for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                    {
                        selection.Add(TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo);
                    }

                    if (selection.Count > 0)
                    {
                        // MesProceso maps the combo's zero-based index to a month number: index 0
                        // gives 1, and no selection (index -1) gives 0.
                        using (xANC300010 xANC300010 = new xANC300010()
                        {
                            CurrentSatellite_Misatix = CurrentSatellite_MISATIX,
                            CurrentSettings_Misatix = CurrentSettings_MISATIX,
                            gMaestraList = selection,
                            MesProceso = MonthComboBoxEdit.SelectedIndex + 1,
                            AnioProceso = Convert.ToInt32(AnioSpinEdit.EditValue)
                        })
                        {
                            xANC300010.ShowDialog();
                        }

                        // Ticks are cleared only after the dialog closes, so they remain if
                        // opening it throws.
                        TempGridCheckMarkSelection.ClearSelection();
                    }

                }

            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }

        #endregion

    }
}
