/*
 * Lists the SAT invoices (payment receipts excluded) for one RFC across the projects that a
 * multi-company XML file links to the current company, and lets the user open one in a separate
 * process. On load, VerifySelectProject switches the process-wide CONFIG to each matching project
 * in turn, and one SELECT against that project's database is appended per project. The original
 * project is then restored and the whole UNION runs as one batch on its connection. Rows that
 * differ only in document number or project are merged, keeping the highest project code in a
 * hidden column. The ribbon button reads that code and the UUID from the single checked row and
 * hands them to Laucher.
 */
using DevExpress.XtraBars;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using LORVAVEX.EVRERA.BusinessLayer;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.Data;

namespace AuditaNET.Forms.Utilerias
{
    public partial class xANU250010 : eBookGeneralRibbonForm
    {
        #region Private Instance Fields

        /// <summary>
        /// Set in Load. CompanyInfo.Rfc, read while the original project is active, is the key used
        /// to find the company's rows in the XML file.
        /// </summary>
        CLS_CompaniaBAL CompanyBAL;
        CLS_CompaniaInfo CompanyInfo;
        #endregion

        /// <summary>
        /// Origen and RFC must be set by the caller before the form loads. Origen goes into the
        /// WHERE clause as is, and only the exact value "PROVEEDORES" makes RFC match the issuer
        /// instead of the receiver.
        /// </summary>
        public string Origen { get; set; }
        public string RFC { get; set; }
        /// <summary>
        /// Checkbox row selectors for the main and detail views. Only the main one is consulted by
        /// the ribbon button, and it stays null until Load runs.
        /// </summary>
        GridCheckBoxRowSelector TempGridCheckMark = null;
        GridCheckBoxRowSelector TempGridCheckMarkP = null;
        /// <summary>
        /// Project code active when the form opened. It is restored in Load's finally block,
        /// because VerifySelectProject leaves CONFIG pointing at whichever project it selected
        /// last.
        /// </summary>
        string idProyectConcentrador;
        DataSet dsProjec;
        public xANU250010()
        {
            InitializeComponent();
        }

