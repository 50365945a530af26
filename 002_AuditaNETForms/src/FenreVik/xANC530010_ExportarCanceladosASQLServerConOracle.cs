/*
 * Exports cancelled invoices by matching SAT cancellation records against cancellation tables in
 * Oracle, one configuration at a time. Clicking Iniciar first collects the cancelled invoices for
 * the chosen date range from each configured company database and shows them in the grid. It then
 * sends each configuration's UUIDs to Oracle in batches and shows the merged Oracle results in the
 * grid. The FinalizoProceso flag stays false until a full run succeeds, and the two grid style
 * handlers use it to decide whether to highlight rows and fill in the export message.
 */
namespace AuditaNET.Forms.FenreVik
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Drawing;
    using System.Windows.Forms;
    using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
    using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
    using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
    using LORVAVEX.MINETRA.WinForms;
    using static LORVAVEX.EVRERA.GLOBAL;
    using Microsoft.VisualBasic;
    using System.Data.SqlClient;
    using System.Data.Odbc;
    using DevExpress.XtraBars;
    using DevExpress.XtraGrid.Views.Grid;
    using DevExpress.XtraPivotGrid;
    using DevExpress.XtraPrinting;
    using AuditaNET.Forms.SATProcess;

    /// <summary>
    /// Ventana ExportarXANC530010.
    /// </summary>
    public partial class xANC530010 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Accumulates the SAT-side cancelled invoices from every configuration; each row carries
        /// an IdConf value that the Oracle pass uses to regroup them.
        /// </summary>
        DataTable Dt_Facturas = null;
        /// <summary>
        /// Holds one configuration's SAT result before it is merged into Dt_Facturas.
        /// </summary>
        DataTable Dt_Facturas_TMP = null;
        DataTable dt_oracle = null;
        /// <summary>
        /// Accumulates the Oracle results of all configurations and becomes the grid's final data
        /// source.
        /// </summary>
        DataTable dt_oracle_Concentrado = null;
        /// <summary>
        /// Holds the subset of Dt_Facturas rows for the configuration being queried, passed to
        /// Oracle along with the query.
        /// </summary>
        DataTable dt_oracle_Aux = null;

        /// <summary>
        /// Must be assigned before Iniciar is clicked; the click handler loops over it twice, once
        /// to gather SAT cancellations and once to query Oracle.
        /// </summary>
        public List<CLS_Conf_Import_SPInfo> List_dbConf { get; set; }

        bool Inicioproceso = false;
        /// <summary>
        /// When 1, each configuration gets its own connection string through the license service
        /// instead of the shared CONFIG.CONN_STRING_BOOK.
        /// </summary>
        public int MultiEmpresa { get; set; }
        /// <summary>
        /// Set to true only after the Oracle pass completes; the grid style handlers colour nothing
        /// while it is false.
        /// </summary>
        bool FinalizoProceso = false;

        public xANC530010(): base()
        {
            InitializeComponent();
        }

        #region "Eventos"
        /// <summary>
        /// Evento que se desencadena cuando la ventana es cargada.
        /// </summary>
        private void xANC530010_Load(object sender, EventArgs e)
        {
            FormNameBarStaticItem.Caption = this.Name;
            // Lets the grid add columns from the bound DataTable that the designer does not
            // define.
            FacturasgridView.OptionsBehavior.AutoPopulateColumns = true;
            FacturasgridView.OptionsView.ColumnAutoWidth = false;
            FacturasgridView.BestFitColumns();

            if (MultiEmpresa == 1) {
                barButtonItemVerificar.Visibility = BarItemVisibility.Always;
            }

        }
        /// <summary>
        /// Runs the whole export: validates the dates, gathers the SAT cancellations, then looks
        /// them up in Oracle. It resets FinalizoProceso first, so highlighting from an earlier run
        /// stops.
        /// </summary>
        private void IniciarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e) {
            FinalizoProceso = false;
            // Checks the editors' text rather than their values; that text, masked as yyyy-MM-dd,
            // is what gets passed on as the date range.
            if (string.IsNullOrEmpty(FHAINIdateEdit.Text) || string.IsNullOrEmpty(FHAFINdateEdit.Text)) {
                MessageBox.Show("No se ha capturado la fecha inicial o fecha final", "Iniciar", MessageBoxButtons.OK);
                return;
            }
            else {
                CLS_gMaestraSAT_BAL maestraSATBAL = new CLS_gMaestraSAT_BAL();
                // Every working table is rebuilt from the same structure on each click, so results
                // from an earlier run are discarded.
                Dt_Facturas_TMP = maestraSATBAL.GetStructureFenreVik();//datatable final
                Dt_Facturas = maestraSATBAL.GetStructureFenreVik();//datatable final
                dt_oracle = maestraSATBAL.GetStructureFenreVik();
                dt_oracle_Concentrado = maestraSATBAL.GetStructureFenreVik();
                dt_oracle_Aux = maestraSATBAL.GetStructureFenreVik();
                string origen = string.Empty; 
                string eBookConnstring = string.Empty;              
                foreach (CLS_Conf_Import_SPInfo configInfo in List_dbConf)
                {
                    #region "obtener facturas canceladas"
                    if (MultiEmpresa == 1) {
                        CLS_LicenseServiceProxy licenseServiceProxy1 = new CLS_LicenseServiceProxy();
                        // Activates the license service before asking it for the project that
                        // holds this configuration's database credentials.
                        licenseServiceProxy1.LicenseServiceActive();
                        CLS_ProjectInfo currProject = new CLS_ProjectInfo();
                        currProject = licenseServiceProxy1.GetProject(configInfo.Id_Proyecto);
                        CLS_DatabaseConnectionInfo conectionInfo = new CLS_DatabaseConnectionInfo
                        {
                            Server = currProject.EbookServer,
                            Database = currProject.EbookDatabase,
                            UserName = currProject.EbookUser,
                            Password = currProject.EbookPassword
                        };
                        eBookConnstring = new CLS_DatabaseConnection().GetConnectionString(conectionInfo);
                    }
                    else{
                        eBookConnstring = CONFIG.CONN_STRING_BOOK;
                    }
                    CLS_CompaniaBAL companiaBAL = new CLS_CompaniaBAL
                    {
                        ConnectionString = eBookConnstring
                    };
                    CLS_CompaniaInfo RFCEmpresa = new CLS_CompaniaInfo();

                    RFCEmpresa = companiaBAL.GetCompaniaInfo();

                    // A configuration whose company info comes back null adds no rows, so the
                    // Oracle pass later finds nothing for its IdConf and skips it.
                    if (RFCEmpresa != null)
                    {
                        // Maps the configured origin to the label passed to the query. A value
                        // other than PROVEEDOR or CLIENTE leaves origen as it was on the previous
                        // iteration, or empty on the first.
                        if (configInfo.Origen == "PROVEEDOR")
                        {
                            origen = "Proveedores";
                        }
                        if (configInfo.Origen == "CLIENTE")
                        {
                            origen = "Clientes";
                        }
                        // The Verificar checkbox is hidden on this form, so the user cannot toggle
                        // the value passed here.
                        Dt_Facturas_TMP = maestraSATBAL.GetFacturasCanceladasFenreVik(FHAINIdateEdit.Text, FHAFINdateEdit.Text, VerificarcheckEdit.Checked, 
                                            origen, RFCEmpresa.Rfc, eBookConnstring, configInfo.Id);
                        Dt_Facturas.Merge(Dt_Facturas_TMP);
                    }
                }
                // The grid shows the SAT-side list before the Oracle lookup starts and is replaced
                // by the Oracle results once it finishes.
                FacturasgridControl.DataSource = Dt_Facturas;
                FacturasgridView.BestFitColumns();

                #endregion "Fin de obtener facturas canceladas"
                #region "Mandar a traer informacion de cancelados oracle"
                string ordenesCadena = string.Empty;
                string consulta = string.Empty;
                // With no cancelled invoices, Oracle is never queried and the user gets a message
                // instead.
                if (Dt_Facturas.Rows.Count>0) {
                    // Stops the Oracle pass from running again while one is in progress. If events
                    // are already disabled, the click ends after the SAT-side grid has loaded.
                    if (bEnableEvents) {
                        bEnableEvents = false;
                        this.Cursor = Cursors.WaitCursor;
                        try {
                            if (!splashScreenManager1.IsSplashFormVisible) {
                                splashScreenManager1.ShowWaitForm();
                            }
                            splashScreenManager1.SetWaitFormCaption("Por favor espere...");
                            splashScreenManager1.SetWaitFormDescription("Recuperando información de los comprobantes.");
                            // Pumps the message queue so the wait form can paint before the long
                            // loop blocks the UI thread.
                            Application.DoEvents();
                            foreach (CLS_Conf_Import_SPInfo configInfo in List_dbConf) {
                                #region "buscar informacion en orale en base a datatable"
                                ordenesCadena = string.Empty;
                                consulta = string.Empty;
                                dt_oracle_Aux = new DataTable();
                                dt_oracle_Aux = maestraSATBAL.GetStructureFenreVik();
                                // Picks this configuration's invoices by the IdConf tag set during
                                // the SAT pass.
                                DataRow[] result = Dt_Facturas.Select(string.Format("IdConf={0}", configInfo.Id));
                                if (result.Length > 0) {
                                    int y = 0;
                                    int x = 0;
                                    // Rounds the row count up to a multiple of 1000 so the loop
                                    // below makes one pass per batch of up to 1000 UUIDs. For
                                    // example, 2500 rows give c=500 and y=3000, so batches 0–999,
                                    // 1000–1999 and 2000–2499. 2000 rows give y=2000 and two full
                                    // batches.
                                    int z = result.Length;
                                    int c = z % 1000;
                                    if (c > 0) {
                                        int r = (z - c);
                                        y = r + 1000;
                                    }
                                    else {
                                        y = z;
                                    }

                                    for (int j = 999; j <= (y - 1); j += 1000) {
                                        ordenesCadena = "";
                                        for (int i = x; i <= j; i++) {
                                            // Stops early in the last, partial batch.
                                            if (i > (result.Length - 1)) {
                                              break;
                                            }
                                            // Each UUID sent to Oracle also has its SAT row copied
                                            // into dt_oracle_Aux, which is passed along with the
                                            // query.
                                            dt_oracle_Aux.ImportRow(result[i]);
                                            if (string.IsNullOrEmpty(ordenesCadena)) {
                                                // Doubling single quotes keeps a UUID containing a
                                                // quote from breaking the SQL string literal.
                                                ordenesCadena = "'" + result[i]["UUIDSAT"].ToString().Replace("'", "''") + "'";
                                            }
                                            else {
                                                ordenesCadena = ordenesCadena + ",'" + result[i]["UUIDSAT"].ToString().Replace("'", "''") + "'";
                                            }
                                        }
                                        x = x + 1000;

                                        if (string.IsNullOrEmpty(consulta)) {
                                            // Each batch becomes its own SELECT with an IN list,
                                            // and the batches are joined with UNION, which in SQL
                                            // also drops duplicate result rows. The table name
                                            // comes straight from the configuration.
                                            consulta = string.Format("select * from {0} WHERE FACT_UUID IN ({1}) {2}", 
                                                        configInfo.TablaCancelaciones, ordenesCadena, System.Environment.NewLine);
                                        }
                                        else {
                                            consulta = consulta + string.Format("UNION " + "select * from {0} WHERE FACT_UUID IN ({1}) {2}",
                                                        configInfo.TablaCancelaciones, ordenesCadena, System.Environment.NewLine);
                                        }
                                    }
                                    // Runs one combined query per configuration, using that
                                    // configuration's Oracle connection settings.
                                    dt_oracle = maestraSATBAL.GetCanceladosOracle(configInfo.Servidor, configInfo.Protocolo, configInfo.Puerto, configInfo.Service_Name,
                                                                            configInfo.DataBase, configInfo.USR, configInfo.Password, consulta, dt_oracle_Aux,
                                                                            splashScreenManager1,configInfo.TablaCancelaciones);
                                    dt_oracle_Concentrado.Merge(dt_oracle);
                                }
                            }

                            #endregion "fin de obtener facturas de oracle"

                            // Rebinds the grid to the Oracle results and only then raises
                            // FinalizoProceso, which triggers the highlighting in the style
                            // handlers.
                            FacturasgridControl.DataSource = dt_oracle_Concentrado;
                            FacturasgridView.BestFitColumns();
                            FinalizoProceso = true;
                            MessageBox.Show("Exportacion Finalizada", "Iniciar", MessageBoxButtons.OK);
                            // The finally block still runs after this return, closing the wait
                            // form and restoring events and the cursor.
                            return;
                        }
                        catch (Exception ex) {
                            // On failure the exception text and stack trace are shown, and
                            // FinalizoProceso stays false, so no rows are highlighted.
                            if (splashScreenManager1.IsSplashFormVisible) {
                                splashScreenManager1.CloseWaitForm();
                            }
                            bEnableEvents = true;
                            this.Cursor = Cursors.Default;
                            FinalizoProceso = false;
                            MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                        finally {
                            if (splashScreenManager1.IsSplashFormVisible) {
                                splashScreenManager1.CloseWaitForm();
                            }
                            bEnableEvents = true;
                            this.Cursor = Cursors.Default;
                        }
                        #endregion "Fin de mandar a traer informacion de cancelados oracle"
                    }
                }
                else {
                    MessageBox.Show("No se encontraron comprobantes cancelados", "Iniciar", MessageBoxButtons.OK);
                    return;
                }
            }            
        }
        /// <summary>
        /// Colours a whole data row light blue once the run has finished, when its Exportado
        /// message is empty or is the already-exported text.
        /// </summary>
        private void FacturasgridView_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e){
            string ProcesarFolio = "";
            try {
                var view = sender as DevExpress.XtraGrid.Views.Grid.GridView;
                if (view.IsDataRow(e.RowHandle)) {

                    // If reading the cell throws, for example on a null value, the empty catch
                    // leaves ProcesarFolio empty, so the row is treated like one with no message.
                    ProcesarFolio = (FacturasgridView.GetRowCellValue(e.RowHandle, FacturasgridView.Columns["Exportado"])).ToString();
                }

            }
            catch {
            }
            // Group rows are skipped; the view is grouped by company RFC and origin, so only
            // invoice rows are coloured.
            if (((GridView)sender).IsDataRow(e.RowHandle)) {
                if (string.IsNullOrEmpty(ProcesarFolio) || ProcesarFolio== "Ya ha sido Exportado Anteriormente.") {

                    ///////condicional para cambiar color de la fila si es que no existe el folio
                    if (FinalizoProceso == true){
                        e.Appearance.BackColor = Color.FromArgb(131, 224, 253);
                    }
                }
            }
        }
        /// <summary>
        /// For the Exportado column only, fills in an empty message and colours the cell once the
        /// run has finished.
        /// </summary>
        private void FacturasgridView_RowCellStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs e){
            string ProcesarFolio = "";
            GridView view = sender as GridView;
            if (e.Column.FieldName == "Exportado"){

                ProcesarFolio = (FacturasgridView.GetRowCellValue(e.RowHandle, view.Columns["Exportado"])).ToString();
                ///////condicional para cambiar color de la fila si es que no existe el folio
                if (string.IsNullOrEmpty(ProcesarFolio) && FinalizoProceso == true){
                    // Writes the text into the bound row itself. RowStyle then reads that text and
                    // highlights the whole row in the same colour.
                    FacturasgridView.SetRowCellValue(e.RowHandle, view.Columns["Exportado"], "Ya ha sido Exportado Anteriormente.");
                    e.Appearance.BackColor = Color.FromArgb(131, 224, 253);
                }
            }
        }


        /// <summary>
        /// Opens the xANC240010 form as a modal dialog, with TestMode and SearchCancelledInProcess
        /// both turned off.
        /// </summary>
        private void barButtonItemVerificar_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e) {
            Forms.SATProcess.xANC240010 cInwxANC240010 = new Forms.SATProcess.xANC240010();
            cInwxANC240010.TestMode = false;
            cInwxANC240010.SearchCancelledInProcess = false;
            cInwxANC240010.ShowDialog();
        }
    }
}
#endregion
