/*
 * Imports pending payment rows from an external SQL Server table into the ERP payment store,
 * reconciles them, and shows progress in a grid. An Import click, or the Load handler when
 * IsAutomatic is set, reads the connection and column-binding settings, builds a filter for
 * unprocessed rows, and starts RunImport on a background thread through CallBack. RunImport pulls
 * batches for origin "C" and then "P", passes each batch to LoadPagosERP and ImportData, and then
 * marks those rows in the external table. Each stage reports through CLS_BackgroundResponseInfo
 * messages. CallBack_GralCallBack turns their StepCustom value into splash, grid, message-box or
 * close actions, and toggles bEnableEvents to block re-entry.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;

using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using EOSAT = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP;
using BOSAT = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP;

using AuditaNET.Classes;
using AuditaNET.Forms.ERP;

using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using static LORVAVEX.EVRERA.GLOBAL;
using System.Linq;

namespace AuditaNET.Forms
{
    public partial class xANC700010 : eBookGeneralRibbonForm
    {
        //CLASSES
        private List<List<string>> listaDt = new List<List<string>>() { };
        /// <summary>
        /// Last batch read from the external table by RunImport; it is also the source of the ids
        /// that get marked afterwards.
        /// </summary>
        private DataTable td;
        /// <summary>
        /// Grid data source. CargarEstructuraTabla rebuilds it on every Import click and
        /// REFRESHSOURCE messages append to it.
        /// </summary>
        private DataTable tbpagos;
        /// <summary>
        /// Settings and company data are reloaded on each Import click. CompanyInfo.Rfc drives the
        /// emitter filter and the choice between "P" and "C".
        /// </summary>
        private CLS_ConfigERP_BAL ConfigBAL;
        private CLS_ConfigERPInfo ConfigInfo;
        private CLS_CompaniaBAL CompanyBAL;
        private CLS_CompaniaInfo CompanyInfo;
        /// <summary>
        /// Created in Load and shared with PagosERPBAL and LoadPagosERP, so every background step
        /// reports through this one handler.
        /// </summary>
        private CLS_BackgroundCallBack CallBack;
        private CTRL_LoadingSplash LoadingSplash;
        /// <summary>
        /// Must be set before the form loads. When true, Load starts the import itself, message
        /// boxes are suppressed, and ERROR or FINISHEDALL close the form.
        /// </summary>
        public bool IsAutomatic;
        /// <summary>
        /// Built from the server config on each Import click. RunImport's controller calls read
        /// this field directly.
        /// </summary>
        private string ExternalConnectionString;

        /// <summary>
        /// Rebuilt on each Import click. It holds dtLayoutPagos and dtEmpresas, which the import
        /// methods read after CreateRowSQL.
        /// </summary>
        private CLS_PagosERP LoadPagosERP;
        /// <summary>
        /// Created in Load with the shared CallBack. The multi-company path creates one instance
        /// per company and copies this CallBack into each.
        /// </summary>
        private BOSAT.CLS_PagosERP_BAL PagosERPBAL;
        public bool SaveLog;
        public bool SaveResult { get; set; }
        /// <summary>
        /// When true, the Reports group is hidden, RunImport adds no RFC clause, and ImportData may
        /// take the per-company path.
        /// </summary>
        public bool Multiempresa;

        //Constructor
        public xANC700010()
        {
            InitializeComponent();
        }

        //Events
        private void xANC700010_Load(object sender, EventArgs e)
        {
            try
            {
                FormNameBarStaticItem.Caption = this.Name;
                if (Multiempresa)
                {
                    ReporteRibbonPageGroup.Visible = false;
                }
                //Evento Back
                CallBack = new CLS_BackgroundCallBack();
                // The handler is subscribed before anything can fire an event, including the
                // automatic import started at the end of Load.
                CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(this.CallBack_GralCallBack);
                //Objeto para la pantalla de espera
                LoadingSplash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.Standard, DevExpress.Utils.HorzAlignment.Center);
                //CLASSES
                this.PagosERPBAL = new BOSAT.CLS_PagosERP_BAL();
                //EVENTS

                this.PagosERPBAL.CallBack = this.CallBack;
                // The automatic import runs from inside Load, so Multiempresa and
                // SavePaymentsNotIssued must also be set before the form is shown.
                if (IsAutomatic)
                {
                    SaveBarButtonItem.PerformClick();
                }
            }
            catch (Exception)
            {
                throw;
            }
        }

        private void SaveBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // BEGIN makes the handler set bEnableEvents to false and show the splash.
                // SHOWSPLASH then sets its caption.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BEGIN" });

                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", });

                CLS_ExternalTable_Info ExternalInfo = new CLS_ExternalTable_Info();

                CLS_ExternalTable_InfoServerConfig ServerInfo = new CLS_ExternalTable_InfoServerConfig();
                xANC690010 form = new xANC690010();
                List<CLS_ExternalTable_InfoBindingFieldsField> BindingInfoList = new List<CLS_ExternalTable_InfoBindingFieldsField>() { };
                // The binding list maps logical field names to the external table's column names.
                // Only the "Procesado" entry is used here.
                BindingInfoList = form.LoadFieldsConfig();
                //OBJETOS
                ConfigBAL = new CLS_ConfigERP_BAL();
                ConfigInfo = ConfigBAL.GetEntityObjectTopOne();

                this.CompanyBAL = new CLS_CompaniaBAL();
                this.CompanyInfo = this.CompanyBAL.GetCompaniaInfo();

                // A fresh loader for each click, so no layout tables from a previous run reach
                // this import.
                LoadPagosERP = new CLS_PagosERP
                {
                    EsMultiempresa = Multiempresa,
                    ConfigInfo = ConfigInfo,
                    CompanyInfo = this.CompanyInfo,
                    CallBack = CallBack
                };

                //Leer la estructura del DataTable
                CargarEstructuraTabla();

                ServerInfo = form.LoadConfig();
                // Each missing config gets its own message in interactive mode. Either one missing
                // then ends the run with a single FINISHED, which hides the splash and re-enables
                // events.
                if (ServerInfo == null)
                {
                    if (!IsAutomatic) { MessageBox.Show("No se encontró la configuración de conexión", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information); }
                }
                if (BindingInfoList == null)
                {
                    if (!IsAutomatic) { MessageBox.Show("No se encontró la configuración de las columnas", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information); }
                }
                if (ServerInfo == null || BindingInfoList == null)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
                    return;
                }
                ExternalConnectionString = SqlHelper.BuildSQLConnectionString(ServerInfo.Server, ServerInfo.UserName, ServerInfo.Password, ServerInfo.DataBaseName);
                // If no binding has FieldName "Procesado", BindingInfo is null and the next line
                // throws, and the catch rethrows it.
                var BindingInfo = BindingInfoList.Find(x => x.FieldName == "Procesado");

                // Rows whose processed column is NULL or 0 count as pending. For a bound column
                // named Sent this gives "ISNULL(Sent, 0) = 0".
                var Filter = string.Format("ISNULL({0}, 0) = 0", BindingInfo.BindingFieldName);
                // The background run is started only while bEnableEvents is true at this point.
                if (bEnableEvents)
                {
                    // The lambda captures the table name, the filter and the connection string as
                    // they are now. RunMethod receives the thread to run.
                    CallBack.RunMethod(new System.Threading.Thread(() => { RunImport(ServerInfo.TableName, Filter, ExternalConnectionString); }));
                }
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Runs off the UI thread and repeats BEGIN and SHOWSPLASH for its own run. It ends with
        /// FINISHED, or returns early after an error has already been reported through ERROR.
        /// </summary>
        private void RunImport(string tableName, string filter, string Conection)
        {
            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BEGIN" });

            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", });
            CLS_gMaestraSAT_BAL Controller = new CLS_gMaestraSAT_BAL();
            List<string> comprobante = new List<string>();
            // The origins are processed in this order, so all pending "C" rows are imported before
            // any "P" rows.
            comprobante.Add("C");
            comprobante.Add("P");
            // Adds up the count query's result for each batch, not the inserts confirmed by the
            // business layer.
            int TotalRowInserteds = 0;
            // Comma-separated list of the first-column values of the current batch. Rows with
            // values 5, 6 and 9 give "5,6,9".
            string Id = null;
            foreach (string origen in comprobante)
            {
                bool otracarga = true;
                // Each pass re-counts pending rows for this origin. The loop ends when that
                // count comes back 0, so every pass relies on UpdatePagosExterno taking the ids
                // just read out of the filter's result set.
                while (otracarga)
                {
                    if (!Multiempresa)
                    {
                        // The clause is appended on every pass and carries over into the next
                        // origin, so the filter repeats an identical AND condition, which leaves
                        // the matching rows unchanged. Apostrophes are doubled, so O'Brien becomes
                        // O''Brien, and a null RFC matches only rows whose RFCEmisor is empty.
                        filter = filter + string.Format(" And RFCEmisor = '{0}'", (this.CompanyInfo.Rfc ?? string.Empty).Replace("'", "''"));
                    }
                    int CFDIServerTotal = 0;
                    try
                    {
                        // Any database error here is reported through the callback and ends the
                        // import.
                        CFDIServerTotal = Controller.GetTotalCFDIExternalBD(tableName, filter + " and OrigenComprobante = '" + origen + "'", ExternalConnectionString);
                    }
                    catch (Exception ex)
                    {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = String.Format("Error en la base de datos: {0}", ex.Message) });
                        return;
                    }

                    if (CFDIServerTotal > 0)
                    {
                        // For origin "C" the query tail looks like "... And RFCEmisor = 'XYZ' and
                        // OrigenComprobante = 'C' order by Id asc".
                        td = Controller.GetImportPagosSQL(tableName, filter + " and OrigenComprobante = '" + origen + "' order by Id asc", ExternalConnectionString);
                        foreach (DataRow row in td.Rows)
                        {
                            if (String.IsNullOrEmpty(Id))
                            {
                                Id = string.Format("{0}", row[0]);
                            }
                            else
                            {
                                Id = Id + string.Format(",{0}", row[0]);
                            }
                        }
                        // ImportData then works from LoadPagosERP's dtLayoutPagos and dtEmpresas
                        // rather than from td.
                        LoadPagosERP.CreateRowSQL(td);
                        // On failure the batch is left unmarked and no FINISHED is sent. The ERROR
                        // already sent by ImportData hides the splash and re-enables events.
                        if (!ImportData(origen))
                        {
                            return;
                        }
                        // Id is cleared right after the update, so the next batch's list does not
                        // carry the previous ids.
                        Controller.UpdatePagosExterno(tableName, Id, ExternalConnectionString);
                        Id = null;
                        TotalRowInserteds += CFDIServerTotal;
                    }
                    else
                    {
                        otracarga = false;
                    }
                }
            }
            // FINISHED with an empty message raises no box in the handler. The total is shown by
            // the next line in interactive mode.
            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED", MssgGral = "" });
            if (!IsAutomatic) { MessageBox.Show(string.Format("Proceso finalizado {0}Importados: {1}", Environment.NewLine, TotalRowInserteds.ToString()), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information); }
        }

        /// <summary>
        /// Returns false only after reporting an ERROR, which stops RunImport before it marks the
        /// batch.
        /// </summary>
        private bool ImportData(string tipo = "")
        {
            try
            {
                if (LoadPagosERP.dtLayoutPagos != null)
                {
                    // The per-company path needs both a non-empty company table and Multiempresa.
                    // Otherwise, even in multi-company mode, the single-company import runs.
                    if (LoadPagosERP.dtEmpresas != null && LoadPagosERP.dtEmpresas.Rows.Count > 0 && this.Multiempresa)
                    {
                        ImportarDatosMultiempresa(tipo);
                    }
                    else
                    {
                        // Hands the origin to ImportarDatos through the tipo property.
                        this.tipo = tipo;
                        ImportarDatos();
                    }
                }
                else
                {
                    // A null layout still returns true, so RunImport goes on to mark that batch as
                    // processed.
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED", MssgGral = "Tabla sin registros favor de cargar primero los datos" });
                }
                return true;
            }
            catch (Exception ex)
            {
                // The error is reported through the callback rather than rethrown, and the import
                // loop checks the false return before marking the batch.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = String.Format("ImportData: {0}", ex.Message) });
                return false;
            }
        }
        private void ImportarDatos()
        {
            //Se hace un filtro para que solo se importen los que pertenezcan a este
            //Emisor
            try
            {
                // Only rows whose RFCEMISOR equals the company RFC are imported. Other emitters in
                // the batch are skipped.
                var row = LoadPagosERP.dtLayoutPagos.Select(string.Format("RFCEMISOR = '{0}'", this.CompanyInfo.Rfc));

                // With no matching rows nothing is imported and no message is raised. The count
                // check also keeps CopyToDataTable from being called on an empty set, which would
                // throw.
                if (row.Count() > 0)
                {
                    // Tipo is the origin passed to ImportData. With no origin, it is decided from
                    // the first row of the whole layout: "P" means the company's RFC matches that
                    // row's RFCEmisor (compared trimmed and case-insensitive), and "C" means it does not.
                    if (tipo == "P" || (string.IsNullOrEmpty(tipo) && this.CompanyInfo.Rfc.ToUpper().Trim() == LoadPagosERP.dtLayoutPagos.Rows[0]["RFCEmisor"].ToString().Trim().ToUpper()))
                    {
                        tipo = "P";
                    }
                    else
                    {
                        tipo = "C";
                    }

                    PagosERPBAL.ImportBulkERPOfSQL(row.CopyToDataTable(), tipo);
                    //ValoresConciliados
                    if (!IsAutomatic)
                    {
                        CLS_PagoConciliado_BAL PagosConciliados = new CLS_PagoConciliado_BAL() { CallBack = this.CallBack };
                        DataTable PagosCon = PagosConciliados.ConciliarPagos("", "", tipo, "", "0", false);

                        if (SavePaymentsNotIssued) { GenerateReportNoCRP(); }
                    }
                }
            }
            catch (Exception ex)
            {
                // ImportData adds its own prefix, so the reported text reads "ImportData:
                // ImportarDatos: <message>".
                throw new Exception(String.Format("ImportarDatos: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Opens the report form modally. The Proveedores button passes "P" and the Clientes button
        /// passes "C".
        /// </summary>
        private void generateReport(string tipo)
        {
            try
            {
                xERP130010 DocumentReportPrintSaveForm = new xERP130010();
                DocumentReportPrintSaveForm.isAuto = false;
                DocumentReportPrintSaveForm.Tipo = tipo;
                DocumentReportPrintSaveForm.ShowDialog();
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("generateReport: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void GenerateReportNoCRP()
        {
            try
            {
                // Called from inside the background import, so its FINISHED hides the splash,
                // re-enables events and shows "Generado correctamente" while RunImport is still
                // running.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BEGIN" });

                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = "Obteniendo pagos no emitidos" });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROGRAMMESSAGE", MssgGral = "Obteniendo Pagos No Emitidos" });
                //BLL
                CLS_PagosERP_BAL PagosERPBAL = new CLS_PagosERP_BAL();
                // Without a loader there is no layout to inspect, so the type defaults to "P".
                if (LoadPagosERP == null)
                {
                    tipo = "P";
                }
                else
                {
                    // This uses the first-row rule that ImportarDatos falls back on. It assumes dtLayoutPagos
                    // has at least one row whenever LoadPagosERP exists.
                    if (this.CompanyInfo.Rfc.ToUpper().Trim() == LoadPagosERP.dtLayoutPagos.Rows[0]["RFCEmisor"].ToString().Trim().ToUpper())
                    {
                        tipo = "P";
                    }
                    else
                    {
                        tipo = "C";
                    }
                }

                CLS_PagoConciliado_BAL PagosConciliados = new CLS_PagoConciliado_BAL();
                DataTable PagosCon = PagosConciliados.GetReportPagosERPNoEmitidos("", "", tipo);

                // Builds the loader with the same settings as the Import click, so
                // CreateTXTPagosERPNoEmitidos can run even when no import came first.
                if (LoadPagosERP == null) { LoadPagosERP = new CLS_PagosERP { EsMultiempresa = Multiempresa, ConfigInfo = ConfigInfo, CompanyInfo = this.CompanyInfo, CallBack = CallBack }; }
                LoadPagosERP.CreateTXTPagosERPNoEmitidos(PagosCon);
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED", MssgGral = string.Format("Generado correctamente") });
            }
            catch (Exception ex)
            {
                // In automatic mode the error is rethrown with the method-name prefix instead of
                // being reported here.
                if (!IsAutomatic) { CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = string.Format("GenerateReportNoCRP: {0}", ex.Message) }); }
                else { throw new Exception(string.Format("GenerateReportNoCRP: {0}", ex.Message)); }
            }
        }
        /// <summary>
        /// Switches the active project to each company's project, imports and reconciles that
        /// company's rows, and restores the starting project in finally, even when a company fails.
        /// </summary>
        private void ImportarDatosMultiempresa(string tipo)
        {
            // Saved so that finally can return to the project that was active before the loop
            // switched projects.
            string projectTemp = CONFIG.ProjectCode;
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BEGIN" });
                //Mensaje de inicio
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", });
                int totalInserts = 0;
                foreach (DataRow empresa in LoadPagosERP.dtEmpresas.Rows)
                {
                    // Companies with a null or empty RFC are skipped, along with their project
                    // switch.
                    if (empresa["RFC"] != System.DBNull.Value && !string.IsNullOrEmpty(empresa["RFC"].ToString()))
                    {
                        LoadPagosERP.VerifySelectProject(empresa["Proyecto"].ToString());
                        // A fresh business object for each company after the project switch,
                        // sharing the form's callback.
                        var PagosERPBAL = new CLS_PagosERP_BAL();
                        PagosERPBAL.CallBack = this.PagosERPBAL.CallBack;
                        #region Solo se importan por emisor
                        // For RFC XYZ and origin "P" this gives "RFCEMISOR = 'XYZ' AND
                        // OrigenComprobante = 'P'". Unlike ImportarDatos, rows are filtered by
                        // origin as well.
                        string filtro = string.Format("RFCEMISOR = '{0}' AND OrigenComprobante = '{1}'", empresa["RFC"], tipo);
                        var filterRows = LoadPagosERP.dtLayoutPagos.Select(filtro);

                        if (filterRows != null && filterRows.Length > 0)
                        {
                            int totalInsert = PagosERPBAL.ImportBulkERPOfSQL(filterRows.CopyToDataTable(), tipo);
                            totalInserts = totalInserts + totalInsert;

                            #region Proceso de concilación
                            //ValoresConciliados
                            CLS_PagoConciliado_BAL PagosConciliados = new CLS_PagoConciliado_BAL() { CallBack = this.CallBack };
                            try
                            {
                                // Reconciliation runs for each company with imported rows, in
                                // interactive and automatic mode alike.
                                DataTable PagosCon = PagosConciliados.ConciliarPagos("", "", tipo, "", "0", false);
                            }
                            catch (Exception)
                            {
                                throw;
                            }
                            #endregion
                        }
                        #endregion
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("ImportarDatosMultiempresa: {0}", ex.Message));
            }
            finally
            {
                // Runs after success or failure, so later work is not left on the last company's
                // project.
                LoadPagosERP.VerifySelectProject(projectTemp);
            }
        }
        #region Métodos
        private void CallBack_GralCallBack(object sender, LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponse e)
        {
            try
            {
                // StepCustom values not listed here are ignored. An exception inside a case is
                // shown in a message box, even in automatic mode.
                switch (e.Response.StepCustom)
                {
                    case "BEGIN":
                        bEnableEvents = false;
                        this.LoadingSplash.Show();
                        break;
                    case "SHOWSPLASH":
                        this.LoadingSplash.SetCaption(e.Response.MssgGral);
                        this.LoadingSplash.SetDescription(e.Response.MssgDet);
                        break;
                    case "REFRESHSOURCE":
                        // tbpagos exists only after an Import click. A REFRESHSOURCE before then
                        // throws, and the catch below reports it.
                        agregarFilas(e.Response.TableValue);
                        LayoutGridControl.DataSource = tbpagos;
                        LayoutGridControl.Refresh();
                        break;
                    case "ERROR":
                        bEnableEvents = true;
                        this.LoadingSplash.Hide();
                        // In automatic mode ERROR closes the form, while FINISHED leaves it open.
                        // Only FINISHEDALL closes it on success.
                        if (!IsAutomatic) { MessageBox.Show(String.Format("El proceso termino con errores: {0}", e.Response.MssgError), "Error", MessageBoxButtons.OK, MessageBoxIcon.Information); }
                        else { this.Close(); }
                        break;
                    case "FINISHED":
                        bEnableEvents = true;
                        this.LoadingSplash.Hide();
                        if (!IsAutomatic)
                        {
                            if (!String.IsNullOrEmpty(e.Response.MssgGral)) { MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information); }
                        }
                        break;
                    case "FINISHEDALL":
                        bEnableEvents = true;
                        this.LoadingSplash.Hide();
                        if (!IsAutomatic)
                        {
                            if (!String.IsNullOrEmpty(e.Response.MssgGral)) { MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information); }
                        }
                        else { this.Close(); }
                        break;
                    case "PROGRAMMESSAGE":
                        this.SetProgramMessage(e.Response.MssgGral);
                        break;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("CallBack_GralCallBack: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Copies each incoming row by column name. Every incoming column must exist in tbpagos or
        /// the indexer throws. Columns the incoming table lacks stay DBNull, and values are
        /// converted to the typed columns, so a value that cannot convert throws.
        /// </summary>
        private void agregarFilas(DataTable tableValue)
        {
            foreach (DataRow row in tableValue.Rows)
            {
                DataRow agregarRow = tbpagos.NewRow();

                foreach (DataColumn col in tableValue.Columns)
                {
                    var columName = col.ColumnName.ToString();
                    agregarRow[columName] = row[columName];
                }
                tbpagos.Rows.Add(agregarRow);
            }
        }

        /// <summary>
        /// Column names match the grid's FieldName values so the designer columns bind to them. The
        /// double, int and bool columns make grid sorting and summaries work on typed values.
        /// </summary>
        private void CargarEstructuraTabla()
        {
            tbpagos = new DataTable();

            tbpagos.Columns.Add("No", typeof(int));//0
            tbpagos.Columns.Add("Version");//1
            tbpagos.Columns.Add("RFCEmisor");//2
            tbpagos.Columns.Add("OrigenComprobante");//3
            tbpagos.Columns.Add("TipoComprobante");//4
            tbpagos.Columns.Add("NoDocumentoPago");//5
            tbpagos.Columns.Add("SeriePago");//6
            tbpagos.Columns.Add("FolioPago");//7
            tbpagos.Columns.Add("UUIDPago");//8
            tbpagos.Columns.Add("ClaveProveedor");//9
            tbpagos.Columns.Add("RFCProveedor");//10
            tbpagos.Columns.Add("RazonSocialProveedor");//11
            tbpagos.Columns.Add("FechaPago");//12
            tbpagos.Columns.Add("FormaPago");//13
            tbpagos.Columns.Add("Moneda");//14
            tbpagos.Columns.Add("TipoCambio", typeof(double));//15
            tbpagos.Columns.Add("MontoPago", typeof(double));//16
            tbpagos.Columns.Add("FechaRegistro");//17
            tbpagos.Columns.Add("SerieFactura");//18
            tbpagos.Columns.Add("FolioFactura");//19
            tbpagos.Columns.Add("UUIDFactura");//20
            tbpagos.Columns.Add("FechaFacturacion");//21
            tbpagos.Columns.Add("MonedaDR");//22
            tbpagos.Columns.Add("TipoCambioDR", typeof(double));//23
            tbpagos.Columns.Add("Parcialidad");//24
            tbpagos.Columns.Add("ImporteFactura", typeof(double));//25
            tbpagos.Columns.Add("ImportePagado", typeof(double));//26
            tbpagos.Columns.Add("SaldoFactura", typeof(double));//27
            tbpagos.Columns.Add("Departamento");//28
            tbpagos.Columns.Add("ReferenciaERP");//29
            tbpagos.Columns.Add("NombreArchivoOrigen");//30
            // The grid has no column bound to HasError or NUM_DOC. Its Errores column has no
            // matching table column here, so that column stays empty.
            tbpagos.Columns.Add("HasError", typeof(bool));//31
            tbpagos.Columns.Add("Observaciones");//32
            tbpagos.Columns.Add("NUM_DOC", typeof(int));
            tbpagos.Columns.Add("MetodoPago");
            tbpagos.Columns.Add("Comentarios");
        }

        #endregion

        private void barButtonItem1_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            generateReport("P");
        }

        private void ClientesBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            generateReport("C");
        }

        private void ConfigBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Ignored while a background run or another dialog holds bEnableEvents. Events stay
            // disabled while the settings dialog is open and are re-enabled in finally, even after
            // an error.
            if (bEnableEvents)
            {
                try
                {
                    {
                        bEnableEvents = false;
                        xERP110010 Form = new xERP110010();
                        Form.ShowDialog();
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(String.Format("SettingbarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }
    }
}