        private void xANU250010_Load(object sender, EventArgs e)
        {
            TempGridCheckMark = new GridCheckBoxRowSelector(ResultGridView);
            TempGridCheckMarkP = new GridCheckBoxRowSelector(DetalleGridView);
            idProyectConcentrador = CONFIG.ProjectCode;
            CompanyBAL = new CLS_CompaniaBAL();
            CompanyInfo = CompanyBAL.GetCompaniaInfo();
            string sDbEstuder = CONFIG.DbEstuder;
            dsProjec = new DataSet("miDataSet");
            // Resolved against the process working directory, not the executable's folder. If the
            // file is absent, the dataset has no tables, the loop below does nothing, and only the
            // current project is queried.
            string file = Path.Combine(Environment.CurrentDirectory, "MultiEmpresaConfigHUB.xml");
            string sQ = "";
            // Renames the SAT columns so every project's SELECT yields the same column list. This
            // is what lets UNION and the GROUP BY below line up. A null CANCELADOSAT counts as not
            // cancelled.
            string Campo_Como_IDENTIFICADOR = "NUM_DOC AS ID"
                    + ", SERIESAT AS SERIE"
                    + ",FOLIOSAT AS FOLIO"
                    + ", FECHAFACTURACIONSAT AS FECHAFACTURACION"
                    + ",FECHATIMBRADOSAT AS FECHATIMBRADO"
                    + ", RFCEMISORSAT AS RFCEMISOR"
                    + ", RAZONSOCIALEMISORSAT AS RAZONSOCIALEMISOR"
                    + ", RFCRECEPTORSAT AS RFCRECEPTOR"
                    + ",RAZONSOCIALRECEPTORSAT AS RAZONSOCIALRECEPTOR"
                    + ",UUIDSAT AS UUID"
                    + ",SUBTOTALSAT AS SUBTOTAL"
                    + ", IVASAT AS IVA"
                    + ",DESCUENTOSAT AS DESCUENTO"
                    + ",TOTALSAT AS TOTAL"
                    + ",TIPOCAMBIOSAT AS TIPOCAMBIO"
                    + ",MONEDASAT AS MONEDA"
                    + ",FORMADEPAGOSAT AS FORMADEPAGO"
                    + ", METODODEPAGOSAT AS METODODEPAGO"
                    + ",CASE WHEN ISNULL(CANCELADOSAT, 0) = 0 THEN 'VIGENTE' ELSE 'CANCELADO' END AS CANCELADO";
            // Both branches drop payment receipts and any UUID longer than 36 characters. Origen
            // and RFC have their quotes doubled so they stay inside the string literals.
            string sWhere;
            if (Origen == "PROVEEDORES")
            {
                sWhere = string.Format("WHERE ORIGENSAT ='{0}' AND RFCEMISORSAT='{1}' AND TIPOCOMPROBANTESAT <>'PAGO' AND LEN(UUIDSAT)<=36", EscapeSqlLiteral(Origen), EscapeSqlLiteral(RFC));
            }
            else
            {
                sWhere = string.Format("WHERE ORIGENSAT ='{0}' AND RFCRECEPTORSAT='{1}' AND TIPOCOMPROBANTESAT <>'PAGO' AND LEN(UUIDSAT)<=36", EscapeSqlLiteral(Origen), EscapeSqlLiteral(RFC));
            }

            if (File.Exists(file))
            {
                dsProjec.ReadXml(file);
            }
            try
            {
            foreach (DataTable var in dsProjec.Tables)
            {
                // Each table read from the XML is filtered on its RFC column. The company RFC is
                // escaped the same way as for SQL, since DataTable filter expressions also double
                // single quotes.
                DataRow[] row = var.Select("RFC ='" + EscapeSqlLiteral(CompanyInfo.Rfc) + "'");
                foreach (DataRow var2 in row)
                {
                    // A fresh lookup is compared with the RFC read at the start. Only on a match
                    // is the row's project selected and queried.
                    CLS_CompaniaBAL objCOmpaniaBAL = new CLS_CompaniaBAL();
                    CLS_CompaniaInfo CompanyInfoTmp = objCOmpaniaBAL.GetCompaniaInfo();
                    if (CompanyInfoTmp.Rfc == CompanyInfo.Rfc)
                    {
                        //Verificar si esta habilitado el proyecto.
                        VerifySelectProject(var2["ProjectId"].ToString());
                        // VerifySelectProject has just replaced CONFIG, so CONFIG.DbSystem and
                        // CONFIG.ProjectCode now belong to this row's project. For rows with
                        // ProjectId 5 and 7, sQ becomes one SELECT tagged "5 as Project" on the
                        // first database, then UNION, then one tagged "7 as Project" on the
                        // second.
                        if (String.IsNullOrEmpty(sQ))
                        {

                            sQ = @"select {0} ,{3} as Project from [{1}].[dbo].[gmaestraSAt] {2} ";
                            sQ = String.Format(sQ, Campo_Como_IDENTIFICADOR, CONFIG.DbSystem, sWhere,CONFIG.ProjectCode);
                        }
                        else
                        {
                            sQ += @"UNION ";
                            sQ += String.Format(@"select {0},{3} as Project  from [{1}].[dbo].[gmaestraSAt] {2} ", Campo_Como_IDENTIFICADOR, CONFIG.DbSystem, sWhere, CONFIG.ProjectCode);
                        }

                    }
                }
            }
            }
            finally
            {
                // Runs even if a lookup throws, so CONFIG returns to the opening project. Any
                // exception still propagates out of Load.
                VerifySelectProject(idProyectConcentrador);
            }
            if (String.IsNullOrEmpty(sQ))
            {
                sQ = String.Format(@"select {0},{3} as Project  from [{1}].[dbo].[gmaestraSAt] {2} ", Campo_Como_IDENTIFICADOR, CONFIG.DbSystem, sWhere, CONFIG.ProjectCode);
            }


            // The SELECT INTO runs on the connection of the project restored above. If no hub row
            // matched, sQ reads only the current project.
            string sqltemporal = string.Format(" select * into #tempgMaestra from( {0} ) X ", sQ);
            // Groups by every column except ID and Project. An invoice found in several projects,
            // or under several document numbers, becomes one row, and MAX picks the project code
            // to open it from.
            sqltemporal += " select SERIE,FOLIO,FECHAFACTURACION,FECHATIMBRADO,RFCEMISOR,RAZONSOCIALEMISOR,RFCRECEPTOR,RAZONSOCIALRECEPTOR ,UUID,SUBTOTAL,IVA,DESCUENTO,TOTAL,TIPOCAMBIO,MONEDA,FORMADEPAGO,METODODEPAGO,CANCELADO  , MAX (Project) AS Project from #tempgMaestra group by SERIE,FOLIO,FECHAFACTURACION,FECHATIMBRADO,RFCEMISOR,RAZONSOCIALEMISOR,RFCRECEPTOR,RAZONSOCIALRECEPTOR ,UUID,SUBTOTAL,IVA,DESCUENTO,TOTAL,TIPOCAMBIO,MONEDA,FORMADEPAGO,METODODEPAGO,CANCELADO ";
            sqltemporal += " drop table #tempgMaestra";
            DataTable dtResult = new DataTable();
            dtResult.TableName = "Facturas";
            dtResult = SqlHelper.ExecuteDatatable(sqltemporal, CONFIG.SystemConnectionString);
            this.ResultGridControl.DataSource = dtResult;
            // Project stays in the data source, hidden, because the ribbon button reads it from
            // the selected row.
            this.ResultGridView.Columns["Project"].Visible = false;
            this.ResultGridView.OptionsView.GroupFooterShowMode = DevExpress.XtraGrid.Views.Grid.GroupFooterShowMode.VisibleAlways;
            GridColumnSummaryItem itemSubTotal = new GridColumnSummaryItem();
            itemSubTotal.FieldName = "UUID";
            itemSubTotal.SummaryType = DevExpress.Data.SummaryItemType.Count;
            itemSubTotal.DisplayFormat = "Total = {0:#.#}";
            // Adds a footer count of UUIDs, one per merged invoice row.
            this.ResultGridView.Columns["UUID"].Summary.Add(itemSubTotal);
            this.ResultGridControl.Refresh();

        }

