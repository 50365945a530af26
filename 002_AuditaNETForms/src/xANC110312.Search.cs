/*
 * Searches imported receipt records by UUID, by RFC or by date range, and shows the results in a
 * DevExpress grid, with a ticked-row action that passes the chosen records to xANC140010. The
 * Search button checks the input, builds a SQL value list in the valores field, copies form state
 * into locals and starts SearchDateRange2 on a thread through callback2. The worker runs one
 * stored procedure per origin, merges the rows, may keep only rows whose CANCELADO is '0', and
 * reports MESSAGE, ERROR or FINISHED through callback2.FireEvent to Callback_GralCallBack2, which
 * converts amounts, orders rows to match the entered list and binds the grid. bEnableEvents guards
 * the handlers against re-entry, and Load must run first because it creates callback, callback2,
 * LoadingSplash and the row selector.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid;
using System.Threading;
using DevExpress.XtraBars;
using DevExpress.LookAndFeel;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;
using DevExpress.XtraGrid.Views.Grid;

using LORVAVEX.MINETRA.WinForms.Common;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.EVRERA.Controls;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.MINETRA.WinForms;

using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA;
using System.IO;
using System.Text;
using CrystalDecisions.CrystalReports.Engine;
using AuditaNET.Forms;
using LORVAVEX.MINETRA.CoreFoundation.Common;
using LORVAVEX.EVRERA.BackgroundTask;
using System.Diagnostics;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;


using ClosedXML.Excel;
using SpreadsheetGear;
using System.Xml.Serialization;
using LORVAVEX.EVRERA.BackgroundTask;
using System.Security.Cryptography.X509Certificates;
using ConnectorSATCore;
using SATDownloaderCore;
using Ionic.Zip;
using System.Xml.Schema;
using System.ServiceModel;
using static AuditaNET.Forms.xANC110012;
using DevExpress.Spreadsheet;
using DevExpress.XtraScheduler.Xml;
using DevExpress.Spreadsheet.Charts;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

namespace AuditaNET.Forms
{
    /// <summary>
    /// Formulario que gestiona la parte de reportes en Guardata
    /// </summary>
    public partial class xANC110312 : eBookGeneralRibbonForm
    {
        #region EVENTOS

        /// <summary>
        /// Runs inside the bEnableEvents guard. It hides two bar buttons, attaches the check-box
        /// selector to ImportGrid1View, makes sure a saved layout exists for each of the three
        /// origins, restores the Clientes layout, loads satellite settings and creates the two
        /// callbacks and the splash. An exception is shown with its stack trace, and the finally
        /// re-enables events and clears the status text.
        /// </summary>
        private void xANC110312_Load(System.Object sender, System.EventArgs e)
        {
            if (this.bEnableEvents == true)
            {
                this.bEnableEvents = false;
                try
                {
                    // With this flag false, SearchDateRange2 reports only the rows whose CANCELADO
                    // is '0'.
                    m_IsCancelledVisible = false;

                    ExportarZalbenobarButtonItem.Visibility = BarItemVisibility.Never;
                    // TrabajadoresZalbenobarButtonItem stays hidden; the FINISHED branch of
                    // Callback_GralCallBack2 only changes its Enabled state, never its visibility.
                    TrabajadoresZalbenobarButtonItem.Visibility = BarItemVisibility.Never;

                    // SelectSINF is made visible only for a positive SesionId; otherwise it keeps
                    // the visibility it already has.
                    if (SesionId  > 0)
                    {
                        SelectSINFBarButtonItem.Visibility = BarItemVisibility.Always;
                    }

                    this.SetProgramMessage("Cargando información");

                    // GetSelectedRecord and the grouping handler read ticked rows through this
                    // selector, and the grouping handler checks it for null before use.
                    this.TempGridCheckMarkSelection = new GridCheckBoxRowSelector(this.ImportGrid1View);


                    this.FormNameBarStaticItem.Caption = this.Name;

                    loadActualDate();

                    habilitacontoles();

                    this.LoadUserPermissions();


                    try
                    {

                        // On a first run, Clientes and Proveedores are both saved from the view's
                        // current layout, in that order. Recibos de Nómina is saved only after the
                        // embedded Recibo layout has been loaded into the view.
                        CLS_xtraGridControl cls_Grid = new CLS_xtraGridControl(); //crear archivo layout
                        if (!System.IO.File.Exists($"{GetPathFileLayout("Clientes")}"))
                        {
                            cls_Grid.SaveDevexpressLayout(GetNameLayout("Clientes"), this.ImportGrid1View);
                        }

                        if (!System.IO.File.Exists($"{GetPathFileLayout("Proveedores")}"))
                        {
                            cls_Grid.SaveDevexpressLayout(GetNameLayout("Proveedores"), this.ImportGrid1View);
                        }

                        if (!System.IO.File.Exists($"{GetPathFileLayout("Recibos de Nómina")}"))
                        {
                            // The Recibo resource string is encoded as UTF-8 bytes so that
                            // RestoreLayoutFromStream can read it from a stream positioned at its
                            // start.
                            MemoryStream Ms = new MemoryStream(System.Text.Encoding.UTF8.GetBytes(Properties.Resources.Recibo));
                            Ms.Seek(0, SeekOrigin.Begin);
                            this.ImportGrid1View.RestoreLayoutFromStream(Ms);
                            cls_Grid.SaveDevexpressLayout(GetNameLayout("Recibos de Nómina"), this.ImportGrid1View);
                        }

                        // This restore must come after the three saves. If the Recibos file was
                        // just created, the view still holds the payroll layout, and this call
                        // puts the Clientes layout back on the grid.
                        RestoreDevexpressLayout(GetNameLayout("Clientes"), ref this.ImportGrid1View);
                    }
                    catch (Exception)
                    {
                    }

                    LoadSettingsSatellite();

                    // The search starts its worker through callback2, whose events reach
                    // Callback_GralCallBack2. The Search handler also reads callback.ThreadToRun,
                    // so both objects must exist before the first click.
                    callback = new CLS_BackgroundCallBack();
                    callback.GralCallBack += Callback_GralCallBack;
                    callback2 = new CLS_BackgroundCallBack();
                    callback2.GralCallBack += Callback_GralCallBack2;
                    // The search shows this splash, and the ERROR and FINISHED paths of
                    // Callback_GralCallBack2 hide it again.
                    LoadingSplash = new CTRL_LoadingSplash(this);

                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    this.bEnableEvents = true;
                    this.SetProgramMessage("");

                }
            }
        }
        /// <summary>
        /// Saves the grid layout under the Clientes name when the form closes. It uses the overload
        /// that also takes a company code: "0" when SatelliteName is GUARDATA and "1" when it is
        /// AUDITANET. The guard, cursor and status text are restored in the finally block.
        /// </summary>
        private void xANC110312_FormClosing(System.Object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            if (this.bEnableEvents == true)
            {
                this.bEnableEvents = false;
                string strCompany = "";
                try
                {
                    if (CurrentSettings.SatelliteName == "GUARDATA")
                    {
                        strCompany = "0";
                    }
                    if (CurrentSettings.SatelliteName == "AUDITANET")
                    {
                        strCompany = "1";
                    }

                    CLS_xtraGridControl cls_Grid = new CLS_xtraGridControl();
                    // The current view layout is written under the Clientes name whichever
                    // origin's rows are on screen.
                    cls_Grid.SaveDevexpressLayout(GetNameLayout("Clientes"), strCompany, this.ImportGrid1View);




                    this.Cursor = Cursors.WaitCursor;

                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;

                    this.SetProgramMessage("");

                }
            }

        }
        #endregion
        #region BARRA SUPERIOR
        /// <summary>
        /// Checks the input and starts the background search. The date editors must parse in every
        /// mode. The list in textBoxListaEFC becomes the valores field and a distinct list used to
        /// detect repeats. Mode-specific checks then run, fresh result containers are created, and
        /// SearchDateRange2 is started. On success the handler returns with bEnableEvents still
        /// false, and Callback_GralCallBack2 re-enables it.
        /// </summary>
        private void SearchSimpleButton_Click(System.Object sender, EventArgs e)
        {
           

            if (this.bEnableEvents == true)
            {
                this.bEnableEvents = false;
                try
                {
                    // Clears the grid first so the previous result is not on screen while the new
                    // search runs.
                    ImportGrid2Control1.DataSource = null;


                    // A search starts only when no thread held by callback is alive.
                    if (callback.ThreadToRun == null || callback.ThreadToRun.IsAlive == false)
                    {
                        this.Cursor = Cursors.WaitCursor;
                        // DoEvents lets the wait cursor paint before the parsing and validation
                        // work.
                        Application.DoEvents();

                        // The Text of AnioSpinEdit is parsed as the start date and
                        // MonthComboBoxEdit as the end date. Both must parse even for UUID and RFC
                        // searches; a failure throws to the catch at the end of the handler, which
                        // shows the message.
                        if (DateTime.TryParse(AnioSpinEdit.Text, out LastDateInit) == false)
                        {
                            throw new Exception("La fecha inicial no tien un formato valido");
                        }

                        if (DateTime.TryParse(MonthComboBoxEdit.Text, out LastDateEnd) == false)
                        {
                            throw new Exception("La fecha final no tien un formato valido");
                        }

                        // The custom format yyyy-MM-dd always puts a four-digit year, then month
                        // and day with dashes, whatever the user's date display settings are. The
                        // worker sends these strings as @FINI and @FFINAL.
                        fechainicial = LastDateInit.ToString("yyyy-MM-dd");
                        fechafinal = LastDateEnd.ToString("yyyy-MM-dd");

                        // Empty entries are dropped by RemoveEmptyEntries, so blank lines between
                        // values do not produce empty SQL values.
                        ListaValores = textBoxListaEFC.Text.Split(stringSeparators, StringSplitOptions.RemoveEmptyEntries);

                        string[] noRepetidos = new string[ListaValores.Length];

                        List<string> intList = new List<string>();
                        int contvalores = 0;
                        if (ListaValores.Length >= 0)
                        {
                            foreach (var str in ListaValores)
                            {
                                // The counter separates the first value from the rest. Example:
                                // entries AAA and B'B give valores = ('AAA') ,('B''B'). Each value
                                // is trimmed and each single quote is doubled before it is wrapped
                                // in parentheses and quotes.
                                contvalores++;
                                if (contvalores == 1)
                                {
                                    valores = "(" + "'" + str.Trim().Replace("'", "''") + "'" + ")";
                                }
                                else
                                {

                                    valores = valores + " " + "," + "(" + "'" + str.Trim().Replace("'", "''") + "'" + ")";
                                }
                                // intList holds the trimmed distinct values. Example: entries A,
                                // "A " and B give three ListaValores but intList {A, B}, so the
                                // count check below asks about repeats.
                                if (intList.Contains(str.Trim()) == false)
                                {
                                    intList.Add(str.Trim());// if not there then add
                                }
                            }
                        }

                        // The mode comes from the combo text in upper case. UUID and RFC with a
                        // blank list return silently after restoring the cursor and guard. The
                        // date-range mode requires both editors to have a value and the start not
                        // to be after the end. RFC applies the same date check only when
                        // UsarRangoFechascheckBox is ticked. Any other text skips all checks.
                        switch (BusquedaPorcomboBoxEdit.Text.ToUpper())
                        {
                            case "UUID":
                                if (string.IsNullOrWhiteSpace(textBoxListaEFC.Text))
                                {
                                    this.bEnableEvents = true;
                                    this.Cursor = Cursors.Default;
                                    return;
                                }
                                // Repeats are detected only after trimming: ListaValores counts
                                // every entry, and intList counts distinct trimmed ones. Answering
                                // anything but Yes cancels the search.
                                if (ListaValores.Length > intList.Count)
                                {
                                    if (MessageBox.Show("Existen UUID´s repetidos, ¿Desea continuar?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) != System.Windows.Forms.DialogResult.Yes)
                                    {
                                        this.Cursor = Cursors.Default;
                                        this.bEnableEvents = true;
                                        return;
                                    }
                                }

                                this._RFCs2 = noRepetidos;
                                break;

                            case "POR RANGO DE FECHAS":
                                // rango de fecha esta vacio
                                if (AnioSpinEdit.EditValue == null || MonthComboBoxEdit.EditValue == null)
                                {
                                    throw new Exception("Debe establecer un rango de fecha");
                                }
                                // This comparison uses the editors' DateTime properties rather
                                // than the values parsed from their Text above.
                                if (AnioSpinEdit.DateTime > MonthComboBoxEdit.DateTime)
                                {
                                    throw new Exception("La fecha inicial no debe ser mayor que la fecha final.");
                                }

                                break;
                            case "RFC":
                                if (string.IsNullOrWhiteSpace(textBoxListaEFC.Text))
                                {
                                    this.bEnableEvents = true;
                                    this.Cursor = Cursors.Default;
                                    return;
                                }

                                if (UsarRangoFechascheckBox.Checked)
                                {
                                    if (AnioSpinEdit.EditValue == null || MonthComboBoxEdit.EditValue == null)
                                    {
                                        throw new Exception("Debe establecer un rango de fecha");
                                    }
                                    if (AnioSpinEdit.DateTime > MonthComboBoxEdit.DateTime)
                                    {
                                        throw new Exception("La fecha inicial no debe ser mayor que la fecha final.");
                                    }
                                }

                                // The same repeat check as the UUID branch, counted on trimmed RFC
                                // values.
                                if (ListaValores.Length > intList.Count)
                                {
                                    if (MessageBox.Show("Existen RFC´s repetidos, ¿Desea continuar?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) != System.Windows.Forms.DialogResult.Yes)
                                    {
                                        this.Cursor = Cursors.Default;
                                        this.bEnableEvents = true;
                                        return;
                                    }
                                }
                                break;
                        }

                        // New containers for every search. OrigenesConsultados_ below refers to
                        // this same new list object, so each search starts its origin bookkeeping
                        // empty.
                        m_gMaestraCancList = new List<CLS_gMaestraInfo>();
                        m_gMaestraVigeList = new List<CLS_gMaestraInfo>();
                        this.OrigenesConsultados = new List<OrigenStruct>();
                        this.dtNombresImpuestos = new DataTable();
                        this.dtFacturasImpuestos = new DataTable();

                        bEnableEvents = false;
                        // The splash stays up until Callback_GralCallBack2 handles ERROR or
                        // FINISHED, or until its outer catch runs.
                        LoadingSplash.Show("Espere un momento", "Cargando comprobantes...");
                        // Form state is copied into locals before the thread starts so the worker
                        // does not read those fields directly. SearchDateRange2 still reads
                        // valores directly, though.
                        string origenes = OrigenlabelControl.Text;
                        xANC110012.GeneralSettings CurrentSettings_ = this.CurrentSettings;
                        xANC110012.SatelliteType CurrentSatellite_ = this.CurrentSatellite;
                        List<OrigenStruct> OrigenesConsultados_ = this.OrigenesConsultados;
                        bool IsCancelledVisible = true;
                        List<CLS_AgrupacionesInfo> AgrupacionesList_ = this.AgrupacionesList;
                        // The checkbox is turned into 1 or 0 because the worker passes it as the
                        // @ChkRangoFecha parameter.
                        int ChkRangoFecha_ = UsarRangoFechascheckBox.Checked ? 1 : 0;
                        // The mode is captured in upper case for @BusquedaPor.
                        // Callback_GralCallBack2 reads the combo again itself when it arranges the
                        // rows.
                        string BusquedaPor_ = BusquedaPorcomboBoxEdit.Text.ToUpper();

                        this.SetProgramMessage("Cargando comprobantes...");
                        // The lambda runs SearchDateRange2 on a new thread given to callback2.
                        // From here on, the worker's FireEvent calls drive the UI through
                        // Callback_GralCallBack2, and that handler's finally resets the cursor on
                        // every step it receives.
                        this.callback2.RunMethod(new Thread(() => this.SearchDateRange2(origenes, AgrupacionesList_, OrigenesConsultados_, CurrentSettings_, fechainicial, fechafinal, CurrentSatellite_, IsCancelledVisible, ChkRangoFecha_, BusquedaPor_)));
                    }

                }
                catch (Exception ex)
                {
                    // Validation exceptions thrown above, such as the date format and range
                    // messages, end here. The guard and cursor are restored before the message is
                    // shown.
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
        }

        private void SearchDateRange(CLS_gMaestraBAL gMaestraBAL, string Fini, string Ffin, bool MostrarCancelados, string Origen)
        {
            try
            {
                this.callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
            }
            catch (Exception ex)
            {
                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = string.Format("SearchMonthlySummary: {0}", ex.Message) });
            }
        }



        /// <summary>
        /// Background part of the search. It picks the date column name from the satellite's
        /// general configuration. For each comma-separated origin in origenes that the list has as
        /// not yet consulted, it runs the satellite's stored procedure and merges the rows into one
        /// table. It then reports the table, or only its rows with CANCELADO '0', as FINISHED
        /// through callback2. Any exception becomes an ERROR step prefixed with SearchData.
        /// </summary>
        private void SearchDateRange2(string origenes,
            List<CLS_AgrupacionesInfo> AgrupacionesList,
            List<OrigenStruct> OrigenesConsultados,
            xANC110012.GeneralSettings CurrentSettings,
            string fechainicial, string fechafinal,
             xANC110012.SatelliteType CurrentSatellite,
             bool IsCancelledVisible, int ChkRangoFecha, string BusquedaPor)
        {
            try
            {
                bool Clientes = true;
                bool Proveedores = true;
                bool Recibos = true;

                if (Clientes == false)
                {
                    origenes = RemoveOrigen(origenes, "Clientes");
                }
                else
                {
                    AddOrigen("Clientes");
                }

                if (Proveedores == false)
                {
                    origenes = RemoveOrigen(origenes, "Proveedores");
                }
                else
                {
                    AddOrigen("Proveedores");
                }

                if (Recibos == false)
                {
                    origenes = RemoveOrigen(origenes, "Recibos de Nómina");
                }
                else
                {
                    AddOrigen("Recibos de Nómina");
                }


                DataTable temp = new DataTable();
                DataTable dtfuncion = new DataTable();


                // The column is the invoice date (FechaFacturacion) when the configured TipoFecha
                // is exactly "Fecha de Facturación", and the stamping date (FechaTimbrado) for any
                // other value. AUDITANET reads that setting from the SATProcessCore configuration
                // and GUARDATA from the Guardata one. The chosen name is sent as @CampoFecha.
                string FieldDate = string.Empty;

                if (CurrentSettings.SatelliteName.ToString() == "AUDITANET")
                {
                    SATProcessCore.BusinessLayer.CLS_GeneralConfig_BAL CLS_CFG = new SATProcessCore.BusinessLayer.CLS_GeneralConfig_BAL();

                    if (CLS_CFG.GetGeneralConfigInfo().TipoFecha == "Fecha de Facturación")
                    {
                        FieldDate = CurrentSettings.FieldsMaestra.FechaFacturacion;
                    }
                    else
                    {
                        FieldDate = CurrentSettings.FieldsMaestra.FechaTimbrado;
                    }
                }
                if (CurrentSettings.SatelliteName.ToString() == "GUARDATA")
                {
                    LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_GeneralConfigBAL generalConfigBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_GeneralConfigBAL();
                    LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_GeneralConfigInfo generalConfig = new LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_GeneralConfigInfo();
                    generalConfig = generalConfigBAL.GetGeneralConfig();
                    if (generalConfig.TipoFecha == "Fecha de Facturación")
                    {
                        FieldDate = CurrentSettings.FieldsMaestra.FechaFacturacion;
                    }
                    else
                    {
                        FieldDate = CurrentSettings.FieldsMaestra.FechaTimbrado;
                    }
                }

                CLS_MAESTRA Maestra = new CLS_MAESTRA();
                Maestra.ConnectionString = CONFIG.SystemConnectionString;
                Maestra.GetHeaderTableName(FieldDate);


                if (!string.IsNullOrEmpty(origenes))
                {
                    // A MESSAGE step only changes the status bar text in Callback_GralCallBack2,
                    // and the search keeps running.
                    callback2.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MESSAGE", StrValue = "Obtener información del rango seleccionado..." });

                    // origenes is the text of OrigenlabelControl. Each comma-separated piece has
                    // its single quotes removed before it is compared and sent. Example:
                    // 'Clientes','Proveedores' gives Clientes and Proveedores.
                    string[] OGN = origenes.Split(',');

                    for (int i = 0; i < OGN.Length; i++)
                    {
                        // An origin is queried only when the list holds an entry with that exact
                        // name whose Consultado is false. Before the query, UpdateOrigen is called
                        // with the same unquoted name.
                        if (OrigenesConsultados.Exists(x => x.Nombre == OGN[i].Replace("'", string.Empty) && x.Consultado == false))
                        {
                            this.UpdateOrigen(OGN[i].Replace("'", string.Empty));

                            var meta2 = new CLS_Reports_BAL();
                            var metareport = new CLS_ReportBAL();

                            // Procedure parameters: both dates as yyyy-MM-dd strings, the
                            // parenthesized value list read from the valores field, the origin
                            // name, the 1/0 range flag, the upper-case mode, the user's initials
                            // and the date column name.
                            Hashtable htable8 = new Hashtable();
                            htable8.Add("@FINI", fechainicial);
                            htable8.Add("@FFINAL", fechafinal);
                            htable8.Add("@Valores", valores);
                            htable8.Add("@Origen", OGN[i].Replace("'", string.Empty));
                            htable8.Add("@ChkRangoFecha", ChkRangoFecha);
                            htable8.Add("@BusquedaPor", BusquedaPor);
                            htable8.Add("@USR", gUsuario.Iniciales);
                            htable8.Add("@CampoFecha", FieldDate);



                            // The procedure is chosen from the CurrentSatellite enum name, matched
                            // case-sensitively against AuditaNET and Guardata. This is separate
                            // from the SatelliteName test used for the date column.
                            if (CurrentSatellite.ToString() == "AuditaNET")
                            {
                                // When the report entry is missing or has an Id of 0 or less, it
                                // is created before the stored procedure runs.
                                var busquedaavanzada = metareport.GetReport("BusquedaAvanzadaComprobantesImportadosSAT");
                                if (busquedaavanzada == null || busquedaavanzada.Id <= 0)
                                {
                                    meta2.GetOrCreateBusquedaAvanzada();
                                }


                                temp = LORVAVEX.EVRERA.DataAccess.SqlHelper.GetTableFromStoredProcedure("usp_RPT_BUSQUEDAAVANZADACOMPROBANTESIMPORTADOSSAT", htable8, CONFIG.SystemConnectionString);

                            }

                            if (CurrentSatellite.ToString() == "Guardata")
                            {
                                var busquedaavanzada = metareport.GetReport("BusquedaAvanzadaComprobantesImportados");
                                if (busquedaavanzada == null || busquedaavanzada.Id <= 0)
                                {
                                    meta2.GetOrCreateBusquedaAvanzadaGuardata();
                                }

                                temp = LORVAVEX.EVRERA.DataAccess.SqlHelper.GetTableFromStoredProcedure("usp_RPT_BUSQUEDAAVANZADACOMPROBANTESIMPORTADOS", htable8, CONFIG.SystemConnectionString);

                            }

                            // Merge appends each origin's rows. Because dtfuncion starts without
                            // columns, the first merge also gives it the result's schema.
                            dtfuncion.Merge(temp);
                        }
                    }
                }

                if (m_IsCancelledVisible == true)
                {
                    this.callback2.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED", Obj = dtfuncion });
                }

                if (m_IsCancelledVisible == false)
                {
                    // Clone copies only the columns, so dtvigentes has the same schema with no
                    // rows. Example: rows with CANCELADO 0, 1 and 0 give two rows here, copied one
                    // by one with ImportRow.
                    DataTable dtvigentes = dtfuncion.Clone();
                    dtvigentes.TableName = "dtSINCancelados";
                    DataRow[] filtrovigente = dtfuncion.Select("CANCELADO=" + "'" + "0" + "'");


                    foreach (DataRow row in filtrovigente)
                    {
                        dtvigentes.ImportRow(row);
                    }

                    this.callback2.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED", Obj = dtvigentes });
                }
            }
            catch (Exception ex)
            {
                // The message carries the SearchData prefix, and Callback_GralCallBack2 shows it
                // as "El proceso terminó con error".
                this.callback2.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = string.Format("SearchData: {0}", ex.Message) });
            }
        }

        private void Callback_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
        }

        /// <summary>
        /// Handles callback2 steps. ERROR hides the splash, shows the message and re-enables
        /// events. MESSAGE updates the status bar. FINISHED converts the amount columns, builds the
        /// displayed table for the current mode and binds it, with its finally re-enabling events
        /// and hiding the splash. Any exception reaches the outer catch, which shows it with a
        /// Callback_GralCallBack2 prefix. The cursor is reset for every step.
        /// </summary>
        private void Callback_GralCallBack2(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                switch (e.Response.StepCustom)
                {
                    case "ERROR":
                        this.SetProgramMessage(string.Empty);
                        LoadingSplash.Hide();
                        System.Windows.Forms.MessageBox.Show(string.Format("El proceso terminó con error: {0}", e.Response.MssgError), "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                        this.bEnableEvents = true;
                        break;
                    case "MESSAGE":
                        this.SetProgramMessage(e.Response.StrValue);
                        break;
                    case "FINISHED":


                        try
                        {
                            ImportGrid2Control1.DataSource = null;

                            DataTable dtsin = e.Response.Obj as DataTable;

                            if (dtsin.Rows.Count > 0)
                            {
                                foreach (DataRow row in dtsin.Rows)
                                {
                                    try
                                    {
                                        // Enabled is set true for a row whose ORIGEN is Recibos de
                                        // Nómina and whose trimmed TIPOCOMPROBANTE equals egreso
                                        // under an ordinal, case-sensitive comparison, and false
                                        // for any other row.
                                        if (row["ORIGEN"].ToString().Trim() == "Recibos de Nómina" && string.Equals(row["TIPOCOMPROBANTE"].ToString().Trim(), "egreso"))
                                        {
                                            TrabajadoresZalbenobarButtonItem.Enabled = true;
                                        }
                                        else
                                        {
                                            TrabajadoresZalbenobarButtonItem.Enabled = false;
                                        }

                                        string TOTAL, SUBTOTAL, IVA, DESCUENTO, MONTOPAGO, TIPOCAMBIO;

                                        TOTAL = string.IsNullOrEmpty(row["TOTAL"].ToString()) ? "0" : row["TOTAL"].ToString();
                                        SUBTOTAL = string.IsNullOrEmpty(row["SUBTOTAL"].ToString()) ? "0" : row["SUBTOTAL"].ToString();
                                        IVA = string.IsNullOrEmpty(row["IVA"].ToString()) ? "0" : row["IVA"].ToString();
                                        DESCUENTO = string.IsNullOrEmpty(row["DESCUENTO"].ToString()) ? "0" : row["DESCUENTO"].ToString();
                                        MONTOPAGO = string.IsNullOrEmpty(row["MONTOPAGO"].ToString()) ? "0" : row["MONTOPAGO"].ToString();
                                        TIPOCAMBIO = string.IsNullOrEmpty(row["TIPOCAMBIO"].ToString()) ? "0" : row["TIPOCAMBIO"].ToString();

                                        // Each amount is replaced in the row by ToCurrency2, given
                                        // the amount, the row's exchange rate, currency, origin
                                        // and receipt type. TIPOCAMBIO itself is not rewritten; it
                                        // only feeds these five conversions.
                                        row["TOTAL"] = ToCurrency2(Convert.ToDouble(TOTAL), Convert.ToDouble(TIPOCAMBIO), row["MONEDA"].ToString().Trim(), row["ORIGEN"].ToString().Trim(), row["TIPOCOMPROBANTE"].ToString().Trim());
                                        row["SUBTOTAL"] = ToCurrency2(Convert.ToDouble(SUBTOTAL), Convert.ToDouble(TIPOCAMBIO), row["MONEDA"].ToString().Trim(), row["ORIGEN"].ToString().Trim(), row["TIPOCOMPROBANTE"].ToString().Trim());
                                        row["IVA"] = ToCurrency2(Convert.ToDouble(IVA), Convert.ToDouble(TIPOCAMBIO), row["MONEDA"].ToString().Trim(), row["ORIGEN"].ToString().Trim(), row["TIPOCOMPROBANTE"].ToString().Trim());
                                        row["DESCUENTO"] = ToCurrency2(Convert.ToDouble(DESCUENTO), Convert.ToDouble(TIPOCAMBIO), row["MONEDA"].ToString().Trim(), row["ORIGEN"].ToString().Trim(), row["TIPOCOMPROBANTE"].ToString().Trim());
                                        row["MONTOPAGO"] = ToCurrency2(Convert.ToDouble(MONTOPAGO), Convert.ToDouble(TIPOCAMBIO), row["MONEDA"].ToString().Trim(), row["ORIGEN"].ToString().Trim(), row["TIPOCOMPROBANTE"].ToString().Trim());
                                    }
                                    catch (Exception)
                                    {
                                        throw;
                                    }
                                }
                            }

                            // dt is a schema-only clone, so rows can be added in the order of the
                            // user's list. cont always equals dt.Rows.Count, which makes
                            // dt.Rows[cont] the row just added. Example: list X, Y, Z with Y not
                            // found gives X imported (cont 1), a placeholder for Y at index 1
                            // (cont 2), then Z imported (cont 3).
                            DataTable dt = dtsin.Clone();
                            dt.TableName = "dtCompImportSAT";
                            int cont = 0;
                            switch (BusquedaPorcomboBoxEdit.Text.ToUpper())
                            {
                                case "UUID":

                                    foreach (var id in ListaValores)
                                    {
                                        // Only the first match is imported for each UUID, and a
                                        // UUID repeated in the list imports the same row again.
                                        // Quotes are doubled so that the Select filter expression
                                        // stays valid.
                                        DataRow[] filtro = dtsin.Select(string.Format("UUID='{0}'", id.Trim().Replace("'", "''")));

                                        if (filtro.Length != 0)
                                        {
                                            dt.ImportRow(filtro[0]);
                                            cont = cont + 1;
                                        }
                                        else
                                        {
                                            // Placeholder for a UUID with no match. It has zero
                                            // amounts, empty origin and type, and the entered
                                            // value exactly as typed in UUID, so it still shows as
                                            // a row in the grid.
                                            dt.Rows.Add();
                                            dt.Rows[cont]["CANCELADO"] = 0;
                                            dt.Rows[cont]["IDPDF"] = 0;
                                            dt.Rows[cont]["ORIGEN"] = "";
                                            dt.Rows[cont]["TIPOCOMPROBANTE"] = "";
                                            dt.Rows[cont]["TIPOCAMBIO"] = 0;
                                            dt.Rows[cont]["TOTAL"] = 0;
                                            dt.Rows[cont]["SUBTOTAL"] = 0;
                                            dt.Rows[cont]["IVA"] = 0;
                                            dt.Rows[cont]["DESCUENTO"] = 0;
                                            dt.Rows[cont]["RFCEMISOR"] = "";
                                            dt.Rows[cont]["RFCRECEPTOR"] = "";
                                            dt.Rows[cont]["UUID"] = id;
                                            dt.Rows[cont]["RAZONSOCIALEMISOR"] = "No se encontro el UUID";
                                            dt.Rows[cont]["RAZONSOCIALRECEPTOR"] = "No se encontro el UUID";
                                            cont = cont + 1;
                                        }


                                    }
                                    // addAndRemoveColumns returns the view, which is stored back
                                    // in ImportGrid1View before the table is bound and its groups
                                    // expanded.
                                    ImportGrid1View = addAndRemoveColumns(dt, ImportGrid1View);
                                    ImportGrid2Control1.DataSource = dt;
                                    ImportGrid1View.ExpandAllGroups();

                                    break;
                                case "POR RANGO DE FECHAS":

                                    // A date-range search shows the converted worker table itself,
                                    // in the order the procedures returned it.
                                    dt = dtsin;
                                    ImportGrid1View = addAndRemoveColumns(dt, ImportGrid1View);
                                    ImportGrid2Control1.DataSource = dt;
                                    ImportGrid1View.ExpandAllGroups();

                                    break;
                                case "RFC":

                                    foreach (var id in ListaValores)
                                    {
                                        // Every row where the RFC is the emitter or the receiver
                                        // is imported. A document that matches two listed RFCs
                                        // therefore appears once for each of them.
                                        DataRow[] filtro = dtsin.Select(string.Format("RFCEMISOR='{0}' or RFCRECEPTOR='{0}'", id.Trim().Replace("'", "''")));

                                        if (filtro.Length != 0)
                                        {
                                            foreach (var item in filtro)
                                            {
                                                dt.ImportRow(item);
                                                cont = cont + 1;
                                            }
                                        }
                                        else
                                        {
                                            // Placeholder for an RFC with no match. The entered
                                            // value goes into RFCEMISOR, RFCRECEPTOR and UUID, and
                                            // both business-name columns say the RFC was not
                                            // found.
                                            dt.Rows.Add();
                                            dt.Rows[cont]["CANCELADO"] = 0;
                                            dt.Rows[cont]["IDPDF"] = 0;
                                            dt.Rows[cont]["ORIGEN"] = "";
                                            dt.Rows[cont]["TIPOCOMPROBANTE"] = "";
                                            dt.Rows[cont]["TIPOCAMBIO"] = 0;
                                            dt.Rows[cont]["TOTAL"] = 0;
                                            dt.Rows[cont]["SUBTOTAL"] = 0;
                                            dt.Rows[cont]["IVA"] = 0;
                                            dt.Rows[cont]["DESCUENTO"] = 0;
                                            dt.Rows[cont]["RFCEMISOR"] = id;
                                            dt.Rows[cont]["RFCRECEPTOR"] = id;
                                            dt.Rows[cont]["UUID"] = id;
                                            dt.Rows[cont]["RAZONSOCIALEMISOR"] = "No se encontro el RFC";
                                            dt.Rows[cont]["RAZONSOCIALRECEPTOR"] = "No se encontro el RFC";
                                            cont = cont + 1;
                                        }
                                    }

                                    ImportGrid1View = addAndRemoveColumns(dt, ImportGrid1View);
                                    ImportGrid2Control1.DataSource = dt;
                                    ImportGrid1View.ExpandAllGroups();
                                    break;
                                default:
                                    // For any other mode text, the empty clone is bound, so the
                                    // grid shows the columns but no rows.
                                    ImportGrid1View = addAndRemoveColumns(dt, ImportGrid1View);
                                    ImportGrid2Control1.DataSource = dt;
                                    ImportGrid1View.ExpandAllGroups();
                                    break;
                            }

                        }
                        catch (Exception ex)
                        {
                            throw ex;
                        }
                        finally
                        {
                            // This finally runs before the rethrown exception reaches the outer
                            // catch, so events are re-enabled and the splash hidden even when
                            // binding fails.
                            this.bEnableEvents = true;
                            this.SetProgramMessage(string.Empty);
                            LoadingSplash.Hide();
                        }

                        break;

                }
            }
            catch (Exception ex)
            {
                this.SetProgramMessage(string.Empty);
                LoadingSplash.Hide();
                MessageBox.Show(string.Format("Callback_GralCallBack2: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                this.bEnableEvents = true;
            }
            finally
            {
                this.Cursor = System.Windows.Forms.Cursors.Default;
            }
        }

        #endregion

        #region AGRUPACION

        // The grid is bound to a DataTable: the ticked row at index is loaded as its record by its
        // ID; a row with none (the search's "not found" rows) gives null.
        private CLS_gMaestraInfo GetSelectedRecord(int index)
        {
            // TryParse leaves id at 0 when the ID cell is empty or not an integer, and that id is
            // then passed to GetEntityObjects.
            int.TryParse(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(index)).Row["ID"].ToString(), out int id);
            return CurrentSettings.m_gMaestraBAL.GetEntityObjects(id);
        }

        /// <summary>
        /// Runs inside the bEnableEvents guard. It does nothing unless the selector exists and has
        /// ticked rows. It loads one record for each ticked row in selection order, opens
        /// xANC140010 modally with that list and the current settings, and clears the ticks after
        /// the dialog closes. Exceptions are shown with their stack trace, and the finally restores
        /// the guard and cursor.
        /// </summary>
        private void AgrupacionBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (this.bEnableEvents == true)
            {
                // Inside this branch the flag is true, so negating it sets it to false for the
                // length of the handler.
                this.bEnableEvents = !this.bEnableEvents;
                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection != null)
                    {
                        if (TempGridCheckMarkSelection.SelectedCount > 0)
                        {
                            List<CLS_gMaestraInfo> gMaestraInfoList = new List<CLS_gMaestraInfo>();
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                // The grid is bound to a DataTable, so each ticked row's record
                                // is loaded by its ID; a row with none (the search's "not found"
                                // rows) is added as null.
                                gMaestraInfoList.Add(GetSelectedRecord(i));
                            }

                            if (gMaestraInfoList.Count > 0)
                            {
                                using (xANC140010 frm = new xANC140010())
                                {
                                    frm.gMaestraInfoList = gMaestraInfoList;
                                    frm.CurrentSettings = this.CurrentSettings;
                                    frm.ShowDialog();
                                }

                                // The ticks are cleared only after the dialog has closed, so the
                                // next grouping starts from an empty selection.
                                TempGridCheckMarkSelection.ClearSelection();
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
                    this.bEnableEvents = true;
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                }
            }
        }
        #endregion

    }
}
