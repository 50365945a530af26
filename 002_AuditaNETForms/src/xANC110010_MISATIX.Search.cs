/*
 * Loads CFDI receipts for a chosen month and year. A search first fills the grouping pivot with a
 * monthly summary. Changing the focused grouping then loads that grouping's receipts, split into
 * valid and cancelled rows, plus optional tax tables. The handlers in the first region do all of
 * this on the UI thread and write straight to the grids. The second region copies control values
 * into locals and runs SearchMonthlySummary and SearchData on threads started through callback and
 * callback2, which report back through FireEvent events tagged by StepCustom. The search must run
 * before the focus handler, because it sets MesSeleccionado and AnioSeleccionado, which the focus
 * handler reads; bEnableEvents acts as a re-entry guard around both.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using LORVAVEX.EVRERA;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraPivotGrid;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using DevExpress.Utils;
using System.Resources;
using DevExpress.Data;
using DevExpress.XtraCharts;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid;
using DevExpress.XtraLayout.Utils;
using DevExpress.XtraPrinting;
using DevExpress.XtraRichEdit.API.Native;
using DevExpress.XtraReports;
using DevExpress.XtraReports.Parameters;
using DevExpress.XtraRichEdit;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA;
using System.Threading;
using System.Diagnostics;
using System.ServiceModel;
using SATDownloaderCore;
using DataTable = System.Data.DataTable;
using System.ServiceModel.Security;
using System.Net.Mail;
using DevExpress.XtraVerticalGrid.Rows;
using System.ServiceModel.Channels;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using CFDLib;
using LORVAVEX.EVRERA.BackgroundTask;
using Microsoft.Win32.TaskScheduler;
using Ionic.Zip;
using System.Security.Cryptography.X509Certificates;
using Newtonsoft.Json;
using System.Net.Http;
using LORVAVEX.EVRERA.Forms;

using DevExpress.PivotGrid;
using System.Data;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraBars;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraPivotGrid.Localization;
using DevExpress.XtraPivotGrid.Customization;
using DevExpress.Utils.Menu;
using DevExpress.Xpo;
using DevExpress.XtraEditors.DXErrorProvider;
using LORVAVEX.EVRERA.Data;
using DevExpress.XtraBars.Docking2010.Views.Widget;
using AuditaNET.Forms;
using DevExpress.DataAccess.ConnectionParameters;
using DevExpress.XtraPivotGrid.Data;
using System.Data.Common;
using System.Data.OleDb;
using DevExpress.XtraSpreadsheet.Import.OpenXml;
using System.Linq;
using DevExpress.XtraExport.Implementation;
using System.Web;
using System.Net.NetworkInformation;
using DevExpress.Map.Native;
using DevExpress.Skins;
using DevExpress.Utils.Extensions;
using Microsoft.Data.SqlClient;

namespace AuditaNET.Forms
{
    public partial class xANC110010_MISATIX : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region Old Code

        /// <summary>
        /// Runs the whole monthly search on the UI thread. It validates the year and month, resets
        /// the per-month caches, loads the summary into the grouping control and sets the
        /// visibility of the two Zalbeno bar items. Clearing bEnableEvents here and restoring it in
        /// finally stops a second click or a dependent event from re-entering while the load runs.
        /// </summary>
        private void SearchSimpleButton_Click_OLD(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    this.Cursor = Cursors.WaitCursor;

                    if (!splashScreenManager1.IsSplashFormVisible)
                        splashScreenManager1.ShowWaitForm();

                    // Lets the wait form paint before the blocking database call below, since this
                    // method holds the UI thread until it returns.
                    Application.DoEvents();

                    // Years up to 2010 are rejected: 2010 throws, 2011 passes. The thrown message
                    // reaches the user through the catch block below.
                    if (Convert.ToInt32(AnioSpinEdit.EditValue) < 2011)
                    {
                        throw new Exception("Debe establecer un año superior al 2010");
                    }

                    // An empty month text is rejected the same way, through the catch block.
                    if (string.IsNullOrEmpty(MonthComboBoxEdit.SelectedItem.ToString()))
                    {
                        throw new Exception("Debe establecer un mes");
                    }

                    // Each search starts with empty receipt lists, an empty list of consulted
                    // sources and empty tax tables, so rows and flags from a previous month cannot
                    // mix into the new one.
                    m_gMaestraCancList = new List<CLS_gMaestraInfo>();
                    m_gMaestraVigeList = new List<CLS_gMaestraInfo>();
                    OrigenesConsultados = new List<OrigenStruct>();
                    dtNombresImpuestos = new DataTable();
                    dtFacturasImpuestos = new DataTable();

                    splashScreenManager1.SetWaitFormDescription("Obteniendo el resumen mensual...");

                    // The grouping control receives the year and the month text before its pivot
                    // data is loaded.
                    ctrL_GeneralAgrupacion1.m_anio = Convert.ToInt32(AnioSpinEdit.EditValue);
                    ctrL_GeneralAgrupacion1.m_Mes = MonthComboBoxEdit.SelectedItem.ToString();

                    // The month number passed is the combo's zero-based SelectedIndex plus one, so
                    // the first item gives 1; the origin list is the text of OrigenlabelControl.
                    ctrL_GeneralAgrupacion1.LoadPivotGridData(
                   CurrentSettings_MISATIX.m_gMaestraBAL.GetResumenMensual(
                       Convert.ToInt32(AnioSpinEdit.EditValue),
                       MonthComboBoxEdit.SelectedIndex + 1, false,
                       OrigenlabelControl.Text)
                   );

                    ctrL_GeneralAgrupacion1.FocusedCellChanged();

                    // When ImportZalbeno is set, only the workers item is shown and the export
                    // item keeps its current visibility; otherwise both items are hidden.
                    if (CurrentSettings_MISATIX.ImportZalbeno)
                    {
                        TrabajadoresZalbenobarButtonItem.Visibility = BarItemVisibility.Always;
                    }
                    else
                    {
                        ExportarZalbenobarButtonItem.Visibility = BarItemVisibility.Never;
                        TrabajadoresZalbenobarButtonItem.Visibility = BarItemVisibility.Never;
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace
                                , "Información",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Asterisk);
                }
                finally
                {
                    // The finally block runs on success and on failure alike, so the wait form
                    // closes, the event guard reopens and the cursor resets in both cases.
                    if (splashScreenManager1.IsSplashFormVisible)
                        splashScreenManager1.CloseWaitForm();

                    bEnableEvents = true;
                    SetProgramMessage("");
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Loads receipts for the groupings selected in the pivot control, on the UI thread. Each
        /// source is queried at most once per search and its rows are cached. The rows are then
        /// filtered by status, their amounts converted, and the result bound to ImportGrid2Control1
        /// with a column layout chosen from the rows.
        /// </summary>
        private void ctrL_GeneralAgrupacion1_FocuserRowChanged_OLD(object sender, EventArgs e)
        {
            try
            {
                // Clearing the data source first means the grid shows nothing if the steps below
                // find no rows or throw.
                ImportGrid2Control1.DataSource = null;

                if (ctrL_GeneralAgrupacion1.AgrupacionIdList.Count == 0)
                {
                    TrabajadoresZalbenobarButtonItem.Enabled = false;
                }

                string origen = "";
                string tipo = "";
                string webServices = OrigenlabelControl.Text;
                bool clientes = false;
                bool proveedores = false;
                bool nomina = false;

                // Each selected grouping id is looked up in AgrupacionesList to learn which of the
                // three sources it belongs to.
                foreach (int Agrupacion in ctrL_GeneralAgrupacion1.AgrupacionIdList)
                {
                    if (AgrupacionesList.Exists(x => x.Origen == "Clientes" && x.Id == Agrupacion))
                    {
                        clientes = true;
                    }
                    if (AgrupacionesList.Exists(x => x.Origen == "Proveedores" && x.Id == Agrupacion))
                    {
                        proveedores = true;
                    }
                    if (AgrupacionesList.Exists(x => x.Origen == "Recibos de Nómina" && x.Id == Agrupacion))
                    {
                        nomina = true;
                    }
                }

                // A source with no selected grouping is passed with the list to RemoveOrigen, and
                // a source with at least one is passed to AddOrigen. Example: with groupings only
                // from Proveedores, RemoveOrigen is applied for Clientes and for Recibos de
                // Nómina.
                if (!clientes)
                {
                    webServices = RemoveOrigen(webServices, "Clientes");
                }
                else
                {
                    AddOrigen("Clientes");
                }

                if (!proveedores)
                {
                    webServices = RemoveOrigen(webServices, "Proveedores");
                }
                else
                {
                    AddOrigen("Proveedores");
                }

                if (!nomina)
                {
                    webServices = RemoveOrigen(webServices, "Recibos de Nómina");
                }
                else
                {
                    AddOrigen("Recibos de Nómina");
                }

                //Si se envía al menos 1 agrupación del mes y el año seleccionados
                if (!string.IsNullOrEmpty(webServices))
                {
                    if (!splashScreenManager1.IsSplashFormVisible)
                        splashScreenManager1.ShowWaitForm();

                    splashScreenManager1.SetWaitFormDescription("Obtener información del mes y año seleccionados...");

                    // Entries of the origin list may carry single quotes. The quotes are stripped
                    // to match OrigenStruct.Nombre, while the quoted text is what goes to the data
                    // layer.
                    string[] arrOrigenes = webServices.Split(',');
                    for (int i = 0; i < arrOrigenes.Length; i++)
                    {
                        string origenStr = arrOrigenes[i];

                        if (OrigenesConsultados.Exists(x => x.Nombre == origenStr.Replace("'", string.Empty) && x.Consultado == false))
                        {
                            // UpdateOrigen is called before the query here, the reverse of the
                            // order used in SearchData.
                            UpdateOrigen(origenStr.Replace("'", string.Empty));

                            var totalesxorigen = CurrentSettings_MISATIX.m_gMaestraBAL.GetEntityObjectsbyMesAño(MonthComboBoxEdit.SelectedItem.ToString(), Convert.ToInt32(AnioSpinEdit.EditValue), false, CurrentSettings_MISATIX.FieldsMaestra, origenStr);

                            // Rows build up in the two cached lists across focus changes;
                            // SearchSimpleButton_Click_OLD resets them, this handler does not.
                            m_gMaestraVigeList.AddRange(totalesxorigen.FindAll(x => x.Cancelado == false));
                            m_gMaestraCancList.AddRange(totalesxorigen.FindAll(x => x.Cancelado == true));

                            if (CurrentSettings_MISATIX.ShowTaxes)
                            {
                                SetProgramMessage(" Cargando Impuestos...");

                                DataTable dtImport = new DataTable();

                                // ShowTaxesSum takes precedence over ShowTaxesDetail; with neither
                                // set, dtImport stays an empty table and nothing is merged. The
                                // AuditaNET satellite uses the plain queries, any other satellite
                                // the 3_3 variants.
                                if (CurrentSettings_MISATIX.ShowTaxesSum)
                                {
                                    dtImport = CurrentSatellite_MISATIX == SatelliteType.AuditaNET ?
                                   CurrentSettings_MISATIX.m_gMaestraBAL.GetFacturasAndImpuestosbyMesAñoSum(MonthComboBoxEdit.SelectedItem.ToString(), Convert.ToInt32(AnioSpinEdit.EditValue), origenStr) :
                                   CurrentSettings_MISATIX.m_gMaestraBAL.GetFacturasAndImpuestosbyMesAñoSum3_3(MonthComboBoxEdit.SelectedItem.ToString(), Convert.ToInt32(AnioSpinEdit.EditValue), origenStr);
                                }
                                else if (CurrentSettings_MISATIX.ShowTaxesDetail)
                                {
                                    dtImport = CurrentSatellite_MISATIX == SatelliteType.AuditaNET ?
                                   CurrentSettings_MISATIX.m_gMaestraBAL.GetFacturasAndImpuestosbyMesAño(MonthComboBoxEdit.SelectedItem.ToString(), Convert.ToInt32(AnioSpinEdit.EditValue), origenStr) :
                                   CurrentSettings_MISATIX.m_gMaestraBAL.GetFacturasAndImpuestosbyMesAño3_3(MonthComboBoxEdit.SelectedItem.ToString(), Convert.ToInt32(AnioSpinEdit.EditValue), origenStr);
                                }

                                if (dtImport != null && dtImport.Rows.Count > 0)
                                {
                                    // ToTable(true, "IMP") returns the distinct tax names of this
                                    // source. Merging appends them to the names gathered from
                                    // earlier sources, so a name can occur more than once in
                                    // dtNombresImpuestos.
                                    DataTable dtNombresImpuestos2 = dtImport.DefaultView.ToTable(true, "IMP");
                                    if (dtNombresImpuestos2 != null)
                                        dtNombresImpuestos.Merge(dtNombresImpuestos2);

                                    dtFacturasImpuestos.Merge(dtImport);
                                }

                                // Each tax name gets one unbound decimal column on
                                // ImportGrid1View, shown as currency with a sum summary. Its
                                // values come from ImportGrid1View_CustomUnboundColumnData, and
                                // its field name is recorded in columnasNuevas.
                                foreach (DataRow dr in dtNombresImpuestos.Rows)
                                {
                                    string fieldName = dr["IMP"].ToString();

                                    int totalColumnsCount = ImportGrid1View.Columns.Count;
                                    // columnaDiferente counts the columns whose FieldName differs
                                    // from the tax name, and it equals the column count only when
                                    // no column has that name. Example: with 12 columns and no
                                    // match the count is 12 and a column is added; with one match
                                    // it is 11 and nothing is added, which also absorbs repeated
                                    // names.
                                    int columnaDiferente = 0;

                                    foreach (GridColumn gridc in ImportGrid1View.Columns)
                                    {
                                        if (fieldName != gridc.FieldName)
                                            columnaDiferente = columnaDiferente + 1;
                                    }

                                    if (columnaDiferente == totalColumnsCount)
                                    {
                                        GridColumn gridcNew = ImportGrid1View.Columns.AddField(fieldName);
                                        gridcNew.Name = fieldName;
                                        gridcNew.Caption = fieldName;
                                        gridcNew.Visible = true;
                                        gridcNew.FieldName = fieldName;
                                        gridcNew.UnboundType = DevExpress.Data.UnboundColumnType.Decimal;
                                        gridcNew.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
                                        gridcNew.DisplayFormat.FormatString = "c2";
                                        gridcNew.SummaryItem.FieldName = gridcNew.FieldName;
                                        gridcNew.SummaryItem.DisplayFormat = "{0:C}";
                                        gridcNew.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum;
                                        ImportGrid1View.CustomUnboundColumnData += ImportGrid1View_CustomUnboundColumnData;
                                        columnasNuevas.Add(gridcNew.FieldName);
                                    }
                                }
                                SetProgramMessage("");
                            }
                        }
                    }

                    // m_gMaestraList is rebuilt whenever at least one source remains in the list;
                    // when none does, the list from the previous call is kept.
                    m_gMaestraList = new List<CLS_gMaestraInfo>();

                    if (m_gMaestraVigeList != null && m_gMaestraVigeList.Count > 0)
                    {
                        // An empty status filter shows both statuses; otherwise "Vigente" and
                        // "Cancelado" each switch their own list on.
                        if (ctrL_GeneralAgrupacion1.EstatusList.Count == 0 || ctrL_GeneralAgrupacion1.EstatusList.Contains("Vigente"))
                        {
                            // FindAll returns a new list, so adding the cancelled rows below
                            // leaves m_gMaestraVigeList unchanged; it also drops rows whose ID is
                            // zero or below.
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

                    // Sorting by ID interleaves valid and cancelled rows in ID order.
                    m_gMaestraList.Sort((x, y) => x.ID.CompareTo(y.ID));
                }

                if (m_gMaestraList != null && m_gMaestraList.Count > 0 && ctrL_GeneralAgrupacion1.AgrupacionIdList != null && ctrL_GeneralAgrupacion1.AgrupacionIdList.Count > 0)
                {
                    this.Cursor = Cursors.WaitCursor;

                    TempGridCheckMarkSelection.ClearSelection();

                    List<CLS_gMaestraInfo> list = new List<CLS_gMaestraInfo>();
                    // The workers button starts disabled and only a matching row in the loop
                    // enables it. Origen is trimmed for the match, while TipoComprobante must
                    // equal "egreso" exactly, case included.
                    TrabajadoresZalbenobarButtonItem.Enabled = false;

                    foreach (int Agrupacion in ctrL_GeneralAgrupacion1.AgrupacionIdList)
                    {
                        List<CLS_gMaestraInfo> maestrasXAgrupacion = m_gMaestraList.FindAll(x => x.AgrupacionId == Agrupacion);

                        if (maestrasXAgrupacion != null && maestrasXAgrupacion.Count > 0)
                        {
                            foreach (var gMaestra in maestrasXAgrupacion)
                            {
                                // The button is enabled when any row is an "egreso" payroll
                                // receipt.
                                if (gMaestra.Origen.Trim() == "Recibos de Nómina" && string.Equals(gMaestra.TipoComprobante, "egreso"))
                                {
                                    TrabajadoresZalbenobarButtonItem.Enabled = true;
                                }

                                // Each row added to the bound list has its four amounts passed
                                // through ToCurrency with the row itself, and SeConvirtioMXN set
                                // to true.
                                gMaestra.Total = ToCurrency(gMaestra.Total, gMaestra);
                                gMaestra.Subtotal = ToCurrency(gMaestra.Subtotal, gMaestra);
                                gMaestra.Iva = ToCurrency(gMaestra.Iva, gMaestra);
                                gMaestra.Descuento = ToCurrency(gMaestra.Descuento, gMaestra);
                                gMaestra.SeConvirtioMXN = true;
                                list.Add(gMaestra);
                                // origen and tipo keep the values of the last row processed, so
                                // the layout below follows the last row of the last selected
                                // grouping that has rows.
                                origen = gMaestra.Origen;
                                tipo = gMaestra.TipoComprobante.Trim().ToUpper();
                            }
                        }
                    }

                    if (!string.IsNullOrEmpty(origen))
                    {
                        verifyGridLayout(origen);

                        // Example: a last row with TipoComprobante " pago " trims and uppercases
                        // to "PAGO". That shows the payment date and amount columns and hides
                        // discount, total, currency, version and payment form and method.
                        if (tipo == "PAGO")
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

                            // For Recibos de Nómina the payment date column keeps its current
                            // visibility; any other origin hides it.
                            if (!origen.Equals("Recibos de Nómina".Trim()))
                            {
                                FechaPagoGridColumn.Visible = false;
                            }

                            MontoPagoGridColumn.Visible = false;
                        }
                    }

                    ImportGrid2Control1.DataSource = list;
                    ImportGrid1View.ExpandAllGroups();
                    ImportGrid2Control1.RefreshDataSource();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace
                                , "Información",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Asterisk);
            }
            finally
            {
                this.Cursor = Cursors.Default;

                if (splashScreenManager1.IsSplashFormVisible)
                    splashScreenManager1.CloseWaitForm();

                bEnableEvents = true;
                SetProgramMessage("");
            }
        }

        #endregion

        #region Async methods

        /// <summary>
        /// Starts the monthly summary on a background thread, and ignores the click while
        /// callback's previous thread is still alive. After validation, the month, year and origin
        /// list are read from the controls into locals, so the thread never touches the controls,
        /// and the pivot is disabled while the thread runs.
        /// </summary>
        private void SearchSimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    if (callback.ThreadToRun == null || callback.ThreadToRun.IsAlive != true)
                    {
                        // Each validation failure reopens the event guard before returning,
                        // because no background work will run to end the search.
                        if (Convert.ToInt32(AnioSpinEdit.EditValue) < 2011)
                        {
                            MessageBox.Show("Debe establecer un año superior al 2010.",
                            "Información",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Asterisk);
                            bEnableEvents = true;
                            return;
                        }

                        if (string.IsNullOrEmpty(MonthComboBoxEdit.SelectedItem.ToString()))
                        {
                            MessageBox.Show("Debe establecer un mes.",
                            "Información",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Asterisk);
                            bEnableEvents = true;
                            return;
                        }

                        LoadingSplash.Show("Espere un momento", "Cargando resumen mensual...");

                        // MesSeleccionado and AnioSeleccionado keep the month and year of this
                        // search for ctrL_GeneralAgrupacion1_FocuserRowChanged. Receipts are
                        // therefore loaded for the searched month even if the editors change
                        // afterwards.
                        MesSeleccionado = MonthComboBoxEdit.SelectedItem.ToString();
                        AnioSeleccionado = Convert.ToInt32(AnioSpinEdit.EditValue);

                        int Anio = AnioSeleccionado;

                        // The month number is the position of the selected text in the combo's
                        // item list plus one, so the third item gives 3.
                        int Mes = MonthComboBoxEdit.Properties.Items.IndexOf(MesSeleccionado) + 1;

                        string Origen = OrigenlabelControl.Text;

                        ctrL_GeneralAgrupacion1.pivot.Enabled = false;
                        SetProgramMessage("Cargando resumen mensual...");

                        // SearchMonthlySummary reports the thread's result or error through
                        // callback.FireEvent.
                        callback.RunMethod(new Thread(() =>
                        {
                            SearchMonthlySummary(
                                CurrentSettings_MISATIX.m_gMaestraBAL,
                                Anio,
                                Mes,
                                Origen);
                        }));
                    }
                }
                catch (Exception ex)
                {
                    //Volver a habilitar los eventos
                    bEnableEvents = true;

                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace
                                , "Información",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Asterisk);
                }
            }
        }

        /// <summary>
        /// Starts loading receipts for the focused groupings on a background thread when callback2
        /// has no live thread; otherwise the focus change is ignored. Form fields and settings are
        /// copied to locals before the thread starts and handed to SearchData.
        /// </summary>
        private void ctrL_GeneralAgrupacion1_FocuserRowChanged(object sender, EventArgs e)
        {
            try
            {
                if (callback2.ThreadToRun == null || callback2.ThreadToRun.IsAlive != true)
                {
                    bEnableEvents = false;

                    ctrL_GeneralAgrupacion1.pivot.Enabled = false;
                    LoadingSplash.Show("Espere un momento", "Cargando comprobantes del mes y año seleccionado...");

                    string origenes = OrigenlabelControl.Text;

                    List<int> AgrupacionIdList = ctrL_GeneralAgrupacion1.AgrupacionIdList;

                    int Anio = AnioSeleccionado;
                    string Mes = MesSeleccionado;
                    GeneralSettings CurrentSettings = CurrentSettings_MISATIX;
                    SatelliteType CurrentSatellite = CurrentSatellite_MISATIX;
                    // The lists are reference types, so SearchData works on the same
                    // OrigenesConsultados and AgrupacionesList objects as the form, not on copies.
                    List<OrigenStruct> OrigenesConsultados_ = OrigenesConsultados;
                    List<CLS_AgrupacionesInfo> AgrupacionesList_ = AgrupacionesList;

                    SetProgramMessage("Cargando comprobantes del mes y año seleccionado...");

                    callback2.RunMethod(new Thread(() =>
                    {
                        SearchData(origenes, AgrupacionIdList, AgrupacionesList_, OrigenesConsultados_, CurrentSettings, Anio, Mes, CurrentSatellite);
                    }));


                }
            }
            catch (Exception ex)
            {
                //Volver a habilitar los eventos
                bEnableEvents = true;

                MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace
                            , "Información",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Asterisk);
            }
        }

        /// <summary>
        /// Runs on the background thread. It fetches the summary table and reports it in Obj with
        /// StepCustom "FINISHED". If the query throws, it reports "ERROR" with the message prefixed
        /// by the method name, and no exception escapes the thread.
        /// </summary>
        private void SearchMonthlySummary(
            CLS_gMaestraBAL gMaestraBAL,
            int Anio,
            int Mes,
            string Origen)
        {
            try
            {
                DataTable dtResumenMensual =
                gMaestraBAL.GetResumenMensual(
                    Anio,
                    Mes, false,
                    Origen);

                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "FINISHED",
                    Obj = dtResumenMensual
                });

                return;
            }
            catch (Exception ex)
            {
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    MssgError = string.Format("SearchMonthlySummary: {0}", ex.Message)
                });

                return;
            }
        }

        /// <summary>
        /// Background counterpart of the loading step in
        /// ctrL_GeneralAgrupacion1_FocuserRowChanged_OLD. It chooses the sources, queries each one
        /// not yet queried, and gathers valid and cancelled rows and tax tables, leaving status
        /// filtering, currency conversion and grid setup to the receiver. Everything comes back in
        /// one FINISHED event, or in an ERROR event whose message starts with "SearchData: ".
        /// </summary>
        private void SearchData(string origenes, List<int> AgrupacionIdList, List<CLS_AgrupacionesInfo> AgrupacionesList, List<OrigenStruct> OrigenesConsultados, GeneralSettings CurrentSettings, int Anio, string Mes, SatelliteType CurrentSatellite)
        {
            try
            {
                string webServices = origenes;
                bool clientes = false;
                bool proveedores = false;
                bool nomina = false;

                // Same source selection as the synchronous handler: a source with no selected
                // grouping goes through RemoveOrigen, and one with a selection goes to AddOrigen.
                foreach (int Agrupacion in AgrupacionIdList)
                {
                    if (AgrupacionesList.Exists(x => x.Origen == "Clientes" && x.Id == Agrupacion))
                    {
                        clientes = true;
                    }
                    if (AgrupacionesList.Exists(x => x.Origen == "Proveedores" && x.Id == Agrupacion))
                    {
                        proveedores = true;
                    }
                    if (AgrupacionesList.Exists(x => x.Origen == "Recibos de Nómina" && x.Id == Agrupacion))
                    {
                        nomina = true;
                    }
                }

                if (!clientes)
                {
                    webServices = RemoveOrigen(webServices, "Clientes");
                }
                else
                {
                    AddOrigen("Clientes");
                }

                if (!proveedores)
                {
                    webServices = RemoveOrigen(webServices, "Proveedores");
                }
                else
                {
                    AddOrigen("Proveedores");
                }

                if (!nomina)
                {
                    webServices = RemoveOrigen(webServices, "Recibos de Nómina");
                }
                else
                {
                    AddOrigen("Recibos de Nómina");
                }

                // These are fresh locals, so each call returns only rows from sources queried in
                // this call; with an empty source list, all four results come back empty.
                List<CLS_gMaestraInfo> vigentes = new List<CLS_gMaestraInfo>();
                List<CLS_gMaestraInfo> cancelados = new List<CLS_gMaestraInfo>();
                DataTable dtNombresImpuestos = new DataTable();
                DataTable dtFacturasImpuestos = new DataTable();

                //Si se envía al menos 1 agrupación del mes y el año seleccionados
                if (!string.IsNullOrEmpty(webServices))
                {
                    // MESSAGE events carry progress text in StrValue for the receiver to show.
                    callback2.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "MESSAGE",
                        StrValue = "Obtener información del mes y año seleccionados..."
                    });

                    string[] arrOrigenes = webServices.Split(',');
                    for (int i = 0; i < arrOrigenes.Length; i++)
                    {
                        string origenStr = arrOrigenes[i];

                        // A source is fetched only while its Consultado flag is false. Because
                        // UpdateOrigen runs after the query, the flag stays clear if the query
                        // throws. A source already marked as queried returns no
                        // rows in this run.
                        if (OrigenesConsultados.Exists(x => x.Nombre == origenStr.Replace("'", string.Empty) && x.Consultado == false))
                        {
                            var totalesxorigen = CurrentSettings.m_gMaestraBAL.GetEntityObjectsbyMesAño_MISATIX(Mes, Anio, false, CurrentSettings.FieldsMaestra, origenStr);

                            UpdateOrigen(origenStr.Replace("'", string.Empty));

                            // Rows are split by Cancelado into valid receipts (vigentes) and
                            // cancelled receipts (cancelados). The receiver chooses which to show from
                            // the status filter.
                            vigentes.AddRange(totalesxorigen.FindAll(x => x.Cancelado == false));
                            cancelados.AddRange(totalesxorigen.FindAll(x => x.Cancelado == true));

                            if (CurrentSettings.ShowTaxes)
                            {

                                callback2.FireEvent(new CLS_BackgroundResponseInfo()
                                {
                                    StepCustom = "MESSAGE",
                                    StrValue = "Cargando Impuestos..."
                                });

                                DataTable dtImport = new DataTable();

                                // ShowTaxesSum wins over ShowTaxesDetail; with neither set,
                                // dtImport stays empty and is skipped. AuditaNET uses the plain
                                // queries, other satellites the 3_3 variants.
                                if (CurrentSettings.ShowTaxesSum)
                                {
                                    dtImport = CurrentSatellite ==  SatelliteType.AuditaNET ?
                                    CurrentSettings.m_gMaestraBAL.GetFacturasAndImpuestosbyMesAñoSum(Mes, Anio, origenStr) :
                                    CurrentSettings.m_gMaestraBAL.GetFacturasAndImpuestosbyMesAñoSum3_3(Mes, Anio, origenStr);
                                }
                                else if (CurrentSettings.ShowTaxesDetail)
                                {
                                    dtImport = CurrentSatellite == SatelliteType.AuditaNET ?
                                    CurrentSettings.m_gMaestraBAL.GetFacturasAndImpuestosbyMesAño(Mes, Anio, origenStr) :
                                    CurrentSettings.m_gMaestraBAL.GetFacturasAndImpuestosbyMesAño3_3(Mes, Anio, origenStr);
                                }

                                if (dtImport != null && dtImport.Rows.Count > 0)


                                {
                                    // Distinct tax names are appended per source, so a name
                                    // present in two sources appears twice in NOMBRES_IMPUESTOS.
                                    DataTable dtNombresImpuestos2 = dtImport.DefaultView.ToTable(true, "IMP");
                                    if (dtNombresImpuestos2 != null)
                                        dtNombresImpuestos.Merge(dtNombresImpuestos2);

                                    dtFacturasImpuestos.Merge(dtImport);
                                }
                            }
                        }
                    }
                }

                // The receiver reads the results by these four keys, so renaming a key here needs
                // the same change wherever the dictionary is read.
                Dictionary<string, object> Result = new Dictionary<string, object>();
                Result.Add("VIGENTES_LIST", vigentes);
                Result.Add("CANCELADOS_LIST", cancelados);
                Result.Add("NOMBRES_IMPUESTOS", dtNombresImpuestos);
                Result.Add("FACTURAS_IMPUESTOS", dtFacturasImpuestos);

                callback2.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "FINISHED",
                    Obj = Result
                });

                return;
            }
            catch (Exception ex)
            {
                callback2.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    MssgError = string.Format("SearchData: {0}", ex.Message)
                });

                return;
            }
        }

        #endregion
    }
}