        /// <summary>
        /// Doubles each single quote so the value stays inside a quoted literal, for example O'R
        /// becomes O''R. A null input returns null, which string.Format renders as empty text.
        /// </summary>
        private static string EscapeSqlLiteral(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Quotes one command-line argument using the standard Windows parsing rules. Backslashes
        /// before a quote are doubled and the quote is escaped, so a"b becomes "a\"b". Trailing
        /// backslashes are doubled so they do not escape the closing quote, so c:\dir\ becomes
        /// "c:\dir\\". Null becomes "".
        /// </summary>
        private static string QuoteArgument(string value)
        {
            string escaped = Regex.Replace(value ?? string.Empty, @"(\\*)""", @"$1$1\""");
            escaped = Regex.Replace(escaped, @"(\\+)$", "$1$1");
            return "\"" + escaped + "\"";
        }

        /// <summary>
        /// Starts AuditaNET.exe from the application folder with the current login, the VERXML2
        /// mode, the project and the UUID, and does not wait for it. Disposing the Process object
        /// only releases the handle; the child keeps running.
        /// </summary>
        public void Laucher(string Project,string UUID)
        {
            using (Process proc = new Process())
            {
                proc.StartInfo.FileName = Path.Combine(Application.StartupPath, "AuditaNET.exe");
                string sArgs = string.Format("{0} {1} {2} {3} {4} ", QuoteArgument(gUsuario.Login), QuoteArgument(gUsuario.Password), "VERXML2", QuoteArgument(Project), QuoteArgument(UUID));
                proc.StartInfo.Arguments = sArgs;
                proc.Start();
            }
        }
        /// <summary>
        /// Makes ProjectId the active project for the whole process by rewriting the global CONFIG
        /// fields and connection strings. Every failure is rethrown as a plain Exception whose
        /// message is prefixed with "VerifySelectProject: ".
        /// </summary>
        public void VerifySelectProject(string ProjectId)
        {
            try
            {

                CLS_Project objProject = new CLS_Project();
                // Convert.ToInt32 throws on non-numeric text and turns null into 0. The local
                // project list is consulted first.
                LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo objProjectInfo = objProject.GetProjectFromSys(Convert.ToInt32(ProjectId));

                // Falls back to the license web service only when the project is not found
                // locally. Its answer is copied field by field, with IdSerial set to 0 and
                // LicenseSerial set to empty.
                if (objProjectInfo == null)
                {
                    using (Service objService = new Service())
                    {
                        objService.AuthSoapHdValue = new AuthSoapHd();
                        objService.AuthSoapHdValue.UserName = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("<ENCRYPTED_SERVICE_USER>"));
                        objService.AuthSoapHdValue.Password = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("<ENCRYPTED_SERVICE_PASSWORD>"));
                        LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.CLS_ProjectInfo objProjectInfoFromWs = objService.GetProject(Convert.ToInt32(ProjectId));
                        if (objProjectInfoFromWs == null) { throw new Exception(String.Format("No fue posible encontrar al proyecto [{0}] especificado en el Projects.sys", ProjectId)); }

                        objProjectInfo = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();
                        objProjectInfo.EstuderDatabase = objProjectInfoFromWs.EstuderDatabsase;
                        objProjectInfo.PasswordDatabase = objProjectInfoFromWs.PasswordDatabase;
                        objProjectInfo.EbookDatabase = objProjectInfoFromWs.EbookDatabase;
                        objProjectInfo.PasswordPassword = objProjectInfoFromWs.PasswordPassword;
                        objProjectInfo.ConfigurationName = objProjectInfoFromWs.ConfigurationName;
                        objProjectInfo.PasswordServer = objProjectInfoFromWs.PasswordServer;
                        objProjectInfo.PasswordUser = objProjectInfoFromWs.PasswordUser;
                        objProjectInfo.IdSerial = 0;
                        objProjectInfo.Id = objProjectInfoFromWs.Id;
                        objProjectInfo.LicenseObjectId = objProjectInfoFromWs.LicenseObjectId;
                        objProjectInfo.LicenseSerial = String.Empty;
                    }
                }
                // CONFIG is overwritten before the connection is tested. A failed check at the end
                // therefore leaves CONFIG pointing at the project that could not be reached.
                CONFIG.DbEstuder = objProjectInfo.EstuderDatabase;
                CONFIG.DbPass = objProjectInfo.PasswordDatabase;
                CONFIG.DbSystem = objProjectInfo.EbookDatabase;
                CONFIG.Password = objProjectInfo.PasswordPassword;
                CONFIG.ProjectName = objProjectInfo.ConfigurationName;
                CONFIG.Server = objProjectInfo.PasswordServer;
                CONFIG.Username = objProjectInfo.PasswordUser;
                CONFIG.LicenseCode = objProjectInfo.IdSerial.ToString();
                CONFIG.ProjectCode = objProjectInfo.Id.ToString();
                CONFIG.LicenseObjectId = objProjectInfo.LicenseObjectId;
                CONFIG.LicenseSerial = objProjectInfo.LicenseSerial;


                // An empty username selects Windows integrated security. Otherwise a SQL login is
                // built from the same server and password for all three databases.
                if (!String.IsNullOrEmpty(CONFIG.Username))
                {
                    //Server=<<servidor>>;uid=<<usuario>>;pwd=<<clave>>;database=<<base>>
                    CONFIG.SystemConnectionString = String.Format(@"server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbSystem.ToString().Trim());
                    CONFIG.PassConnectionString = String.Format(@"server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbPass.ToString().Trim());
                    CONFIG.EstuderConnectionString = String.Format(@"server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbEstuder.ToString().Trim());
                }
                else
                {
                    CONFIG.SystemConnectionString = String.Format(@"Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbSystem.ToString().Trim(), CONFIG.Server.ToString().Trim());
                    CONFIG.PassConnectionString = String.Format(@"Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbPass.ToString().Trim(), CONFIG.Server.ToString().Trim());
                    CONFIG.EstuderConnectionString = String.Format(@"Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbEstuder.ToString().Trim(), CONFIG.Server.ToString().Trim());
                }
                // The older CONN_STRING_* settings are kept in step with the new connection
                // strings.
                CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString;
                CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString;
                CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString;
                CONFIG.CLAVE_SISTEMA = Properties.Resources.ProgramName;

                if (!SqlHelper.VerifyDatabaseConnection(CONFIG.SystemConnectionString))
                {
                    throw new Exception(String.Format("No fue posible contectarse al proyecto especificado: {0}", ProjectId));
                }
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("VerifySelectProject: {0}", ex.Message));
            }
        }

        private void barButtonItem1_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // A null selector means Load has not run yet, and it gets the same message as an
                // empty selection.
                if (TempGridCheckMark != null)
                {
                    if (TempGridCheckMark.SelectedCount == 0)
                    {
                        MessageBox.Show("No se ha seleccionado comprobante a visualizar", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }
                    else if (TempGridCheckMark.SelectedCount == 1)
                    {
                        // Exactly one checked row is required. Its hidden Project value and its
                        // UUID are what the launched process receives.
                        string sProject = (TempGridCheckMark.GetSelectedRow(0) as DataRowView)["Project"].ToString();
                        string sUUID = (TempGridCheckMark.GetSelectedRow(0) as DataRowView)["UUID"].ToString();
                        Laucher(sProject, sUUID);
                    }
                    else
                    {
                        MessageBox.Show("Solo se puede seleccionar un comprobante ala vez", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
                else
                {
                    MessageBox.Show("No se ha seleccionado comprobante a visualizar", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch (Exception ex)
            {
                // Any failure here, including a failed launch, is shown to the user instead of
                // propagating.
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }
    }
}
