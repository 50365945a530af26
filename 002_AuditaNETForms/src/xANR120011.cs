/*
 * Displays the outcome of a download of fiscal vouchers in two DevExpress controls: a grid of
 * voucher rows and a vertical grid of summary categories. One of three entry points fills the form
 * after it is constructed. ShowImportedResults takes a session id: it loads the voucher rows,
 * masks fields the user may not see, builds the summary, saves a result record and may send it by
 * email. ShowResults parses a star-separated statistics string and lists cancelled vouchers.
 * ShowImportedResultsFromBook rebuilds only the summary from a saved record. IdSession, AllowRetry
 * and CancelledCFDI are set by these methods and read when the form closes, to decide whether the
 * session's tables are disposed.
 */
namespace AuditaNET.Forms
{
    using DevExpress.Utils;
    using DevExpress.Utils.Menu;
    using DevExpress.XtraBars;
    using DevExpress.XtraBars.Alerter;
    using DevExpress.XtraBars.Ribbon;
    using DevExpress.XtraGrid;
    using DevExpress.XtraGrid.Columns;
    using DevExpress.XtraGrid.Views.Base;
    using DevExpress.XtraGrid.Views.Grid;
    using DevExpress.XtraVerticalGrid;
    using DevExpress.XtraVerticalGrid.Rows;
    using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
    using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
    using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
    using LORVAVEX.MINETRA.WinForms;
    using LORVAVEX.MINETRA.WinForms.Common.Classes;
    using LORVAVEX.EVRERA.BusinessLayer;
    using LORVAVEX.EVRERA.Classes;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Data;
    using System.Drawing;
    using System.Windows.Forms;

    /// <summary>
    /// Representa una forma para visualizar el resultado de bajar comprobantes fiscales desde SAT.
    /// </summary>
    /// <remarks>
    /// Representa una forma para visualizar el resultado de bajar comprobantes fiscales desde SAT.
    /// </remarks>
    public class xANR120011 : eBookGeneralRibbonForm
    {
        #region Attributes
        /// <summary>
        /// Id de la session del query que falló
        /// </summary>
        public int IdSession;

        /// <summary>
        /// Indica si la descarga de CFDIs fue cancelada.
        /// </summary>
        private bool CancelledCFDI;

        /// <summary>
        /// Permitir reintento de la importacin
        /// </summary>
        public bool AllowRetry;
        #endregion

        #region Components
        /// <summary>
        /// Container for the components the designer registers, such as Largeimage; Dispose
        /// releases it.
        /// </summary>
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Lower grid that shows one row per voucher; its DataSource is replaced by
        /// ShowImportedResults and ShowResults, and the search, export and preview buttons all act
        /// on it.
        /// </summary>
        private DevExpress.XtraGrid.GridControl ResultgridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView ResultgridView;
        private DevExpress.Utils.ImageCollection Largeimage;
        private DevExpress.XtraBars.BarButtonItem BuscarbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ExportarbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem VistaPreviabarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCEmisorgridColumn;
        /// <summary>
        /// The FieldName values of these column fields double as DataTable column names: the
        /// masking methods write into the rows through them, so renaming a FieldName in the
        /// designer also changes which data column gets masked.
        /// </summary>
        private DevExpress.XtraGrid.Columns.GridColumn RazonSocialEmisorgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCReceptorgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RazonSocialReceptorgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechadeEmisiongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechadeTimbradogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TotalgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoComprobantegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn EstadogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn DescargadogridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit1;
        private DevExpress.XtraGrid.Columns.GridColumn ImportadogridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit2;
        private DevExpress.XtraGrid.Columns.GridColumn ResultadogridColumn;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel pnlReporteResultados;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem6;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraEditors.Repository.RepositoryItemTextEdit repositoryItemTextEdit1;
        /// <summary>
        /// Upper vertical grid that shows the summary as category rows with caption and value
        /// pairs; each Show method appends its categories to it.
        /// </summary>
        private DevExpress.XtraVerticalGrid.VGridControl ResultVGridControl;
        /// <summary>
        /// Its FieldName, Origen, is the column whose text decides which masking rule applies to a
        /// row.
        /// </summary>
        private DevExpress.XtraGrid.Columns.GridColumn OrigengridColumn;
        #endregion

        #region Constructors
        /// <summary>
        /// Instancia un nuevo objeto xANR120011
        /// </summary>
        public xANR120011()
        {
            // Builds the controls and wires the ribbon, grid and form events; none of the data is
            // loaded here, so a Show method must be called afterwards.
            this.InitializeComponent();
        }
        #endregion

        #region Methods

