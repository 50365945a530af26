/*
 * Loads and shows one month's receipts in two background stages. The search button checks year and
 * month, then runs a monthly summary query on a thread through callback. That handler's FINISHED
 * branch resets the accumulated lists and loads the summary into the grouping pivot. A focused-row
 * change in that control runs SearchData through callback2. SearchData queries only origins used
 * by the selected groupings and not yet queried, and returns active and cancelled receipts plus
 * optional tax tables, which Callback_GralCallBack2 merges into form state before adding tax
 * columns and filling the detail grid.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using DevExpress.Data;
using DevExpress.XtraBars;
using DevExpress.XtraGrid.Columns;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.BackgroundTask;


namespace AuditaNET.Forms {
    public partial class xANC110012 : eBookGeneralRibbonForm {
      #region EVENTS

      /// <summary>
      /// Starts the monthly summary load. bEnableEvents is cleared before any work so repeated
      /// clicks are ignored, and the two validation exits and the catch set it back to true so the
      /// form isn't left locked.
      /// </summary>
      private void SearchSimpleButton_Click(object sender, EventArgs e) {
        if (bEnableEvents == false)
          return;

        bEnableEvents = false;

        try {
          // A summary thread that is still alive means a load is in progress, so the click is
          // dropped.
          if (callback.ThreadToRun?.IsAlive == true) return;

          // Example: a year of 2010 shows the message, while 2011 passes.
          if (Convert.ToInt32(AnioSpinEdit.EditValue) < 2011) {
            MessageBox.Show("Debe establecer un año superior al 2010.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            bEnableEvents = true;
            return;
          }
          if (MonthComboBoxEdit.SelectedItem == null || string.IsNullOrEmpty(MonthComboBoxEdit.SelectedItem.ToString())) {
            MessageBox.Show("Debe establecer un mes.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            bEnableEvents = true;
            return;
          }

          LoadingSplash.Show("Espere un momento", "Cargando resumen mensual...");

          MesSeleccionado = MonthComboBoxEdit.SelectedItem.ToString();
          AnioSeleccionado = Convert.ToInt32(AnioSpinEdit.EditValue);
          // The values are copied into locals so the thread lambda captures fixed values instead
          // of reading controls from the worker thread.
          var Anio = AnioSeleccionado;
          // The month number is the selected item's position in the combo list plus one; with
          // items in calendar order, the third item gives 3.
          var Mes = MonthComboBoxEdit.Properties.Items.IndexOf(MesSeleccionado) + 1;
          var Origen = OrigenlabelControl.Text;
          // The pivot stays disabled until Callback_GralCallBack's ERROR branch or
          // Callback_GralCallBack2 enables it again, so row changes can't start a detail load
          // during the summary.
          ctrL_GeneralAgrupacion1.pivot.Enabled = false;

          SetProgramMessage("Cargando resumen mensual...");

          // SearchMonthlySummary reports back only through callback.FireEvent, with either
          // FINISHED carrying the table or ERROR carrying the message.
          callback.RunMethod(new Thread(() => {
            SearchMonthlySummary(CurrentSettings.m_gMaestraBAL, Anio, Mes, Origen);
          }));
        } catch (Exception ex) {
          bEnableEvents = true;
          MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
        }
      }

        /// <summary>
        /// Loads detail receipts for the groupings selected in the pivot. Unlike the search button
        /// it doesn't check bEnableEvents; only a callback2 thread that is still running stops it.
        /// </summary>
        private void ctrL_GeneralAgrupacion1_FocuserRowChanged(object sender, EventArgs e) {
            try {
                if (callback2.ThreadToRun?.IsAlive == true) return;

                bEnableEvents = false;
                ctrL_GeneralAgrupacion1.pivot.Enabled = false;
                LoadingSplash.Show("Espere un momento", "Cargando comprobantes del mes y año seleccionado...");

                // Form state is copied to locals before the thread starts so SearchData works with
                // this moment's values, although the lists are still shared references.
                string origenes = OrigenlabelControl.Text;
                var AgrupacionIdList = ctrL_GeneralAgrupacion1.AgrupacionIdList;
                var Anio = AnioSeleccionado;
                var Mes = MesSeleccionado;
                var CurrentSettings_ = CurrentSettings;
                var CurrentSatellite_ = CurrentSatellite;
                var OrigenesConsultados_ = OrigenesConsultados;
                var AgrupacionesList_ = AgrupacionesList;

                SetProgramMessage("Cargando comprobantes del mes y año seleccionado...");

                callback2.RunMethod(new Thread(() => {
                    SearchData(origenes, AgrupacionIdList, AgrupacionesList_, OrigenesConsultados_, CurrentSettings_, Anio, Mes, CurrentSatellite_);
                }));
            } catch (Exception ex) {
                bEnableEvents = true;
                MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }
      #endregion

      #region SERVICIOS

      /// <summary>
      /// Runs on a worker thread and touches no controls; its only output is the FINISHED or ERROR
      /// event.
      /// </summary>
      private void SearchMonthlySummary(CLS_gMaestraBAL gMaestraBAL, int Anio, int Mes, string Origen) {
        try {
          var DTB = gMaestraBAL.GetResumenMensual(Anio, Mes, false, Origen);

          callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED", Obj = DTB });
        } catch (Exception ex) {
          callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = $"SearchMonthlySummary: {ex.Message}" });
        }
      }



      /// <summary>
      /// Worker-thread query of the receipts for the focused groupings. origenes is a
      /// comma-separated origin list. Origins not used by any selected grouping are removed from
      /// it, and only origins listed in OrigenesConsultados as not yet queried are loaded. Results
      /// go back as a dictionary under four keys read by Callback_GralCallBack2.
      /// </summary>
      private void SearchData(string origenes, List<int> AgrupacionIdList, List<CLS_AgrupacionesInfo> AgrupacionesList, List<OrigenStruct> OrigenesConsultados, GeneralSettings CurrentSettings, int Anio, string Mes, SatelliteType CurrentSatellite) {
        try {
          bool Clientes = false;
          bool Proveedores = false;
          bool Nomina = false;

          // A grouping ID sets a flag only when AgrupacionesList has an entry with both that ID
          // and that origin, and unknown IDs set nothing. Example: IDs [3], where 3 is a
          // Proveedores grouping, leave only Proveedores true.
          foreach (int Agrupacion in AgrupacionIdList) {
            if (AgrupacionesList.Exists(x => x.Origen == "Clientes" && x.Id == Agrupacion)) Clientes = true;
            if (AgrupacionesList.Exists(x => x.Origen == "Proveedores" && x.Id == Agrupacion)) Proveedores = true;
            if (AgrupacionesList.Exists(x => x.Origen == "Recibos de Nómina" && x.Id == Agrupacion)) Nomina = true;
          }

          // Unflagged origins are dropped from the string so the loop below never queries them,
          // and flagged ones go through AddOrigen.
          if (Clientes == false)
            origenes = RemoveOrigen(origenes, "Clientes");
          else
            AddOrigen("Clientes");

          if (Proveedores == false)
            origenes = RemoveOrigen(origenes, "Proveedores");
          else
            AddOrigen("Proveedores");

          if (Nomina == false)
            origenes = RemoveOrigen(origenes, "Recibos de Nómina");
          else
            AddOrigen("Recibos de Nómina");


          // lista1 collects active receipts and lista2 cancelled ones. Starting every container
          // empty means the dictionary always holds four non-null values, even when origenes ends
          // up empty.
          var lista1 = new List<CLS_gMaestraInfo>();
          var lista2 = new List<CLS_gMaestraInfo>();

          var _import_dtNombresImpuestos = new DataTable();
          var _import_dtFacturasImpuestos = new DataTable();

          if (string.IsNullOrEmpty(origenes) == false) {
            callback2.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGE", StrValue = "Obtener información del mes y año seleccionados..." });


            // An origin is marked as queried only after every origin loaded, so one whose load
            // failed is queried again on the next selection.
            var consultados = new List<string>();
            // Items may carry single quotes, which are stripped for the comparison with
            // OrigenesConsultados names, but os is passed to the queries unchanged.
            foreach (var os in origenes.Split(',')) {



                // An origin with no entry in OrigenesConsultados, or already marked Consultado, is
                // skipped, so repeated row changes don't reload it.
                if (OrigenesConsultados.Exists(x => x.Nombre == os.Replace("'", string.Empty) && x.Consultado == false)) {
                  consultados.Add(os.Replace("'", string.Empty));

                    List<CLS_gMaestraInfo> gMaestraList;
                    // The general config is read again for each origin, and its
                    // EstadoDeCuentaCombustible flag chooses GetEntityObjectsbyMesAño2 over
                    // GetEntityObjectsbyMesAño.
                    generalConfig = generalConfigBAL.GetGeneralConfigInfo();
                    if (generalConfig.EstadoDeCuentaCombustible)
                    {
                        gMaestraList = CurrentSettings.m_gMaestraBAL.GetEntityObjectsbyMesAño2(Mes, Anio, false,
                        CurrentSettings.FieldsMaestra, os);
                    }
                    else
                    {
                        gMaestraList = CurrentSettings.m_gMaestraBAL.GetEntityObjectsbyMesAño(Mes, Anio, false,
                        CurrentSettings.FieldsMaestra, os);
                    }

                  // Each receipt lands in exactly one of the two lists, split on its Cancelado
                  // flag.
                  var gMaestraListVigentes = gMaestraList.FindAll(x => x.Cancelado == false);
                  var gMaestraListCancelados = gMaestraList.FindAll(x => x.Cancelado);

                  lista1.AddRange(gMaestraListVigentes);
                  lista2.AddRange(gMaestraListCancelados);


                  #region SHOW TAXES

                  if (CurrentSettings.ShowTaxes) {
                    callback2.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGE", StrValue = "Cargando Impuestos..." });

                    var _dtTemp = new DataTable();

                    // ShowTaxesSum takes precedence over ShowTaxesDetail, and with neither set
                    // _dtTemp stays an empty table that the check below skips. The AuditaNET
                    // satellite uses the plain queries and any other satellite the 3_3 variants.
                    if (CurrentSettings.ShowTaxesSum)
                      _dtTemp =
                        CurrentSatellite == SatelliteType.AuditaNET
                          ? CurrentSettings.m_gMaestraBAL.GetFacturasAndImpuestosbyMesAñoSum(Mes, Anio, os)
                          : CurrentSettings.m_gMaestraBAL.GetFacturasAndImpuestosbyMesAñoSum3_3(Mes,
                            Anio, os);
                    else if (CurrentSettings.ShowTaxesDetail)
                      _dtTemp =
                        CurrentSatellite == SatelliteType.AuditaNET
                          ? CurrentSettings.m_gMaestraBAL.GetFacturasAndImpuestosbyMesAño(Mes, Anio, os)
                          : CurrentSettings.m_gMaestraBAL.GetFacturasAndImpuestosbyMesAño3_3(Mes, Anio, os);

                    if (_dtTemp != null && _dtTemp.Rows.Count > 0) {
                      // ToTable(true, "IMP") keeps distinct IMP values, giving one row per tax
                      // name for this origin. Merge appends rows when no primary key is set, so a
                      // name found in two origins appears twice in the combined table.
                      var _dtNombresImpuestosTemp = _dtTemp.DefaultView.ToTable(true, "IMP");
                      if (_dtNombresImpuestosTemp != null)
                        _import_dtNombresImpuestos.Merge(_dtNombresImpuestosTemp);
                      _import_dtFacturasImpuestos.Merge(_dtTemp);
                    }
                  }

                  #endregion
                }
            }
            consultados.ForEach(UpdateOrigen);
          }

          Dictionary<string, object> dict_result = new Dictionary<string, object>();
          dict_result.Add("VIGENTES_LIST", lista1);
          dict_result.Add("CANCELADOS_LIST", lista2);
          dict_result.Add("NOMBRES_IMPUESTOS", _import_dtNombresImpuestos);
          dict_result.Add("FACTURAS_IMPUESTOS", _import_dtFacturasImpuestos);

          callback2.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED", Obj = dict_result });
        } catch (Exception ex) {
          callback2.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = $"SearchData: {ex.Message}" });
        }
      }

      /// <summary>
      /// Handles events from SearchMonthlySummary. FINISHED clears both receipt lists,
      /// OrigenesConsultados and both tax tables so later detail loads start from empty state, then
      /// loads the pivot and calls FocusedCellChanged on the grouping control.
      /// </summary>
      private void Callback_GralCallBack(object sender, CLS_BackgroundResponse e) {
        try {
          switch (e.Response.StepCustom) {
            // Undoes what SearchSimpleButton_Click set up: status text, splash, pivot and
            // bEnableEvents.
            case "ERROR":
              SetProgramMessage(string.Empty);
              LoadingSplash.Hide();
              ctrL_GeneralAgrupacion1.pivot.Enabled = true;
              MessageBox.Show(string.Format("El proceso terminó con error: {0}", e.Response.MssgError), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
              bEnableEvents = true;
              break;
            case "MESSAGE":
              SetProgramMessage(e.Response.StrValue);
              break;
            case "FINISHED":
              m_gMaestraCancList = new List<CLS_gMaestraInfo>();
              m_gMaestraVigeList = new List<CLS_gMaestraInfo>();
              // Replaced with an empty list, and SearchData loads only origins that have an entry
              // here marked as not queried.
              OrigenesConsultados = new List<OrigenStruct>();
              dtNombresImpuestos = new DataTable();
              dtFacturasImpuestos = new DataTable();
              // Year and month are read from the controls again here, not from AnioSeleccionado
              // and MesSeleccionado.
              ctrL_GeneralAgrupacion1.m_anio = Convert.ToInt32(AnioSpinEdit.EditValue);
              ctrL_GeneralAgrupacion1.m_Mes = MonthComboBoxEdit.SelectedItem.ToString();
              ctrL_GeneralAgrupacion1.LoadPivotGridData(e.Response.Obj as DataTable);
              ctrL_GeneralAgrupacion1.FocusedCellChanged();
              break;
          }
        } catch (Exception ex) {
          MessageBox.Show(string.Format("Callback_GralCallBack: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
        }
      }
      /// <summary>
      /// Handles events from SearchData. FINISHED merges the tax tables, adds tax columns and
      /// appends receipts to the lists cleared by the last summary. It then filters by status,
      /// orders by focused grouping, converts amounts and binds the detail grid.
      /// </summary>
      private void Callback_GralCallBack2(object sender, CLS_BackgroundResponse e) {
        try {
          switch (e.Response.StepCustom) {
            case "ERROR":
              SetProgramMessage(string.Empty);
              LoadingSplash.Hide();
              ctrL_GeneralAgrupacion1.pivot.Enabled = true;
              MessageBox.Show(string.Format("El proceso terminó con error: {0}", e.Response.MssgError), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
              bEnableEvents = true;
              break;
            case "MESSAGE":
              SetProgramMessage(e.Response.StrValue);
              break;
            case "FINISHED":
              try {
                // The grid is unbound first, so a load that finds no receipts leaves it empty
                // instead of showing the previous grouping's rows.
                ImportGrid2Control1.DataSource = null;

                if (ctrL_GeneralAgrupacion1.AgrupacionIdList.Count == 0) {
                  TrabajadoresZalbenobarButtonItem.Enabled = false;
                }

                Dictionary<string, object> dict_result = e.Response.Obj as Dictionary<string, object>;
                // Merge adds to tables that only Callback_GralCallBack resets, so tax names and
                // rows from every detail load since the last summary are kept.
                dtNombresImpuestos.Merge(dict_result["NOMBRES_IMPUESTOS"] as DataTable);
                dtFacturasImpuestos.Merge(dict_result["FACTURAS_IMPUESTOS"] as DataTable);

                #region AÑADE LAS COLUMNAS CORRESPONDIENTES DE LOS IMPUESTOS CALCULADOS
                if (dtNombresImpuestos != null && dtNombresImpuestos.Rows.Count > 0) {
                  foreach (var _row in dtNombresImpuestos.Rows) {
                    var fieldColumnName = ((System.Data.DataRow)_row)["IMP"].ToString();

                    // The view's columns are searched from the end for one with this field name,
                    // and a match is removed so the column added below isn't duplicated; an idx of
                    // 0 stands for no match.
                    var idx = 0;
                    foreach (GridColumn _col in ImportGrid1View.Columns.Reverse()) {
                      if (fieldColumnName == _col.FieldName) {
                        idx = _col.AbsoluteIndex;
                        break;
                      }
                    }
                    if (idx != 0) {
                      ImportGrid1View.Columns.RemoveAt(idx);
                    }

                    GridColumn imp_field = ImportGrid1View.Columns.AddField(fieldColumnName);
                    imp_field.Name = fieldColumnName;
                    imp_field.Caption = fieldColumnName;
                    imp_field.Visible = true;
                    imp_field.FieldName = fieldColumnName;
                    imp_field.UnboundType = UnboundColumnType.Decimal;
                    imp_field.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
                    imp_field.DisplayFormat.FormatString = "c2";
                    imp_field.SummaryItem.FieldName = imp_field.FieldName;
                    imp_field.SummaryItem.DisplayFormat = "{0:C}";
                    imp_field.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum;
                    // Removing the handler before adding it keeps a single subscription, however
                    // many tax columns or loads run.
                    ImportGrid1View.CustomUnboundColumnData -= ImportGrid1View_CustomUnboundColumnData;
                    ImportGrid1View.CustomUnboundColumnData += ImportGrid1View_CustomUnboundColumnData;
                    // columnasNuevas records each added tax column name.
                    columnasNuevas.Add(imp_field.FieldName);
                  }
                }
                #endregion
                var gMaestraVigeList = dict_result["VIGENTES_LIST"] as List<CLS_gMaestraInfo>;
                var gMaestraCancList = dict_result["CANCELADOS_LIST"] as List<CLS_gMaestraInfo>;

                // These lists accumulate across detail loads and are reset only in
                // Callback_GralCallBack's FINISHED branch.
                if (gMaestraVigeList != null && gMaestraVigeList.Count > 0) {
                  m_gMaestraVigeList.AddRange(gMaestraVigeList);
                }

                if (gMaestraCancList != null && gMaestraCancList.Count > 0) {
                  m_gMaestraCancList.AddRange(gMaestraCancList);
                }

                // Rebuilt on each load from the accumulated lists. Active receipts with ID > 0 go
                // in when the status filter is empty or includes Vigente, then all cancelled ones
                // when it is empty or includes Cancelado. Example: a filter of [Cancelado] gives
                // only cancelled receipts.
                m_gMaestraList = new List<CLS_gMaestraInfo>();

                if (m_gMaestraVigeList != null && m_gMaestraVigeList.Count > 0) {
                  if (ctrL_GeneralAgrupacion1.EstatusList.Count == 0 || ctrL_GeneralAgrupacion1.EstatusList.Contains("Vigente")) {
                    m_gMaestraList = this.m_gMaestraVigeList.FindAll(x => x.ID > 0);
                  }
                }

                if (m_gMaestraCancList != null && m_gMaestraCancList.Count > 0) {
                  if (ctrL_GeneralAgrupacion1.EstatusList.Count == 0 || ctrL_GeneralAgrupacion1.EstatusList.Contains("Cancelado")) {
                    m_gMaestraList.AddRange(this.m_gMaestraCancList);
                  }
                }

                // Sorting by ID puts receipts within each grouping in ID order, since FindAll
                // below keeps list order.
                m_gMaestraList.Sort((x, y) => x.ID.CompareTo(y.ID));

                if (m_gMaestraList != null && m_gMaestraList.Count > 0 && ctrL_GeneralAgrupacion1.AgrupacionIdList != null && ctrL_GeneralAgrupacion1.AgrupacionIdList.Count > 0) {
                  Cursor = Cursors.WaitCursor;
                  string Origen = string.Empty;
                  string TipoComprobante = string.Empty;

                  TempGridCheckMarkSelection.ClearSelection();
                  TrabajadoresZalbenobarButtonItem.Enabled = false;
                  var gMaestraInfoList = new List<CLS_gMaestraInfo>();
                  // Reverse works in place on the control's own list, so groupings are visited,
                  // and their receipts appended to the grid list, from last to first.
                  ctrL_GeneralAgrupacion1.AgrupacionIdList.Reverse();
                  foreach (int Agrupacion in ctrL_GeneralAgrupacion1.AgrupacionIdList) {
                    List<CLS_gMaestraInfo> _temp = m_gMaestraList.FindAll(x => x.AgrupacionId == Agrupacion);
                    if (_temp != null && _temp.Count > 0) {
                      foreach (CLS_gMaestraInfo gMaestraInfo in _temp) {
                        // The button is enabled when any receipt is an "egreso" payroll receipt.
                        if (gMaestraInfo.Origen.Trim() == "Recibos de Nómina" && string.Equals(gMaestraInfo.TipoComprobante, "egreso")) {
                          TrabajadoresZalbenobarButtonItem.Enabled = true;
                        }

                        // SeConvirtioMXN marks an object as already converted. The same objects
                        // stay in the accumulated lists across loads, so without the flag each
                        // load would run ToCurrency again on amounts already converted.
                        if (gMaestraInfo.SeConvirtioMXN == false) {
                          gMaestraInfo.Total = ToCurrency(gMaestraInfo.Total, gMaestraInfo);
                          gMaestraInfo.Subtotal = ToCurrency(gMaestraInfo.Subtotal, gMaestraInfo);
                          gMaestraInfo.Iva = ToCurrency(gMaestraInfo.Iva, gMaestraInfo);
                          gMaestraInfo.Descuento = ToCurrency(gMaestraInfo.Descuento, gMaestraInfo);
                          gMaestraInfo.SeConvirtioMXN = true;
                        }

                        gMaestraInfoList.Add(gMaestraInfo);
                        // Origen keeps the value of the last receipt added, and verifyGridLayout
                        // applies that single origin to the whole grid.
                        Origen = gMaestraInfo.Origen;
                        TipoComprobante = gMaestraInfo.TipoComprobante.Trim().ToUpper();
                      }
                    }
                  }

                  if (!string.IsNullOrEmpty(Origen)) {
                    verifyGridLayout(Origen);
                  }

                  ImportGrid2Control1.DataSource = gMaestraInfoList;
                  ImportGrid1View.ExpandAllGroups();
                }

                // The Zalbeno buttons are shown only when ImportZalbeno is enabled.
                if (CurrentSettings.ImportZalbeno) {
                  TrabajadoresZalbenobarButtonItem.Visibility = BarItemVisibility.Always;
                }
                else {
                  ExportarZalbenobarButtonItem.Visibility = BarItemVisibility.Never;
                  TrabajadoresZalbenobarButtonItem.Visibility = BarItemVisibility.Never;
                }
              }
              catch (Exception ex) {
                // Passes the error to the outer catch, which shows it; the finally below runs
                // first and releases the UI.
                throw ex;
              }
              finally {
                // Runs on both success and failure of FINISHED, restoring the state set when the
                // detail load started.
                bEnableEvents = true;
                SetProgramMessage(string.Empty);
                ctrL_GeneralAgrupacion1.pivot.Enabled = true;
                LoadingSplash.Hide();
              }
              break;
          }
          return;
        } catch (Exception ex) {
          SetProgramMessage(string.Empty);
          LoadingSplash.Hide();
          MessageBox.Show(string.Format("Callback_GralCallBack2: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
          bEnableEvents = true;
          return;
        } finally
        {
            // Runs for every event, MESSAGE included, and resets the wait cursor set while
            // receipts are bound.
            Cursor = Cursors.Default;

        }
      }
      #endregion

      #region MENUS
      /// <summary>
      /// Sends the rows checked in the detail grid to xANC140010 as a modal dialog. bEnableEvents
      /// stays false while it is open, and the finally restores it and the cursor on any exit.
      /// </summary>
      private void AgrupacionBarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
        if (bEnableEvents == false)
          return;

        bEnableEvents = !bEnableEvents;
        Cursor = Cursors.WaitCursor;

        try {
          if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0) {
            List<CLS_gMaestraInfo> lst = new List<CLS_gMaestraInfo>();
            // Rows are cast with as, so a selected row of another type is added as null.
            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++) {
              lst.Add(TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo);
            }

            if (lst.Count > 0) {
              using (xANC140010 _frm = new xANC140010()) {
                _frm.gMaestraInfoList = lst;
                _frm.CurrentSettings = CurrentSettings;
                _frm.ShowDialog();
              }

              // The selection is cleared after the dialog closes, whatever its result.
              TempGridCheckMarkSelection.ClearSelection();
            }
          }
        } catch (Exception ex) {
          MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
        } finally {
          bEnableEvents = true;
          Cursor = Cursors.Default;
        }
      }

      /// <summary>
      /// Moves the checked rows to another fiscal year through xANC150010. The confirmation is
      /// asked only when rows are checked, because the &amp;&amp; stops before MessageBox.Show
      /// otherwise.
      /// </summary>
      private void CambiarañoBarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
        if (bEnableEvents == false) return;

        bEnableEvents = !bEnableEvents;
        Cursor = Cursors.WaitCursor;

        try {
          if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0 && MessageBox.Show("Confirma que desea mover los registros seleccionados a otro ejercicio?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes) {
            List<CLS_gMaestraInfo> lst = new List<CLS_gMaestraInfo>();
            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++) {
              lst.Add(TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo);
            }

            if (lst.Count > 0) {
              using (xANC150010 _frm = new xANC150010()) {
                _frm.gMaestraInfoList = lst;
                _frm.gMaestraBal = CurrentSettings.m_gMaestraBAL;
                _frm.CurrentSatellite = CurrentSatellite;
                _frm.ShowDialog();
              }

              // reloadData runs after the dialog closes, whatever its result, so the grid reflects
              // any moved records.
              reloadData();
            }
          }
        } catch (Exception ex) {
          MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
        } finally {
          bEnableEvents = true;
          Cursor = Cursors.Default;
        }
      }

      /// <summary>
      /// Toggles the detail view's preview rows on and off.
      /// </summary>
      private void ShowInfobarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
        if (ImportGrid1View.OptionsView.ShowPreview) {
          ImportGrid1View.OptionsView.ShowPreview = false;
        } else {
          ImportGrid1View.OptionsView.ShowPreview = true;
        }
      }

        #endregion
    }
}