        /// <summary>
        /// Anular datos de los comprobantes de nomina cuando el usuario no tenga habilidatados los permisos relacionados
        /// </summary>
        /// <param name="dtComprobantes">Datatable con los Comprobantes a visualizar</param>
        private void PermicibosNomina(DataTable dtComprobantes)
        {
            // Any failure, including one from the permission lookup, is rethrown as a new
            // exception whose message is prefixed with the method name; only the message text of
            // the original is kept.
            try
            {
                //Obtiene los permisos del usuario autenticado
                CLS_PermissionBAL pER = new CLS_PermissionBAL();
                // Permissions are read anew on every call, so a change in the user's rights shows
                // up the next time results are loaded.
                CLS_PERMISOS pa = pER.GetUserPermissionsOverAuditaNet();

                if (pa != null)
                {
                    // Index 2 is the same flag that Permisivos uses for payroll rows; when it is
                    // set nothing is masked. When pa is null the method goes on and masks every
                    // payroll row.
                    if (pa[2])
                    {
                        return;
                    }
                }


                // DataTable.Select with a filter expression returns the matching rows; the
                // comparison uses the literal text with its accent, so a value with different
                // spelling or spacing is not matched.
                DataRow[] drs = dtComprobantes.Select("Origen = 'Recibos de Nómina'");
                if (drs != null && drs.Length > 0)
                {
                    foreach (DataRow r in drs)
                    {
                        // Values are overwritten in the DataTable itself, not only on screen, so
                        // the masked text also reaches the Excel export and the print preview.
                        r[RazonSocialReceptorgridColumn.FieldName] = "**********"; //Razon Social
                        r[RFCReceptorgridColumn.FieldName] = "**********"; //RFC
                        // Setting Total to 0 also keeps the masked amounts out of the sum shown in
                        // the grid footer.
                        r[TotalgridColumn.FieldName] = 0; //Total
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(
                    string.Format("PermicibosNomina: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Anular datos de los comprobantes cuando el usuario no tenga habilidatados los permisos relacionados
        /// </summary>
        /// <param name="dtComprobantes">Datatable con los Comprobantes a visualizar</param>
        private void Permisivos(DataTable dtComprobantes)
        {
            // Same error wrapping as PermicibosNomina: the message is prefixed with the method
            // name and rethrown.
            try
            {
                //Obtiene los permisos del usuario autenticado
                CLS_PermissionBAL pER = new CLS_PermissionBAL();
                CLS_PERMISOS pa = pER.GetUserPermissionsOverAuditaNet();

                // All three start as false, so when no permission object is returned every row
                // whose origin matches one of the three cases is masked.
                bool ventas = false;
                bool compras = false;
                bool nomina = false;

                //Si existen permisos, se almacenan
                if (pa != null)
                {
                    // The indexer positions map to the row origins handled below: 0 gates client
                    // rows, 1 supplier rows and 2 payroll rows.
                    ventas = pa[0];
                    compras = pa[1];
                    nomina = pa[2];

                    // Only full access to all three kinds skips the loop; with any single flag
                    // missing, every row is still visited.
                    if (ventas && compras && nomina)
                    {
                        return;
                    }
                }

                foreach (DataRow r in dtComprobantes.Rows)
                {
                    // Trimming and uppercasing make the match ignore surrounding spaces and letter
                    // case; for example " Clientes " becomes CLIENTES. Origins that match none of
                    // the cases fall to default and are left intact.
                    switch (r[OrigengridColumn.FieldName].ToString().Trim().ToUpper())
                    {
                        case "CLIENTES":
                            if (!ventas)
                            {
                                // For client rows the receiver's RFC and name are hidden, while
                                // the issuer's columns stay visible.
                                r[RFCReceptorgridColumn.FieldName] = "**********"; //RFC
                                r[RazonSocialReceptorgridColumn.FieldName] = "**********"; //Razon Social
                                r[TotalgridColumn.FieldName] = 0; //Total
                            }
                            break;
                        case "PROVEEDORES":
                            if (!compras)
                            {
                                // Supplier rows hide the issuer's side instead, because for these
                                // rows the issuer is the other party.
                                r[RFCEmisorgridColumn.FieldName] = "**********"; //RFC
                                r[RazonSocialEmisorgridColumn.FieldName] = "**********"; //Razon Social
                                r[TotalgridColumn.FieldName] = 0; //Total
                            }
                            break;
                        case "RECIBOS DE NÓMINA":
                            if (!nomina)
                            {
                                // Payroll rows hide the receiver's side, the same columns as
                                // client rows.
                                r[RFCReceptorgridColumn.FieldName] = "**********"; //RFC
                                r[RazonSocialReceptorgridColumn.FieldName] = "**********"; //Razon Social
                                r[TotalgridColumn.FieldName] = 0; //Total
                            }
                            break;
                        default:
                            break;
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(
                    string.Format("Permisivos: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Muestra la lista de los comprobantes que no se han podido importar.
        /// </summary>
        /// <param name="SessionId">Id de la sesión de descarga</param>
        public void ShowImportedResults(int SessionId)
        {
            // Stored so that FormClosing can dispose of this session's tables, and so that the
            // result record below is looked up and saved under this session.
            this.IdSession = SessionId;

            // The same data-access object serves both queries below: the voucher rows and the
            // one-row process report.
            CLS_RegistroComprobantesDescargados_DAL dt = new CLS_RegistroComprobantesDescargados_DAL();

            //Obtenemos los resultados
            DataTable dtComprobantes = dt.GetImportedResults(SessionId);

            // Masking must happen before the table is bound; otherwise the unmasked values would
            // be shown and would also feed the footer totals.
            Permisivos(dtComprobantes);

            this.ResultgridControl.DataSource = dtComprobantes;

            // Column widths are fitted after binding because they are measured from the data that
            // is now loaded.
            this.ResultgridView.BestFitColumns();

            DataTable dtReport = new DataTable();
            // The empty table created on the previous line is replaced by the query result; only
            // its first row is read below.
            dtReport = dt.GetReportResults(SessionId);

            // With no report row, only the voucher grid is filled: no summary, no saved record and
            // no email.
            if (dtReport != null && dtReport.Rows.Count > 0)
            {
                //Tiempo de la búsqueda (Parámetro de consulta)
                DateTime inip = Convert.ToDateTime(dtReport.Rows[0]["FhaIniP"]);
                // processtime is how long the process ran, while Dias below is the span of the
                // dates that were searched; the rate estimates use Dias, not processtime.
                DateTime finp = Convert.ToDateTime(dtReport.Rows[0]["FhaFinP"]);
                TimeSpan processtime = finp.Subtract(inip);

                //Rango de Días de la búsqueda
                DateTime ini = Convert.ToDateTime(dtReport.Rows[0]["FhaIni"]);
                DateTime fin = Convert.ToDateTime(dtReport.Rows[0]["FhaFin"]);
                // For example, a search range from a Monday at midnight to the next Monday at
                // midnight gives Dias of 7 days, 168 hours and 10080 minutes.
                TimeSpan Dias = fin.Subtract(ini);

                decimal amountFind = Convert.ToDecimal(dtReport.Rows[0]["AmountFind"]);
                decimal Divisor;
                decimal Horas;
                decimal Minutos;

                // The "0" format rounds to a whole number before converting back, so the
                // divisors are integers. For example, 9.6 days gives 10, and 230.4 hours gives
                // 230.
                Divisor = Convert.ToDecimal(Dias.TotalDays.ToString("0"));
                Horas = Convert.ToDecimal(Dias.TotalHours.ToString("0"));
                Minutos = Convert.ToDecimal(Dias.TotalMinutes.ToString("0"));

                // A CategoryRow acts as a heading; its ChildRows are the caption and value rows
                // built by CreateRowToVGrid.
                CategoryRow gRow = new CategoryRow("Datos de Proceso");

                gRow.ChildRows.Add(CreateRowToVGrid("Fecha inicial", Convert.ToDateTime(dtReport.Rows[0]["FhaIni"]).ToString("yyyy-MM-dd")));
                gRow.ChildRows.Add(CreateRowToVGrid("Fecha final", Convert.ToDateTime(dtReport.Rows[0]["FhaFin"]).ToString("yyyy-MM-dd")));
                gRow.ChildRows.Add(CreateRowToVGrid("Comienza en", Convert.ToDateTime(dtReport.Rows[0]["FhaIniP"]).ToString("yyyy-MM-dd H:mm:ss")));
                gRow.ChildRows.Add(CreateRowToVGrid("Termina en", Convert.ToDateTime(dtReport.Rows[0]["FhaFinP"]).ToString("yyyy-MM-dd H:mm:ss")));
                // Hours include whole days so that the duration never wraps at 24: 1 day, 3 hours,
                // 5 minutes and 7 seconds gives 27:05:07, while 2 hours and 4 seconds gives
                // 02:00:04, since "0#" pads to two digits.
                gRow.ChildRows.Add(CreateRowToVGrid("Duración",
                    string.Format("{0}:{1}:{2}",
                    processtime.Days > 0 ? (((processtime.Days * 24) + (processtime.Hours > 0 ? processtime.Hours : 0))).ToString("0#") : processtime.Hours.ToString("0#"),
                    processtime.Minutes.ToString("0#"),
                    processtime.Seconds.ToString("0#"))));

                // Rows are appended without clearing the grid first, so each call adds another
                // full set of categories.
                this.ResultVGridControl.Rows.Add(gRow);

                gRow = new CategoryRow("Resultados");

                gRow.ChildRows.Add(CreateRowToVGrid("Encontrados", dtReport.Rows[0]["AmountFind"].ToString()));
                gRow.ChildRows.Add(CreateRowToVGrid("Canc. Emitidos", dtReport.Rows[0]["CanceledIssued"].ToString()));
                gRow.ChildRows.Add(CreateRowToVGrid("Canc. Recibidos", dtReport.Rows[0]["CanceledReceived"].ToString()));
                gRow.ChildRows.Add(CreateRowToVGrid("Descargados", dtReport.Rows[0]["RealDownloads"].ToString()));
                gRow.ChildRows.Add(CreateRowToVGrid("Importados", dtReport.Rows[0]["AmountImport"].ToString()));

                this.ResultVGridControl.Rows.Add(gRow);

                // The three estimates share the caption "Aprox. " and differ only in their text.
                // When nothing was found, fixed zero texts are used and CalculaCxT is not called.
                gRow = new CategoryRow("Estadísticos estimados");
                gRow.ChildRows.Add(CreateRowToVGrid("Aprox. ", amountFind > 0 ? CalculaCxT(amountFind, Divisor, "D") : "0 Comprobantes cada 1 día"));
                gRow.ChildRows.Add(CreateRowToVGrid("Aprox. ", amountFind > 0 ? CalculaCxT(amountFind, Horas, "H") : "0 Comprobantes cada 1 hora"));
                gRow.ChildRows.Add(CreateRowToVGrid("Aprox. ", amountFind > 0 ? CalculaCxT(amountFind, Minutos, "M") : "0 Comprobantes cada 1 minuto"));
                this.ResultVGridControl.Rows.Add(gRow);

                // The retry check and the message category exist only when the report carries
                // comments; with empty comments AllowRetry keeps its previous value.
                if (!string.IsNullOrEmpty(dtReport.Rows[0]["Comments"].ToString()))
                {
                    // Equals(true) is true only when the cell holds a boxed bool true; DBNull or
                    // an integer 1 both count as false here.
                    int flagIssued = dtReport.Rows[0]["SaveInvoice"].Equals(true) ? 1 : 0;
                    bool flagReceived = dtReport.Rows[0]["SaveReceived"].Equals(true) ? true : false;
                    int retryIssued = Convert.ToInt32(dtReport.Rows[0]["RetryImport"]);
                    int retryReceived = Convert.ToInt32(dtReport.Rows[0]["RetryImportReceived"]);

                    // Retry is allowed when a side was meant to be saved and still has a positive
                    // retry count, for example SaveInvoice true with RetryImport 2; either side
                    // alone is enough.
                    if (flagIssued == 1 && retryIssued > 0)
                    {
                        this.AllowRetry = true;
                    }

                    if (flagReceived && retryReceived > 0)
                    {
                        this.AllowRetry = true;
                    }

                    // The same AllowRetry value that adds this hint also stops FormClosing from
                    // disposing the session's tables, so that a retry still finds them.
                    string retryMessage = this.AllowRetry ? " (Puede reintentar la importación desde la Bitácora de Descargas)" : string.Empty;

                    gRow = new CategoryRow("Mensaje Adicional");
                    gRow.ChildRows.Add(CreateRowToVGrid("Mensaje", string.Format("{0}{1}", dtReport.Rows[0]["Comments"].ToString(), retryMessage)));
                    this.ResultVGridControl.Rows.Add(gRow);
                }

                // Saving the record and sending the email share one try block; any exception in
                // either is discarded, so the summary already built stays on screen even if the
                // save or the email fails.
                try
                {
                    //Almacenar en Entidad SAT_PROCESO_RESULTADOS, para consultas futuras.
                    CLS_ResultSATProcess_BAL oSATPROCESOBAL = new CLS_ResultSATProcess_BAL();
                    // An existing record for the session is updated in place; only when none is
                    // found is a new one created.
                    CLS_ResultSATProcess_Info oSATPROCESOINFO = oSATPROCESOBAL.GetEntityObjectBySessionId(this.IdSession);

                    if (oSATPROCESOINFO == null)
                        oSATPROCESOINFO = new CLS_ResultSATProcess_Info();

                    oSATPROCESOINFO.ProcessUser = dtReport.Rows[0]["ProcessUser"].ToString();
                    oSATPROCESOINFO.InitialDate = Convert.ToDateTime(dtReport.Rows[0]["FhaIni"]);
                    oSATPROCESOINFO.FinalDate = Convert.ToDateTime(dtReport.Rows[0]["FhaFin"]);
                    // The int step in between does not change the result: the flag is true only
                    // for a boxed bool true, as above.
                    oSATPROCESOINFO.SaveInvoice = (dtReport.Rows[0]["SaveInvoice"].Equals(true) ? 1 : 0) != 0 ? true : false;
                    oSATPROCESOINFO.SaveReceived = (dtReport.Rows[0]["SaveReceived"].Equals(true) ? 1 : 0) != 0 ? true : false;
                    oSATPROCESOINFO.Complement = dtReport.Rows[0]["Complement"].ToString();
                    oSATPROCESOINFO.StartOn = Convert.ToDateTime(dtReport.Rows[0]["FhaIniP"]);
                    oSATPROCESOINFO.EndOn = Convert.ToDateTime(dtReport.Rows[0]["FhaFinP"]);
                    oSATPROCESOINFO.SearchFinished = (dtReport.Rows[0]["SearchFinished"].Equals(true) ? 1 : 0) != 0 ? true : false;
                    oSATPROCESOINFO.DownloadFinished = (dtReport.Rows[0]["DownloadFinished"].Equals(true) ? 1 : 0) != 0 ? true : false;
                    oSATPROCESOINFO.ImportFinished = (dtReport.Rows[0]["ImportFinished"].Equals(true) ? 1 : 0) != 0 ? true : false;
                    oSATPROCESOINFO.AmountFind = Convert.ToInt32(dtReport.Rows[0]["AmountFind"]);
                    oSATPROCESOINFO.AmountDownload = Convert.ToInt32(dtReport.Rows[0]["RealDownloads"]);
                    oSATPROCESOINFO.AmountImport = Convert.ToInt32(dtReport.Rows[0]["AmountImport"]);
                    oSATPROCESOINFO.Overwrite = (dtReport.Rows[0]["Overwrite"].Equals(true) ? 1 : 0) != 0 ? true : false;
                    oSATPROCESOINFO.ImportClients = (dtReport.Rows[0]["ImportClients"].Equals(true) ? 1 : 0) != 0 ? true : false;
                    oSATPROCESOINFO.ImportSuppliers = (dtReport.Rows[0]["ImportSuppliers"].Equals(true) ? 1 : 0) != 0 ? true : false;
                    oSATPROCESOINFO.ImportProducts = (dtReport.Rows[0]["ImportProducts"].Equals(true) ? 1 : 0) != 0 ? true : false;
                    oSATPROCESOINFO.ImportEmployes = (dtReport.Rows[0]["ImportEmployes"].Equals(true) ? 1 : 0) != 0 ? true : false;
                    oSATPROCESOINFO.ImportSuplierProduct = (dtReport.Rows[0]["ImportSuplierProduct"].Equals(true) ? 1 : 0) != 0 ? true : false;
                    oSATPROCESOINFO.ImportEmployesProduct = (dtReport.Rows[0]["ImportEmployesProduct"].Equals(true) ? 1 : 0) != 0 ? true : false;
                    // The cookie is always stored as empty text, whatever the record held before.
                    oSATPROCESOINFO.Cookie = "";
                    oSATPROCESOINFO.Comments = dtReport.Rows[0]["Comments"].ToString();
                    oSATPROCESOINFO.ImportFinished2 = (dtReport.Rows[0]["ImportFinished2"].Equals(true) ? 1 : 0) != 0 ? true : false;
                    oSATPROCESOINFO.CancIssued = Convert.ToInt32(dtReport.Rows[0]["CanceledIssued"]);
                    oSATPROCESOINFO.CancReceived = Convert.ToInt32(dtReport.Rows[0]["CanceledReceived"]);
                    // Same duration formula as the "Duración" row, so the stored text matches what
                    // is on screen.
                    oSATPROCESOINFO.Duracion = string.Format("{0}:{1}:{2}",
                        processtime.Days > 0 ? (((processtime.Days * 24) + (processtime.Hours > 0 ? processtime.Hours : 0))).ToString("0#") : processtime.Hours.ToString("0#"),
                        processtime.Minutes.ToString("0#"), processtime.Seconds.ToString("0#"));
                    // Recomputed with the same inputs as the estimate rows, so the stored texts
                    // match the displayed ones.
                    oSATPROCESOINFO.AproxD = amountFind > 0 ? CalculaCxT(amountFind, Divisor, "D") : "0 Comprobantes cada 1 día";
                    oSATPROCESOINFO.AproxH = amountFind > 0 ? CalculaCxT(amountFind, Horas, "H") : "0 Comprobantes cada 1 hora";
                    oSATPROCESOINFO.AproxM = amountFind > 0 ? CalculaCxT(amountFind, Minutos, "M") : "0 Comprobantes cada 1 minuto";
                    oSATPROCESOINFO.KeepFiles = (dtReport.Rows[0]["KeepFiles"].Equals(true) ? 1 : 0) != 0 ? true : false;
                    oSATPROCESOINFO.RetryImport = Convert.ToInt32(dtReport.Rows[0]["RetryImport"]);
                    oSATPROCESOINFO.RetryImportReceived = Convert.ToInt32(dtReport.Rows[0]["RetryImportReceived"]);
                    oSATPROCESOINFO.SessionId = this.IdSession;

                    // The folio returned by Save is used in the email subject and in the @FOLIO
                    // placeholder.
                    int Folio = oSATPROCESOBAL.Save(oSATPROCESOINFO);

                    //Send email
                    CLS_ClientConfiguration clientConfiguration1 = new CLS_ClientConfiguration();
                    CLS_EstuderConfigurationInfo estuderConfigInfo1 = new CLS_EstuderConfigurationInfo();
                    estuderConfigInfo1 = clientConfiguration1.GetConfig();
                    // The email is sent only when an SMTP login is set and it differs from one
                    // fixed login value.
                    if (estuderConfigInfo1.SmtpLogin != "soporte@correo.example" && !string.IsNullOrEmpty(estuderConfigInfo1.SmtpLogin))
                    {
                        CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();
                        CLS_CompaniaInfo Compania = new CLS_CompaniaInfo();
                        Compania = CompaniaBAL.GetCompaniaInfo();

                        CLS_EmailTemplate EmailNOMINAPorAlta = new CLS_EmailTemplate();
                        CLS_EmailTemplateInfo EmailInfo = new CLS_EmailTemplateInfo();
                        // For example, with folio 57 the subject becomes "Informe de descarga de
                        // AuditaNET [ Folio: 57 ]".
                        EmailInfo.Subject = string.Format("Informe de descarga de AuditaNET [ Folio: {0} ]", Folio.ToString());

                        string myStringHtml = string.Empty;

                        // The HTML template comes from the business layer; each @ token is then
                        // replaced with plain Replace, so a token absent from the template is
                        // simply skipped.
                        myStringHtml = oSATPROCESOBAL.GetEmailBodyResult01();
                        CLS_ClientConfiguration clientConfiguration = new CLS_ClientConfiguration();
                        // A second configuration read; the SMTP server, port, credentials and SSL
                        // flag for sending come from this one, while the recipients come from the
                        // first.
                        CLS_EstuderConfigurationInfo estuderConfigInfo = clientConfiguration.GetConfig();
                        myStringHtml = myStringHtml.Replace("@EMPRESA", Compania.RazonSocial.ToString());
                        myStringHtml = myStringHtml.Replace("@RFC", Compania.Rfc.ToString());
                        myStringHtml = myStringHtml.Replace("@USER", oSATPROCESOINFO.ProcessUser.ToString());
                        myStringHtml = myStringHtml.Replace("@FHAINI", oSATPROCESOINFO.InitialDate.ToString("yyyy-MM-dd"));
                        myStringHtml = myStringHtml.Replace("@FHAFIN", oSATPROCESOINFO.FinalDate.ToString("yyyy-MM-dd"));
                        // Process start and end use the default DateTime text, unlike the
                        // date-only format used for the search range.
                        myStringHtml = myStringHtml.Replace("@INIPROCESS", oSATPROCESOINFO.StartOn.ToString());
                        myStringHtml = myStringHtml.Replace("@FINPROCESS", oSATPROCESOINFO.EndOn.ToString());
                        myStringHtml = myStringHtml.Replace("@DURACION", oSATPROCESOINFO.Duracion.ToString());
                        myStringHtml = myStringHtml.Replace("@FINDED", oSATPROCESOINFO.AmountFind.ToString());
                        myStringHtml = myStringHtml.Replace("@CANC_ISSUED", oSATPROCESOINFO.CancIssued.ToString());
                        myStringHtml = myStringHtml.Replace("@CANC_RECEIVED", oSATPROCESOINFO.CancReceived.ToString());
                        myStringHtml = myStringHtml.Replace("@DOWNLOADED", oSATPROCESOINFO.AmountDownload.ToString());
                        myStringHtml = myStringHtml.Replace("@IMPORTED", oSATPROCESOINFO.AmountImport.ToString());
                        myStringHtml = myStringHtml.Replace("@DAY", oSATPROCESOINFO.AproxD.ToString());
                        myStringHtml = myStringHtml.Replace("@HOUR", oSATPROCESOINFO.AproxH.ToString());
                        myStringHtml = myStringHtml.Replace("@MINUTE", oSATPROCESOINFO.AproxM.ToString());
                        myStringHtml = myStringHtml.Replace("@COMMENTS", oSATPROCESOINFO.Comments);
                        myStringHtml = myStringHtml.Replace("@FOLIO", Folio.ToString());

                        EmailInfo.Body = myStringHtml;

                        List<string> lstRecipient = new List<string>();

                        if (!string.IsNullOrEmpty(estuderConfigInfo1.AdministratorEmail.ToString()))
                        {
                            // Several administrator addresses can be given separated by
                            // semicolons; each piece is added as it is, without trimming.
                            string[] sMailLogin = estuderConfigInfo1.AdministratorEmail.ToString().Split(';');
                            foreach (string f in sMailLogin)
                            {
                                lstRecipient.Add(f);
                            }
                        }
                        else
                        {
                            // Without an administrator address the report goes to the SMTP login
                            // itself.
                            lstRecipient.Add(estuderConfigInfo1.SmtpLogin.ToString());
                        }

                        // The SMTP login is passed both as the user name and as the sender
                        // address, and the subject text is passed in two positions.
                        CLS_Email.SendEmailMessage(estuderConfigInfo.SmtpServer, estuderConfigInfo.SmtpPort,
                            estuderConfigInfo.SmtpLogin, estuderConfigInfo.SmtpPass, estuderConfigInfo.SmtpLogin,
                            EmailInfo.Subject, lstRecipient,
                            EmailInfo.Subject, EmailInfo.Body, false, true, null, estuderConfigInfo.SmtpSSL);
                    }


                }
                catch (Exception)
                { }

            }
        }

        /// <summary>
        /// Muestra los resultados de la Cancelación de CFDIs almacenados en el Estuder
        /// </summary>
        /// <param name="pStadistics">Parámetros estadísticos de búsqueda</param>
        public void ShowResults(string pStadistics)
        {
            try
            {
                // Marks the form as showing cancelled vouchers, which makes FormClosing skip the
                // disposal of session tables.
                this.CancelledCFDI = true;

                //Esconder columnas que no serán necesarias en este este reporte
                this.EstadogridColumn.Visible = false;
                this.DescargadogridColumn.Visible = false;


                this.ImportadogridColumn.Visible = false;
                this.ResultadogridColumn.Visible = false;

                //Datos del Proceso
                string[] Status = pStadistics.Replace("_", " ").Split('*');

                CategoryRow gRow = new CategoryRow("Datos de Proceso");

                gRow.ChildRows.Add(CreateRowToVGrid("Fecha inicial", Status[0]));
                gRow.ChildRows.Add(CreateRowToVGrid("Fecha final", Status[1]));
                gRow.ChildRows.Add(CreateRowToVGrid("Comienza en", Status[2]));
                gRow.ChildRows.Add(CreateRowToVGrid("Termina en", Status[3]));
                // The process start and end parts must parse as DateTime; the difference is shown
                // with the hours, minutes and seconds components of the TimeSpan.
                gRow.ChildRows.Add(CreateRowToVGrid("Duración", Convert.ToDateTime(Status[3]).Subtract(Convert.ToDateTime(Status[2])).ToString(@"hh\:mm\:ss")));

                this.ResultVGridControl.Rows.Add(gRow);

                gRow = new CategoryRow("Resultados");

                gRow.ChildRows.Add(CreateRowToVGrid("Canc. Encontrados", Status[4]));
                gRow.ChildRows.Add(CreateRowToVGrid("Canc. Emitidos", Status[5]));
                gRow.ChildRows.Add(CreateRowToVGrid("Canc. Recibidos", Status[6]));

                this.ResultVGridControl.Rows.Add(gRow);

                CLS_RegistroComprobantesDescargados_DAL dt = new CLS_RegistroComprobantesDescargados_DAL();

                // The first two parts must also parse as dates, since they bound the query for
                // cancelled vouchers; the third argument is passed as null.
                this.ResultgridControl.DataSource = dt.GetCancelledResults(Convert.ToDateTime(Status[0]), Convert.ToDateTime(Status[1]), null);

                this.ResultgridView.BestFitColumns();
            }
            catch (Exception ex)
            {
                // Any failure, whether in parsing or in the query, is rethrown with the method
                // name as a prefix to the message.
                throw new Exception(
                    string.Format("ShowResults: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Crea un row para vertcal grid.
        /// </summary>
        /// <param name="caption">Título de la columna.</param>
        /// <param name="value">Valor del campo.</param>
        /// <returns>Un row editor</returns>
        private EditorRow CreateRowToVGrid(string caption, object value)
        {
            // Each value becomes one caption and value line under its category; the value is
            // stored as given, usually as preformatted text.
            EditorRow gRow = new EditorRow();
            gRow.Properties.Caption = caption;
            gRow.Properties.Value = value;

            return gRow;
        }

        /// <summary>
        /// Calcula cuantos comprobantes por Tipo
        /// </summary>
        public string CalculaCxT(decimal comprobantes, decimal Divisor, string Tipo)
        {
            // CxT is the rate of vouchers per unit of time; CxT2 accumulates that rate when it is
            // below one.
            decimal CxT = 0.0M;
            decimal CxT2 = 0.00M;
            string sAproxDias = string.Empty;

            // A range that rounds to zero units gives empty text; for example, a search range
            // under twelve hours gives a day divisor of 0, so the day estimate row is blank.
            if (Divisor == 0)
                return sAproxDias;

            // The H and M cases round-trip the quotient through text with at most 16 or 32
            // decimals before using it; the D case uses the quotient directly. A Tipo other than
            // D, H or M leaves CxT at 0.
            switch (Tipo)
            {
                case "D":
                    CxT = Convert.ToDecimal(comprobantes / Divisor);
                    break;
                case "H":
                    CxT = Convert.ToDecimal((comprobantes / Divisor).ToString("#.################"));
                    break;
                case "M":
                    CxT = Convert.ToDecimal((comprobantes / Divisor).ToString("#.################################"));
                    break;
            }

            // At one or more per unit the rate is shown directly: 120 found over a divisor of 10
            // gives 12, shown as "12 Comprobantes cada 1 día"; the "###" formats round away any
            // fraction.
            if (Convert.ToDouble(CxT) >= 1)
            {
                sAproxDias = string.Format("{0}",
                            string.Equals(Tipo, "D") ? string.Format("{0} Comprobantes cada 1 día", CxT.ToString("###")) :
                            string.Equals(Tipo, "H") ? string.Format("{0} Comprobantes cada 1 hora", CxT.ToString("####")) :
                            string.Equals(Tipo, "M") ? string.Format("{0} Comprobantes cada 1 minuto", CxT.ToString("######")) : "");
            }
            else
            {
                // Below one per unit, the rate is added up until it reaches 1, and the number of
                // additions is the interval: 3 found over 10 days gives 0.3, then 0.6, 0.9 and
                // 1.2, so four additions and "1 Comprobante cada 4 días".
                int ctDividirEntre = 0;
                while (Convert.ToDouble(CxT2) < 1)
                {
                    CxT2 += CxT;
                    ctDividirEntre++;
                }

                sAproxDias = string.Format("1 Comprobante cada {0} ",
                    string.Equals(Tipo, "D") ?
                    string.Format("{0} días", ctDividirEntre) :
                    string.Equals(Tipo, "H") ?
                    string.Format("{0} horas", ctDividirEntre) :
                    string.Equals(Tipo, "M") ? string.Format("{0} minutos", ctDividirEntre) : "");
            }

            return sAproxDias;
        }

        /// <summary>
        /// Muestra los resultados de la descarga desde la bitacora de Auditanet
        /// </summary>
        /// <param name="folio">Folio del resultado almacenado</param>
        public void ShowImportedResultsFromBook(int folio)
        {
            //Esconder controles que no serán necesarios en este reporte
            this.ribbonPageGroup1.Visible = false;

            this.ResultgridControl.Visible = false;

            this.WindowState = FormWindowState.Normal;
            // Normal size and centering replace the maximized state set in the designer; in
            // WinForms the start position only takes effect if this runs before the form is shown.
            this.StartPosition = FormStartPosition.CenterScreen;

            CLS_ResultSATProcess_Info oSATPROCESOINFO = new CLS_ResultSATProcess_Info();

            // The object created on the previous line is replaced by the lookup result; a null
            // result or an Id of zero or less leaves the summary empty.
            oSATPROCESOINFO = new CLS_ResultSATProcess_BAL().GetEntityObject(folio);

            if (oSATPROCESOINFO != null && oSATPROCESOINFO.Id > 0)
            {
                //Tiempo de la búsqueda (Parámetro de consulta)
                DateTime inip = oSATPROCESOINFO.StartOn;
                DateTime finp = oSATPROCESOINFO.EndOn;
                // The same calculations as in ShowImportedResults, but taken from the saved
                // record's fields instead of the report row, so both views give the same texts for
                // the same data.
                TimeSpan processtime = finp.Subtract(inip);

                //Rango de Días de la búsqueda
                DateTime ini = oSATPROCESOINFO.InitialDate;
                DateTime fin = oSATPROCESOINFO.FinalDate;
                TimeSpan Dias = fin.Subtract(ini);

                decimal amountFind = oSATPROCESOINFO.AmountFind;
                decimal Divisor = Convert.ToDecimal(Dias.TotalDays.ToString("0"));
                decimal Horas = Convert.ToDecimal(Dias.TotalHours.ToString("0"));
                decimal Minutos = Convert.ToDecimal(Dias.TotalMinutes.ToString("0"));


                CategoryRow gRow = new CategoryRow("Datos de Proceso");

                gRow.ChildRows.Add(CreateRowToVGrid("Fecha inicial", oSATPROCESOINFO.InitialDate.ToString("yyyy-MM-dd")));
                gRow.ChildRows.Add(CreateRowToVGrid("Fecha final", oSATPROCESOINFO.FinalDate.ToString("yyyy-MM-dd")));
                gRow.ChildRows.Add(CreateRowToVGrid("Comienza en", oSATPROCESOINFO.StartOn.ToString("yyyy-MM-dd H:mm:ss")));
                gRow.ChildRows.Add(CreateRowToVGrid("Termina en", oSATPROCESOINFO.EndOn.ToString("yyyy-MM-dd H:mm:ss")));
                gRow.ChildRows.Add(
                    CreateRowToVGrid("Duración", string.Format("{0}:{1}:{2}",
                    processtime.Days > 0 ? (((processtime.Days * 24) + (processtime.Hours > 0 ? processtime.Hours : 0))).ToString("0#") : processtime.Hours.ToString("0#"),
                    processtime.Minutes.ToString("0#"),
                    processtime.Seconds.ToString("0#"))));

                this.ResultVGridControl.Rows.Add(gRow);

                gRow = new CategoryRow("Resultados");

                gRow.ChildRows.Add(CreateRowToVGrid("Encontrados", oSATPROCESOINFO.AmountFind.ToString()));
                gRow.ChildRows.Add(CreateRowToVGrid("Canc. Emitidos", oSATPROCESOINFO.CancIssued.ToString()));
                gRow.ChildRows.Add(CreateRowToVGrid("Canc. Recibidos", oSATPROCESOINFO.CancReceived.ToString()));
                gRow.ChildRows.Add(CreateRowToVGrid("Descargados", oSATPROCESOINFO.AmountDownload.ToString()));
                gRow.ChildRows.Add(CreateRowToVGrid("Importados", oSATPROCESOINFO.AmountImport.ToString()));

                this.ResultVGridControl.Rows.Add(gRow);

                gRow = new CategoryRow("Estadísticos estimados");
                gRow.ChildRows.Add(CreateRowToVGrid("Aprox. ", amountFind > 0 ? CalculaCxT(amountFind, Divisor, "D") : "0 Comprobantes cada 1 día"));
                gRow.ChildRows.Add(CreateRowToVGrid("Aprox. ", amountFind > 0 ? CalculaCxT(amountFind, Horas, "H") : "0 Comprobantes cada 1 hora"));
                gRow.ChildRows.Add(CreateRowToVGrid("Aprox. ", amountFind > 0 ? CalculaCxT(amountFind, Minutos, "M") : "0 Comprobantes cada 1 minuto"));
                this.ResultVGridControl.Rows.Add(gRow);

                // This method does not assign IdSession, but the AllowRetry it sets here is still
                // read by FormClosing, which decides whether DisposeTables is called.
                if (!string.IsNullOrEmpty(oSATPROCESOINFO.Comments))
                {
                    bool flagIssued = oSATPROCESOINFO.SaveInvoice;
                    bool flagReceived = oSATPROCESOINFO.SaveReceived;
                    int retryIssued = oSATPROCESOINFO.RetryImport;
                    int retryReceived = oSATPROCESOINFO.RetryImportReceived;

                    if (flagIssued && retryIssued > 0)
                    {
                        this.AllowRetry = true;
                    }

                    if (flagReceived && retryReceived > 0)
                    {
                        this.AllowRetry = true;
                    }

                    string retryMessage = this.AllowRetry ? " (Puede reintentar la importación desde la Bitácora de Descargas)" : string.Empty;

                    gRow = new CategoryRow("Mensaje Adicional");
                    gRow.ChildRows.Add(CreateRowToVGrid("Mensaje", string.Format("{0}{1}", oSATPROCESOINFO.Comments, retryMessage)));
                    this.ResultVGridControl.Rows.Add(gRow);
                }
            }
        }
        #endregion

        #region Events
        /// <summary>
        /// Evento que captura cuando la forma es cargada.
        /// </summary>
        /// <param name="sender">Objeto llamador al evento</param>
        /// <param name="e">Argumentos del Evento.</param>
        private void xANR120011_Load(object sender, EventArgs e)
        {
            // The inherited bEnableEvents flag lets this run only while the flag is set; clearing
            // it here keeps the caption from being set again.
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;

                this.FormNameBarStaticItem.Caption = this.Name;
            }
        }

        /// <summary>
        /// Evento que se captura cuando se da click en el botón buscar.
        /// </summary>
        /// <param name="sender">Objeto llamador al evento</param>
        /// <param name="e">Argumentos del Evento.</param>
        private void BuscarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // The button toggles the grid's find panel: one click shows it and the next hides it.
            if (this.ResultgridView.IsFindPanelVisible)
            {
                this.ResultgridView.HideFindPanel();
            }
            else
            {
                this.ResultgridView.ShowFindPanel();
            }
        }

        /// <summary>
        /// Evento que se captura cuando se da click en el botón Exportar a Excel
        /// </summary>
        /// <param name="sender">Objeto llamador al evento</param>
        /// <param name="e">Argumentos del Evento.</param>
        private void ExportarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // The shared helper receives the whole grid control, so the export reflects the grid's
            // current data, including any masking applied before binding.
            LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(this.ResultgridControl);
        }

        /// <summary>
        /// Evento que se captura cuando se da click en el botón Vista Preliminar
        /// </summary>
        /// <param name="sender">Objeto llamador al evento</param>
        /// <param name="e">Argumentos del Evento.</param>
        private void VistaPreviabarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // The preview prints the grid view as shown, with columns hidden by ShowResults left
            // out.
            this.ResultgridView.ShowPrintPreview();
        }

        private void ResultgridView_RowStyle(object sender, RowStyleEventArgs e)
        {
            // Only data rows have handles of zero or more; group rows and special rows are
            // skipped.
            if (e.RowHandle >= 0)
            {
                var View = sender as GridView;
                // The Estado cell is found by field name and compared without regard to case, so
                // "CANCELADO" also paints the row; the check still runs when ShowResults has
                // hidden that column.
                if (string.Compare(View.GetRowCellValue(e.RowHandle, View.Columns["Estado"]).ToString(), "Cancelado", true) == 0)
                {
                    e.Appearance.BackColor = Color.Tomato;
                }
            }
        }
        private void xANR120011_FormClosing(object sender, FormClosingEventArgs e)
        {
            // The session's tables are disposed on closing only when the form is not the
            // cancelled-voucher view and no retry was allowed; if a retry is allowed they are kept
            // for the download log.
            if (!this.CancelledCFDI)
            {
                CLS_RegistroComprobantesDescargados_DAL dt = new CLS_RegistroComprobantesDescargados_DAL();
                if (!AllowRetry)
                {
                    dt.DisposeTables(this.IdSession);
                }
            }
        }
        #endregion

        #region Dispose
        /// <summary>
        /// Libera todos los recursos
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The designer's components are released only on an explicit dispose, never during
            // finalization; the base form then releases the rest.
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AuditaNET.Forms.xANR120011));
            DevExpress.Utils.SuperToolTip superToolTip3 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem3 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem3 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem3 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem4 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip4 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem5 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem4 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem4 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem6 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip5 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem7 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem5 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem5 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem8 = new DevExpress.Utils.ToolTipTitleItem();
            this.ResultgridControl = new DevExpress.XtraGrid.GridControl();
            this.ResultgridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.UUIDgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCEmisorgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RazonSocialEmisorgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCReceptorgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RazonSocialReceptorgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechadeEmisiongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechadeTimbradogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TotalgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.OrigengridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TipoComprobantegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemTextEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemTextEdit();
            this.EstadogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.DescargadogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.ImportadogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit2 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.ResultadogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Largeimage = new DevExpress.Utils.ImageCollection(this.components);
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.BuscarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ExportarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.VistaPreviabarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.panel1 = new System.Windows.Forms.Panel();
            this.pnlReporteResultados = new System.Windows.Forms.Panel();
            this.ResultVGridControl = new DevExpress.XtraVerticalGrid.VGridControl();
            this.layoutControlItem6 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ResultgridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ResultgridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Largeimage)).BeginInit();
            this.panel1.SuspendLayout();
            this.pnlReporteResultados.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ResultVGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.BuscarbarButtonItem,
            this.ExportarbarButtonItem,
            this.VistaPreviabarButtonItem});
            this.RibbonControl.LargeImages = this.Largeimage;
            this.RibbonControl.MaxItemId = 12;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.Size = new System.Drawing.Size(1249, 131);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.panel1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 131);
            this.ClientPanel.Size = new System.Drawing.Size(1249, 164);
            // 
            // GeneralSmallImageCollection
            // 
            this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
            this.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
            // 
            // ResultgridControl
            // 
            this.ResultgridControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ResultgridControl.Location = new System.Drawing.Point(0, 119);
            this.ResultgridControl.MainView = this.ResultgridView;
            this.ResultgridControl.MenuManager = this.RibbonControl;
            this.ResultgridControl.Name = "ResultgridControl";
            this.ResultgridControl.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemCheckEdit1,
            this.repositoryItemCheckEdit2,
            this.repositoryItemTextEdit1});
            this.ResultgridControl.Size = new System.Drawing.Size(1249, 45);
            this.ResultgridControl.TabIndex = 0;
            this.ResultgridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.ResultgridView});
            // 
            // ResultgridView
            // 
            this.ResultgridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.UUIDgridColumn,
            this.RFCEmisorgridColumn,
            this.RazonSocialEmisorgridColumn,
            this.RFCReceptorgridColumn,
            this.RazonSocialReceptorgridColumn,
            this.FechadeEmisiongridColumn,
            this.FechadeTimbradogridColumn,
            this.TotalgridColumn,
            this.OrigengridColumn,
            this.TipoComprobantegridColumn,
            this.EstadogridColumn,
            this.DescargadogridColumn,
            this.ImportadogridColumn,
            this.ResultadogridColumn});
            this.ResultgridView.GridControl = this.ResultgridControl;
            this.ResultgridView.GroupPanelText = "Arrastra una columna aqui para agrupar en base a esa columna.";
            this.ResultgridView.Name = "ResultgridView";
            this.ResultgridView.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.True;
            this.ResultgridView.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.True;
            this.ResultgridView.OptionsBehavior.Editable = false;
            this.ResultgridView.OptionsBehavior.ReadOnly = true;
            this.ResultgridView.OptionsPrint.AutoWidth = false;
            this.ResultgridView.OptionsView.AutoCalcPreviewLineCount = true;
            this.ResultgridView.OptionsView.ColumnAutoWidth = false;
            this.ResultgridView.OptionsView.ShowFooter = true;
            this.ResultgridView.OptionsView.ShowPreview = true;
            this.ResultgridView.PreviewFieldName = "Resultado";
            this.ResultgridView.RowStyle += new DevExpress.XtraGrid.Views.Grid.RowStyleEventHandler(this.ResultgridView_RowStyle);
            // 
            // UUIDgridColumn
            // 
            this.UUIDgridColumn.Caption = "UUID";
            this.UUIDgridColumn.FieldName = "UUID";
            this.UUIDgridColumn.Name = "UUIDgridColumn";
            this.UUIDgridColumn.Visible = true;
            this.UUIDgridColumn.VisibleIndex = 0;
            this.UUIDgridColumn.Width = 120;
            // 
            // RFCEmisorgridColumn
            // 
            this.RFCEmisorgridColumn.Caption = "RFC Emisor";
            this.RFCEmisorgridColumn.FieldName = "RFC Emisor";
            this.RFCEmisorgridColumn.Name = "RFCEmisorgridColumn";
            this.RFCEmisorgridColumn.Visible = true;
            this.RFCEmisorgridColumn.VisibleIndex = 1;
            // 
            // RazonSocialEmisorgridColumn
            // 
            this.RazonSocialEmisorgridColumn.Caption = "Razón Social Emisor";
            this.RazonSocialEmisorgridColumn.FieldName = "Razón Social Emisor";
            this.RazonSocialEmisorgridColumn.Name = "RazonSocialEmisorgridColumn";
            this.RazonSocialEmisorgridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "Razón Social Emisor", "Registros {0}")});
            this.RazonSocialEmisorgridColumn.Visible = true;
            this.RazonSocialEmisorgridColumn.VisibleIndex = 2;
            this.RazonSocialEmisorgridColumn.Width = 255;
            // 
            // RFCReceptorgridColumn
            // 
            this.RFCReceptorgridColumn.Caption = "RFC Receptor";
            this.RFCReceptorgridColumn.FieldName = "RFC Receptor";
            this.RFCReceptorgridColumn.Name = "RFCReceptorgridColumn";
            this.RFCReceptorgridColumn.Visible = true;
            this.RFCReceptorgridColumn.VisibleIndex = 3;
            // 
            // RazonSocialReceptorgridColumn
            // 
            this.RazonSocialReceptorgridColumn.Caption = "Razón Social Receptor";
            this.RazonSocialReceptorgridColumn.FieldName = "Razón Social Receptor";
            this.RazonSocialReceptorgridColumn.Name = "RazonSocialReceptorgridColumn";
            this.RazonSocialReceptorgridColumn.Visible = true;
            this.RazonSocialReceptorgridColumn.VisibleIndex = 4;
            this.RazonSocialReceptorgridColumn.Width = 255;
            // 
            // FechadeEmisiongridColumn
            // 
            this.FechadeEmisiongridColumn.Caption = "Fecha de Emisión";
            this.FechadeEmisiongridColumn.FieldName = "Fecha de Emisión";
            this.FechadeEmisiongridColumn.Name = "FechadeEmisiongridColumn";
            this.FechadeEmisiongridColumn.Visible = true;
            this.FechadeEmisiongridColumn.VisibleIndex = 5;
            // 
            // FechadeTimbradogridColumn
            // 
            this.FechadeTimbradogridColumn.Caption = "Fecha de Timbrado";
            this.FechadeTimbradogridColumn.FieldName = "Fecha de Timbrado";
            this.FechadeTimbradogridColumn.Name = "FechadeTimbradogridColumn";
            this.FechadeTimbradogridColumn.Visible = true;
            this.FechadeTimbradogridColumn.VisibleIndex = 6;
            // 
            // TotalgridColumn
            // 
            this.TotalgridColumn.Caption = "Total";
            this.TotalgridColumn.DisplayFormat.FormatString = "{0:c2}";
            this.TotalgridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.TotalgridColumn.FieldName = "Total";
            this.TotalgridColumn.Name = "TotalgridColumn";
            this.TotalgridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", "{0:c2}")});
            this.TotalgridColumn.Visible = true;
            this.TotalgridColumn.VisibleIndex = 7;
            // 
            // OrigengridColumn
            // 
            this.OrigengridColumn.Caption = "Origen";
            this.OrigengridColumn.FieldName = "Origen";
            this.OrigengridColumn.Name = "OrigengridColumn";
            this.OrigengridColumn.Visible = true;
            this.OrigengridColumn.VisibleIndex = 8;
            // 
            // TipoComprobantegridColumn
            // 
            this.TipoComprobantegridColumn.Caption = "Tipo Comprobante";
            this.TipoComprobantegridColumn.ColumnEdit = this.repositoryItemTextEdit1;
            this.TipoComprobantegridColumn.FieldName = "Tipo Comprobante";
            this.TipoComprobantegridColumn.Name = "TipoComprobantegridColumn";
            this.TipoComprobantegridColumn.Visible = true;
            this.TipoComprobantegridColumn.VisibleIndex = 9;
            // 
            // repositoryItemTextEdit1
            // 
            this.repositoryItemTextEdit1.AutoHeight = false;
            this.repositoryItemTextEdit1.CharacterCasing = System.Windows.Forms.CharacterCasing.Lower;
            this.repositoryItemTextEdit1.Name = "repositoryItemTextEdit1";
            // 
            // EstadogridColumn
            // 
            this.EstadogridColumn.Caption = "Estado";
            this.EstadogridColumn.FieldName = "Estado";
            this.EstadogridColumn.Name = "EstadogridColumn";
            this.EstadogridColumn.Visible = true;
            this.EstadogridColumn.VisibleIndex = 10;
            // 
            // DescargadogridColumn
            // 
            this.DescargadogridColumn.Caption = "Descargado";
            this.DescargadogridColumn.ColumnEdit = this.repositoryItemCheckEdit1;
            this.DescargadogridColumn.FieldName = "Descargado";
            this.DescargadogridColumn.Name = "DescargadogridColumn";
            this.DescargadogridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Descargado", "{0:N0}")});
            this.DescargadogridColumn.Visible = true;
            this.DescargadogridColumn.VisibleIndex = 11;
            // 
            // repositoryItemCheckEdit1
            // 
            this.repositoryItemCheckEdit1.AutoHeight = false;
            this.repositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined;
            this.repositoryItemCheckEdit1.Name = "repositoryItemCheckEdit1";
            this.repositoryItemCheckEdit1.PictureChecked = global::AuditaNET.Properties.Resources.Symbol_Check;
            this.repositoryItemCheckEdit1.PictureUnchecked = global::AuditaNET.Properties.Resources.Symbol_Delete_12x12;
            // 
            // ImportadogridColumn
            // 
            this.ImportadogridColumn.Caption = "Importado";
            this.ImportadogridColumn.ColumnEdit = this.repositoryItemCheckEdit2;
            this.ImportadogridColumn.FieldName = "Importado";
            this.ImportadogridColumn.Name = "ImportadogridColumn";
            this.ImportadogridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Importado", "{0:N0}")});
            this.ImportadogridColumn.Visible = true;
            this.ImportadogridColumn.VisibleIndex = 12;
            // 
            // repositoryItemCheckEdit2
            // 
            this.repositoryItemCheckEdit2.AutoHeight = false;
            this.repositoryItemCheckEdit2.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined;
            this.repositoryItemCheckEdit2.Name = "repositoryItemCheckEdit2";
            this.repositoryItemCheckEdit2.PictureChecked = global::AuditaNET.Properties.Resources.Symbol_Check;
            this.repositoryItemCheckEdit2.PictureUnchecked = global::AuditaNET.Properties.Resources.Symbol_Delete_12x12;
            // 
            // ResultadogridColumn
            // 
            this.ResultadogridColumn.Caption = "Resultado";
            this.ResultadogridColumn.FieldName = "Resultado";
            this.ResultadogridColumn.Name = "ResultadogridColumn";
            this.ResultadogridColumn.Visible = true;
            this.ResultadogridColumn.VisibleIndex = 13;
            this.ResultadogridColumn.Width = 255;
            // 
            // Largeimage
            // 
            this.Largeimage.ImageSize = new System.Drawing.Size(32, 32);
            this.Largeimage.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("Largeimage.ImageStream")));
            this.Largeimage.Images.SetKeyName(0, "xml.png");
            this.Largeimage.Images.SetKeyName(1, "document_print_preview.png");
            this.Largeimage.Images.SetKeyName(2, "excel.png");
            this.Largeimage.Images.SetKeyName(3, "search.png");
            this.Largeimage.Images.SetKeyName(4, "messages-icon.png");
            this.Largeimage.Images.SetKeyName(5, "cancel.png");
            this.Largeimage.Images.SetKeyName(6, "document_cancel.png");
            this.Largeimage.Images.SetKeyName(7, "Apps-file-manager-icon.png");
            this.Largeimage.Images.SetKeyName(8, "calendar_month.png");
            this.Largeimage.Images.SetKeyName(9, "report-icon.png");
            // 
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Principal";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.BuscarbarButtonItem);
            this.ribbonPageGroup1.ItemLinks.Add(this.ExportarbarButtonItem, true);
            this.ribbonPageGroup1.ItemLinks.Add(this.VistaPreviabarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Principal";
            // 
            // BuscarbarButtonItem
            // 
            this.BuscarbarButtonItem.Caption = "Buscar";
            this.BuscarbarButtonItem.Id = 9;
            this.BuscarbarButtonItem.LargeImageIndex = 3;
            this.BuscarbarButtonItem.Name = "BuscarbarButtonItem";
            toolTipTitleItem3.Text = "Buscar";
            toolTipItem3.LeftIndent = 6;
            toolTipItem3.Text = "Con esta opción habilita el panel de busqueda";
            toolTipTitleItem4.LeftIndent = 6;
            toolTipTitleItem4.Text = "Equipo de Soporte";
            superToolTip3.Items.Add(toolTipTitleItem3);
            superToolTip3.Items.Add(toolTipItem3);
            superToolTip3.Items.Add(toolTipSeparatorItem3);
            superToolTip3.Items.Add(toolTipTitleItem4);
            this.BuscarbarButtonItem.SuperTip = superToolTip3;
            this.BuscarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.BuscarbarButtonItem_ItemClick);
            // 
            // ExportarbarButtonItem
            // 
            this.ExportarbarButtonItem.Caption = "Exportar a Excel";
            this.ExportarbarButtonItem.Id = 10;
            this.ExportarbarButtonItem.LargeImageIndex = 2;
            this.ExportarbarButtonItem.Name = "ExportarbarButtonItem";
            toolTipTitleItem5.Text = "Exportar a Excel";
            toolTipItem4.LeftIndent = 6;
            toolTipItem4.Text = "Esporta el resultado de esta pantalla a un archivo de excel.";
            toolTipTitleItem6.LeftIndent = 6;
            toolTipTitleItem6.Text = "Equipo de Soporte";
            superToolTip4.Items.Add(toolTipTitleItem5);
            superToolTip4.Items.Add(toolTipItem4);
            superToolTip4.Items.Add(toolTipSeparatorItem4);
            superToolTip4.Items.Add(toolTipTitleItem6);
            this.ExportarbarButtonItem.SuperTip = superToolTip4;
            this.ExportarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExportarbarButtonItem_ItemClick);
            // 
            // VistaPreviabarButtonItem
            // 
            this.VistaPreviabarButtonItem.Caption = "Vista Preliminar";
            this.VistaPreviabarButtonItem.Id = 11;
            this.VistaPreviabarButtonItem.LargeImageIndex = 1;
            this.VistaPreviabarButtonItem.Name = "VistaPreviabarButtonItem";
            toolTipTitleItem7.Text = "Vista Preliminar";
            toolTipItem5.LeftIndent = 6;
            toolTipItem5.Text = "Muestra una pantalla con la vista previa a la impresión";
            toolTipTitleItem8.LeftIndent = 6;
            toolTipTitleItem8.Text = "Equipo de Soporte";
            superToolTip5.Items.Add(toolTipTitleItem7);
            superToolTip5.Items.Add(toolTipItem5);
            superToolTip5.Items.Add(toolTipSeparatorItem5);
            superToolTip5.Items.Add(toolTipTitleItem8);
            this.VistaPreviabarButtonItem.SuperTip = superToolTip5;
            this.VistaPreviabarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.VistaPreviabarButtonItem_ItemClick);
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.ResultgridControl);
            this.panel1.Controls.Add(this.pnlReporteResultados);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(1249, 164);
            this.panel1.TabIndex = 1;
            // 
            // pnlReporteResultados
            // 
            this.pnlReporteResultados.BackColor = System.Drawing.Color.WhiteSmoke;
            this.pnlReporteResultados.Controls.Add(this.ResultVGridControl);
            this.pnlReporteResultados.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlReporteResultados.Font = new System.Drawing.Font("Tahoma", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.pnlReporteResultados.Location = new System.Drawing.Point(0, 0);
            this.pnlReporteResultados.Name = "pnlReporteResultados";
            this.pnlReporteResultados.Size = new System.Drawing.Size(1249, 119);
            this.pnlReporteResultados.TabIndex = 0;
            // 
            // ResultVGridControl
            // 
            this.ResultVGridControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ResultVGridControl.LayoutStyle = DevExpress.XtraVerticalGrid.LayoutViewStyle.SingleRecordView;
            this.ResultVGridControl.Location = new System.Drawing.Point(0, 0);
            this.ResultVGridControl.Name = "ResultVGridControl";
            this.ResultVGridControl.OptionsView.AutoScaleBands = true;
            this.ResultVGridControl.OptionsView.LevelIndent = 3;
            this.ResultVGridControl.Size = new System.Drawing.Size(1249, 119);
            this.ResultVGridControl.TabIndex = 1;
            // 
            // layoutControlItem6
            // 
            this.layoutControlItem6.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 15.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.layoutControlItem6.AppearanceItemCaption.Options.UseFont = true;
            this.layoutControlItem6.CustomizationFormText = "Resultados: ";
            this.layoutControlItem6.Location = new System.Drawing.Point(0, 36);
            this.layoutControlItem6.Name = "layoutControlItem6";
            this.layoutControlItem6.Size = new System.Drawing.Size(581, 434);
            this.layoutControlItem6.Text = "Resultados: ";
            this.layoutControlItem6.TextLocation = DevExpress.Utils.Locations.Top;
            this.layoutControlItem6.TextSize = new System.Drawing.Size(130, 25);
            this.layoutControlItem6.TextToControlDistance = 5;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 15.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.layoutControlItem1.AppearanceItemCaption.Options.UseFont = true;
            this.layoutControlItem1.CustomizationFormText = "Resultados: ";
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 36);
            this.layoutControlItem1.Name = "layoutControlItem6";
            this.layoutControlItem1.Size = new System.Drawing.Size(581, 434);
            this.layoutControlItem1.Text = "Resultados: ";
            this.layoutControlItem1.TextLocation = DevExpress.Utils.Locations.Top;
            this.layoutControlItem1.TextSize = new System.Drawing.Size(130, 25);
            this.layoutControlItem1.TextToControlDistance = 5;
            // 
            // xANR120011
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1249, 326);
            this.Name = "xANR120011";
            this.Text = "Comprobantes no importados.";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.xANR120011_FormClosing);
            this.Load += new System.EventHandler(this.xANR120011_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ResultgridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ResultgridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Largeimage)).EndInit();
            this.panel1.ResumeLayout(false);
            this.pnlReporteResultados.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ResultVGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
        #endregion Dispose
    }
}
