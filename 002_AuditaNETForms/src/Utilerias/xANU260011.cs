/*
 * A reconciliation report form: for each project listed in a multi-company XML config, it compares
 * monthly invoice counts from three sources and reports where they disagree. The sources are a
 * book table found through dbconf_bloq, the gMaestrasat table and the dbmetadatos table. Both
 * handlers read the config, call VerifySelectProject to repoint the global CONFIG connection
 * strings at each listed project, run a SQL query there and merge its rows into one DataTable per
 * RFC. The export path writes every RFC table to its own worksheet and gathers rows whose result
 * is not 'OKK' into TableError, which SendEmailReport turns into an HTML table. In auto mode, Load
 * copies FechaInicio/FechaFin into the editors, runs the export and closes the form; Buscar
 * handles only the current company's RFC and shows it in the grid.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.EVRERA.BusinessLayer;
using ClosedXML.Excel;
using CLS_ProjectInfo = LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo;

namespace AuditaNET.Forms.Utilerias
    
{
    public partial class xANU260011 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region Global Objects
        /// <summary>
        /// Both are filled at the start of each export or search run, before the project loop
        /// switches CONFIG to other projects.
        /// </summary>
        private CLS_CompaniaBAL CompanyBALConcentrado;
        private CLS_CompaniaInfo CompanyInfoConcentrado;
        /// <summary>
        /// Rebuilt at the start of every export or search run, so rows never carry over between
        /// runs. It holds one row per non-'OKK' report line and is read afterwards by
        /// SendEmailReport.
        /// </summary>
        private DataTable TableError;
        /// <summary>
        /// Created lazily by MessageToSplash, then disposed and set back to null by CloseSplash, so
        /// each run starts with a fresh wait form.
        /// </summary>
        private DevExpress.XtraSplashScreen.SplashScreenManager splash;
        /// <summary>
        /// Holds CONFIG.ProjectName as it stood when the run began, before VerifySelectProject
        /// overwrites it for each listed project.
        /// </summary>
        private string ProyectIdConcentrador;
        /// <summary>
        /// When true, the export emails the saved workbook, but only if at least one worksheet was
        /// written.
        /// </summary>
        public bool SendEmail { get; set; }
        /// <summary>
        /// When true, Load starts the export by itself, the file goes under
        /// Application.StartupPath\Temp with no folder dialog, and the form closes when the export
        /// finishes, even after an error.
        /// </summary>
        public bool isAuto { get; set; }
        /// <summary>
        /// Used only in auto mode; Load copies these into the date editors before it triggers the
        /// export.
        /// </summary>
        public DateTime FechaInicio { get; set; }
        public DateTime FechaFin { get; set; }
        #endregion
        #region Constructor
        /// <summary>
        /// InitializeComponent, in the designer half of this class, builds the ribbon's Exportar
        /// Reporte button, the two date editors, the Buscar button and the grid. It also wires
        /// their handlers and Load.
        /// </summary>
        public xANU260011() {
            InitializeComponent();
        }
        #endregion

        /// <summary>
        /// Sets a default range; in auto mode it replaces that range and runs the export straight
        /// away.
        /// </summary>
        private void xANU260011_Load(object sender, EventArgs e)
        {
            // Defaults to the current month so far. Example: opened on 17 March, the range is 1
            // March to 17 March.
            FhaIniDateEdit.DateTime = new DateTime(DateTime.Now.Year, DateTime.Now.Month, 1);
            FhaFinDateEdit.DateTime = new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day);
            if (isAuto)
            {
                FhaIniDateEdit.DateTime = FechaInicio;
                FhaFinDateEdit.DateTime = FechaFin;
                // The handler never reads its event args, so passing null is enough to run the
                // export without a ribbon click.
                barButtonItem1_ItemClick(this, null);
            }
        }

        /// <summary>
        /// Export path: it queries every config row whose year fits the range, writes one worksheet
        /// per RFC and can email the result. Every exit, including the early returns, goes through
        /// finally, which closes the splash and then either closes the form or shows the finish
        /// message.
        /// </summary>
        private void barButtonItem1_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                #region Fechas Busqueda
                // Taking .Date drops the time part, so the day difference below counts whole
                // calendar days.
                DateTime FhaFin = FhaFinDateEdit.DateTime.Date;
                DateTime FhaIniSAT = FhaIniDateEdit.DateTime.Date;
                TableError = new DataTable();
                crearColumnas();
                // Inclusive list of days. Example: 1 to 17 March gives Range(0, 17), which is 17
                // dates. If the end comes before the start, Math.Max clamps the count to 0 and the
                // list is empty.
                List<DateTime> dates = Enumerable.Range(0, Math.Max(0, 1 + FhaFin.Subtract(FhaIniSAT).Days)).Select(incremento => FhaIniSAT.AddDays(incremento)).ToList();
                
                #endregion

                // Read before the loop, because VerifySelectProject rewrites CONFIG.ProjectName
                // for each project it visits.
                this.ProyectIdConcentrador = CONFIG.ProjectName;

                // These years bound the config filter below. Example: a range from 2022-11-01 to
                // 2023-02-28 accepts rows whose Anio is 2022, 2023 or FULL.
                string Anioini = FhaIniDateEdit.DateTime.Year.ToString();
                string AnioFin = FhaFinDateEdit.DateTime.Year.ToString();
                // The name comes from today's date, not from the searched range, so two runs on
                // the same day in the same folder aim at the same file.
                string NombreReporte = "Reporte" + System.DateTime.Now.ToString("yyyy-MM-dd") + ".xlsx";
                string DocuPath = "";

                
                    // Auto mode writes under the executable's Temp subfolder; interactive mode
                    // asks the user for a folder.
                    if (isAuto)
                    {
                        DocuPath = Application.StartupPath + @"\Temp\" + NombreReporte;
                    }
                    else
                    {
                        FolderBrowserDialog FDB = new FolderBrowserDialog();
                        // On cancel, the return still runs finally, so the user sees the finish
                        // message even though nothing was queried.
                        if (FDB.ShowDialog() != DialogResult.OK)
                            return;
                        DocuPath = Path.Combine(FDB.SelectedPath, NombreReporte);
                    }

                // Shows the wait form; later calls only change its description text.
                MessageToSplash("Por favor espere...", "");
                bEnableEvents = true;
                this.Cursor = Cursors.WaitCursor;

                CompanyBALConcentrado = new CLS_CompaniaBAL();
                CompanyInfoConcentrado = CompanyBALConcentrado.GetCompaniaInfo();
                #region Obtener o crear XML config
                XLWorkbook wb = null;
                DataSet dsxml = new DataSet("miDataSet");
                MessageToSplash("Por favor espere...", "Obteniendo XML Config");
                // The config is looked up in the current working directory, which is not
                // necessarily the Application.StartupPath used for auto-mode output.
                string pfilename = Path.Combine(Environment.CurrentDirectory, "MultiEmpresaConfigHUB.xml");
                // A missing file ends the run through finally; in auto mode that closes the form.
                if (File.Exists(pfilename))
                    dsxml.ReadXml(pfilename);
                else
                {
                    MessageBox.Show("No se encotro el XML config");
                    return;
                }

                // Only the first table of the XML is used. Each row must provide ProjectId, Anio
                // and RFC columns; if one is missing, the row indexer throws, and the catch below
                // reports that.
                DataTable DTConfigMulti = dsxml.Tables[0].Copy();
                DataTable DT = new DataTable();
                // Serves as a map from RFC to its accumulated result table; the table names are
                // the keys.
                DataSet Rows = new DataSet();
                MessageToSplash("Por favor espere...", "Se encontraron " + DTConfigMulti.Rows.Count.ToString() + " Empresas");
                int contador = 0;
                // Processes the config rows in file order. Because each iteration switches the
                // global CONFIG, CONFIG is left pointing at the last project that passed the year
                // filter.
                foreach (DataRow row in DTConfigMulti.Rows)
                {
                    string ProyectId = row["ProjectId"].ToString();
                    string aniocheck = row["Anio"].ToString();
                    int bimestre = 0;
                    contador += 1;
                    MessageToSplash("Por favor espere...", "Consultando " + contador.ToString() + "/" + DTConfigMulti.Rows.Count.ToString());
                    // Anio is either the literal FULL or a year that must fall inclusively between
                    // the two range years. Any other text makes Convert.ToInt32 throw, which
                    // aborts the whole run.
                    if (aniocheck == "FULL" || (Convert.ToInt32(aniocheck) >= Convert.ToInt32(Anioini) && Convert.ToInt32(aniocheck) <= Convert.ToInt32(AnioFin)))
                    {
                        // 3 falls into the ELSE branch of the SQL semester filter, so all twelve
                        // months are queried.
                        bimestre = 3;
                        // Must come before the ProjectName checks and the query. It sets
                        // CONFIG.ProjectName and CONFIG.SystemConnectionString, which
                        // GetReport_anio then uses.
                        VerifySelectProject(ProyectId);
                        // Example: a configuration name containing ENE-JUN gives 1 (months 1 to
                        // 6), and one containing JUL-DIC gives 2 (months 7 to 12). If a name
                        // contained both, the second check wins and the value is 2.
                        if (CONFIG.ProjectName.Contains("ENE-JUN"))
                        {
                            bimestre = 1;
                        }
                        if (CONFIG.ProjectName.Contains("JUL-DIC"))
                        {
                            bimestre = 2;
                        }
                        // The row's RFC is used only to name the result table and to label error
                        // rows. A DBNull value turns into an empty string here.
                        string pRFC = row["RFC"].ToString() == null ? "" : row["RFC"].ToString();
                        CLS_CompaniaBAL CompanyBAL = new CLS_CompaniaBAL();
                        // Fetched after the switch. The RFC sent to SQL is CompanyInfo.Rfc, not
                        // the RFC column of the config row.
                        CLS_CompaniaInfo CompanyInfo = CompanyBAL.GetCompaniaInfo();
                        
                        // The dates go in as yyyy-MM-dd strings. aniocheck passes FULL or a year,
                        // which GetReport_anio turns into an extra Year() filter.
                        DataTable dt = GetReport_anio(FhaIniDateEdit.DateTime.ToString("yyyy-MM-dd"), FhaFinDateEdit.DateTime.ToString("yyyy-MM-dd"), CompanyInfo.Rfc, bimestre,aniocheck);
                        if (dt.Rows.Count > 0)
                        {
                            // Picks every line whose Result is anything other than 'OKK'. These
                            // become the error rows shown in the email.
                            DataRow[] rowsErrores = dt.Select("Result <> 'OKK'");
                            if (rowsErrores.Count() > 0)
                            {
                                foreach (DataRow dr in rowsErrores)
                                {
                                    // Copies only the fields needed for the email table. Mensaje
                                    // takes the Result text and Mes takes the month name.
                                    DataRow Ro = TableError.NewRow();
                                    Ro["RFC"] = row["RFC"].ToString();
                                    Ro["Anio"] = dr["ANIO"].ToString();
                                    Ro["Mensaje"] = dr["Result"].ToString();
                                    Ro["Mes"] = dr["Mes1"].ToString();
                                    Ro["Tipo"] = dr["TIPO"].ToString();
                                    TableError.Rows.Add(Ro);
                                }
                            }
                            
                            // Find-or-create by name. Example: two config rows with the same RFC,
                            // one for ENE-JUN and one for JUL-DIC, both land in the same table,
                            // months 1 to 6 first and then 7 to 12.
                            bool existe = false;
                            if (Rows.Tables.Count > 0)
                            {
                                foreach (DataTable dtnew in Rows.Tables)
                                {
                                    if (dtnew.TableName == pRFC)
                                    {
                                        existe = true;
                                    }
                                }
                                if (!existe)
                                {
                                    Rows.Tables.Add(pRFC);
                                }
                            }
                            else
                            {
                                Rows.Tables.Add(pRFC);
                            }
                                
                            // The tables have no primary key, so Merge appends the rows and adds
                            // any columns the target lacks. The first merge gives the empty table
                            // its full column set.
                            Rows.Tables[pRFC].Merge(dt);
                        }
                    }
           
                }
                // Built after every project has been queried, so a failure in any project stops
                // the run before any file is written.
                wb = new XLWorkbook();
                
                foreach (DataTable data in Rows.Tables)
                {
                    // One worksheet per RFC table. Table names are unique within the DataSet, so
                    // sheet names do not repeat.
                    var worksheet = wb.Worksheets.Add(data.TableName.ToString());
                    int i = 1;
                    // Row 1 is a merged title cell that holds the RFC.
                    worksheet.Range("A1:E1").Merge();
                    worksheet.Cell(1, 1).Value = data.TableName;
                    foreach (DataColumn dataColumn in data.Columns)
                    {
                        // Row 2 carries the column names in DataTable order, starting at column A.
                        worksheet.Cell(2, i).Value = dataColumn.ColumnName;
                        i++;
                    }
                    // Borders, centring and fill cover only A2:E2, which are ANIO, Mes1, TIPO,
                    // CfdiDiario and XML for GetReport_anio output. Headers to the right of E get
                    // the text without that style.
                    var rangeId = worksheet.Range("A2:E2");

                    rangeId.Style.Border.SetOutsideBorder(XLBorderStyleValues.Thick);
                    rangeId.Style.Border.SetInsideBorder(XLBorderStyleValues.Medium);
                    rangeId.Style.Alignment.Horizontal = XLAlignmentHorizontalValues.Center;
                    rangeId.Style.Alignment.Vertical = XLAlignmentVerticalValues.Center;
                    rangeId.Style.Fill.BackgroundColor = XLColor.AliceBlue;
                    // Data starts on row 3, below the title row and the header row.
                    int index = 3;
                    foreach (DataRow rows in data.Rows)
                    {
                        i = 1;
                        for (int j = 0; j < rows.ItemArray.Length; j++)
                        {
                            // ItemArray follows the column order, so each value lines up with the
                            // header written in row 2.
                            worksheet.Cell(index, i).Value = XLCellValue.FromObject(rows.ItemArray[j]);
                            i++;
                        }
                        index++;
                    }

                    // Column widths are fitted only after every cell is filled, so the longest
                    // value sets each width.
                    worksheet.Columns().AdjustToContents();
                }
                // If no project returned any rows, no sheet exists, and then no file is written
                // and no email is sent.
                if (wb.Worksheets.Count > 0)
                    wb.SaveAs(DocuPath);
                if (SendEmail && wb.Worksheets.Count > 0)
                {
                    // Runs after SaveAs because the email attaches the file at DocuPath.
                    SendEmailReport(DocuPath);
                }
                wb.Dispose();
                #endregion



            }
            catch (Exception Ex)
            {
                // Rethrows as a plain Exception that carries only the message text.
                throw new Exception(Ex.Message);
            }
            finally
            {
                // Runs on success, on early return and on error alike. Auto mode closes the form;
                // interactive mode shows the finish message.
                CloseSplash();
                if (isAuto)
                {
                    Close();
                }
                else
                {
                    MessageBox.Show("ProcesoFinalizo");
                }
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Adds the five string columns RFC, Anio, Mensaje, Mes and Tipo. It must run on a freshly
        /// created TableError, because adding the same names to a table a second time throws a
        /// DuplicateNameException.
        /// </summary>
        private void crearColumnas() {
            try
            {
                this.TableError.Columns.Add("RFC");
                this.TableError.Columns.Add("Anio");
                this.TableError.Columns.Add("Mensaje");
                this.TableError.Columns.Add("Mes");
                this.TableError.Columns.Add("Tipo");
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Emails the saved workbook. The body is a fixed sentence followed, when TableError has
        /// rows, by an HTML table of those rows.
        /// </summary>
        private void SendEmailReport(string FileName)
        {
            try
            {
                #region Correo Configuracion

                CLS_ClientConfiguration objConfig = new CLS_ClientConfiguration();
                // SMTP server, port, login, password and SSL flag all come from this configuration
                // object.
                LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo info = objConfig.GetConfig();
                LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo correoConfig = info;
                CLS_CompaniaBAL objComp = new CLS_CompaniaBAL();
                CLS_CompaniaInfo CompanyInfo;
                List<String> Adjuntos = new List<string>();
                Adjuntos.Add(FileName);
                CompanyInfo = objComp.GetCompaniaInfo();
                List<string> Destinatarios = new List<string>();
                List<string> ValoresLayout = new List<string>();


                //ERRORES
                string Errores = "soporte1@correo.example;soporte2@correo.example;soporte3@correo.example";
                // Stays empty when there are no error rows, so the body is then just the fixed
                // sentence.
                string tablaerrores = "";
                string ErrValores = "";
                if (TableError.Rows.Count > 0)
                {
                    // The header order is RFC, Anio, Mes, Tipo, Mensaje. Cells are read from
                    // TableError by column name, so this order does not have to match the column
                    // order of TableError.
                    tablaerrores = "<table width=\"1000\" border=\"1\" >";
                    tablaerrores += @"<tbody>";
                    tablaerrores += @"<tr style=""height: 36px;"">";
                    tablaerrores += @"<td style=""text-align: center;""><b>RFC</b></td>";
                    tablaerrores += @"<td style=""text-align: center;""><b>Anio</b></td>";
                    tablaerrores += @"<td style=""text-align: center;""><b>Mes</b></td>";
                    tablaerrores += @"<td style=""text-align: center;""><b>Tipo de Comprobante</b></td>";
                    tablaerrores += @"<td style=""text-align: center;""><b>Mensaje</b></td>";
                    tablaerrores += @"</tr>";
                    foreach (DataRow dr in TableError.Rows)
                    {
                        ErrValores += @"<tr>";
                        ErrValores += String.Format(@"<td style=""text-align: center;""><b>{0}</b></td>", dr["RFC"]);
                        ErrValores += String.Format(@"<td style=""text-align: center;""><b>{0}</b></td>", dr["Anio"]);
                        ErrValores += String.Format(@"<td style=""text-align: center;""><b>{0}</b></td>", dr["Mes"]);
                        ErrValores += String.Format(@"<td style=""text-align: center;""><b>{0}</b></td>", dr["Tipo"]);
                        ErrValores += String.Format(@"<td style=""text-align: center;""><b>{0}</b></td>", dr["Mensaje"]);
                        ErrValores += @"</tr>";
                    }
                    tablaerrores += ErrValores +" </tbody> </table> ";
                }
                // Empty pieces are skipped. Example: a;;b; yields only a and b.
                string[] DestinatariosErrores = Errores.Split(';');
                foreach (string Destinatario in DestinatariosErrores)
                {
                    if (!string.IsNullOrEmpty(Destinatario))
                    {
                        Destinatarios.Add(Destinatario);
                    }
                }
                
                string Titulo = "Reporte Trible Check Talvatec";
                
                string Mensaje = "Se Genero Reporte de General de Cuadre de Empresas.";
                #endregion
                
                // The body is the sentence and the table joined together. SmtpLogin fills both the
                // login slot and the following address slot.
                LORVAVEX.EVRERA.BusinessLayer.CLS_Email.SendEmailMessage(
                correoConfig.SmtpServer,
                correoConfig.SmtpPort,
                correoConfig.SmtpLogin,
                correoConfig.SmtpPass,
                correoConfig.SmtpLogin,
                "Verificación de Bitacora",
                Destinatarios,
                Titulo,
                (Mensaje + tablaerrores),
                false,
                true,
                Adjuntos,
                correoConfig.SmtpSSL);
            }
            catch (Exception)
            {
                throw;
            }
        }
       
        /// <summary>
        /// Used by Buscar. It returns one row per month and TIPO for the whole range without
        /// separating years, and the default semestre of 0 means all months.
        /// </summary>
        private DataTable GetInfo(string fhaINI, string fhaFIN, string RFC, int semestre = 0)
        {
            try
            {
                
                // Builds a single T-SQL batch: variable setup, then one dynamic EXEC that creates
                // the temp table and selects from it.
                string MYSQLCon = "declare @FhaIni varchar(50),@Fhafin varchar(50),@RFC varchar(50),@book nvarchar(50),@tipo nvarchar,@bookCompany nvarchar(50) ,@filtro nvarchar(50) ,@semestre int " + Environment.NewLine;
                // The dates are inlined as literals. The callers pass yyyy-MM-dd text.
                MYSQLCon += " Set @FhaIni = '" + fhaINI + "'" + Environment.NewLine;
                MYSQLCon += " set @Fhafin = '" + fhaFIN + "'" + Environment.NewLine;
                // The quotes are quadrupled because the RFC passes through two literals. Example:
                // O'X becomes 'O''''X' here, so @RFC holds O''X, and once it is spliced into the
                // EXEC text that reads back as O'X.
                MYSQLCon += " set @RFC ='" + (RFC ?? "").Replace("'", "''''") + "' " + Environment.NewLine;
                MYSQLCon += String.Format(" set @semestre = {0} {1}", semestre, Environment.NewLine);
                // The filter is text appended after month(...). Example: semestre 1 produces
                // month(M.FECHA)  between 1 and 6.
                MYSQLCon += " set @filtro = case @semestre when 1 then ' between 1 and 6' when 2 then ' between 7 and 12' else ' between 1 and 12' end " + Environment.NewLine;
                MYSQLCon += " " + Environment.NewLine;
                // Finds the book code; the book table queried below is dbenc followed by this
                // code.
                MYSQLCon += " select @book = CVE_BLOQ from dbconf_bloq where DES_BLOQ like 'SAT_CFDI_Diario'" + Environment.NewLine;
                // The temp table made inside EXEC exists only in that dynamic scope, so the
                // summarising SELECT must sit in the same string. Quotes inside the string are
                // therefore doubled.
                MYSQLCon += " EXEC(N'SELECT x.*" + Environment.NewLine;
                MYSQLCon += " INTO #TEMPMTVSSAT " + Environment.NewLine;
                MYSQLCon += " FROM ( " + Environment.NewLine;
                // Counts from the book table. TipoComprobante 0 is tagged EMITIDOS. The ''
                // placeholders are converted to 0 when unioned with the numeric columns, so the
                // SUMs below treat them as zeros.
                MYSQLCon += " select MONTH(M.FECHA ) AS MES , sum(M.Cantidad) as CantidadMD,''''as cantidad ,''''as cantidadDMD,''EMITIDOS''as ''TIPO'' from dbenc'+@book+' M where (Convert(date,M.Fecha)) " + Environment.NewLine;
                MYSQLCon += " between '''+@FhaIni+''' and '''+@Fhafin+''' AND M.TipoComprobante = 0 AND NUM_DOC >0 and month(M.FECHA) '+@filtro+'" + Environment.NewLine;
                MYSQLCon += " GROUP BY MONTH(M.FECHA ) " + Environment.NewLine;
                MYSQLCon += " union " + Environment.NewLine;
                // Counts gMaestrasat rows with a 36-character UUIDSAT where the RFC is the
                // emitter.
                MYSQLCon += " select MONTH(FechaFacturacionSAT ) AS MES , ''''as CantidadMD, count(num_doc) as cantidad,''''as cantidadDMD,''EMITIDOS''as ''TIPO'' from gMaestrasat where NUM_DOC>0 and" + Environment.NewLine;
                MYSQLCon += " (Convert(date,FechaFacturacionSAT)) between '''+@FhaIni+''' and '''+@Fhafin+''' and LEN(UUIDSAT) = 36 and month(FechaFacturacionSAT) '+@filtro+'" + Environment.NewLine;
                MYSQLCon += " and ltrim(rtrim(RFCEmisorSAT)) = '''+@RFC+''' AND NUM_DOC >0 " + Environment.NewLine;
                MYSQLCon += " GROUP BY MONTH(FechaFacturacionSAT ) " + Environment.NewLine;
                MYSQLCon += " UNION " + Environment.NewLine;
                MYSQLCon += " select MONTH(M.FECHA ) AS MES , sum(M.Cantidad) as CantidadMD,''''as cantidad ,''''as cantidadDMD,''RECIBIDOS''as ''TIPO''from dbenc'+@book+' M where (Convert(date,M.Fecha))" + Environment.NewLine;
                MYSQLCon += " between '''+@FhaIni+''' and '''+@Fhafin+''' AND M.TipoComprobante = 1 AND NUM_DOC >0 and month(M.FECHA) '+@filtro+'" + Environment.NewLine;
                MYSQLCon += " GROUP BY MONTH(M.FECHA ) " + Environment.NewLine;
                MYSQLCon += " union " + Environment.NewLine;
                // The received side excludes rows where the RFC is also the emitter, so a
                // self-issued document is counted only as EMITIDOS.
                MYSQLCon += " select MONTH(FechaFacturacionSAT ) AS MES , ''''as CantidadMD, count(num_doc) as cantidad ,''''as cantidadDMD,''RECIBIDOS''as ''TIPO'' from gMaestrasat where NUM_DOC>0and" + Environment.NewLine;
                MYSQLCon += " (Convert(date,FechaFacturacionSAT)) between '''+@FhaIni+''' and '''+@Fhafin+''' and LEN(UUIDSAT) = 36 and month(FechaFacturacionSAT) '+@filtro+' " + Environment.NewLine;
                MYSQLCon += " AND ltrim(rtrim(RFCReceptorSAT)) = '''+@RFC+''' and ltrim(rtrim(RFCEmisorSAT)) <> '''+@RFC+''' AND NUM_DOC >0 " + Environment.NewLine;
                MYSQLCon += " GROUP BY MONTH(FechaFacturacionSAT ) " + Environment.NewLine;
                MYSQLCon += " union " + Environment.NewLine;
                // Counts distinct UUIDs, so a UUID that appears more than once in dbmetadatos
                // counts once per month.
                MYSQLCon += " select MONTH(fechaemision ) AS MES , ''''as CantidadMD, ''''as cantidad,count(Distinct(UUID)) as cantidadDMD,''EMITIDOS''as ''TIPO'' from dbmetadatos where " + Environment.NewLine;
                MYSQLCon += " (Convert(date,fechaemision)) between '''+@FhaIni+''' and '''+@Fhafin+''' and month(fechaemision) '+@filtro+' " + Environment.NewLine;
                MYSQLCon += " and ltrim(rtrim(RFCEmisor)) = '''+@RFC+''' " + Environment.NewLine;
                MYSQLCon += " GROUP BY MONTH(fechaemision ) ";
                MYSQLCon += " union ";
                MYSQLCon += " select MONTH(fechaemision ) AS MES , ''''as CantidadMD, '''' as cantidad ,count(Distinct(UUID)) as cantidadDMD,''RECIBIDOS''as ''TIPO'' from dbmetadatos where " + Environment.NewLine;
                MYSQLCon += " (Convert(date,fechaemision)) between '''+@FhaIni+''' and '''+@Fhafin+''' and month(fechaemision) '+@filtro+' " + Environment.NewLine;
                MYSQLCon += " AND ltrim(rtrim(RFCReceptor)) = '''+@RFC+''' and ltrim(rtrim(RFCEmisor)) <> '''+@RFC+''' " + Environment.NewLine;
                MYSQLCon += " GROUP BY MONTH(fechaemision ) " + Environment.NewLine;
                MYSQLCon += " )x " + Environment.NewLine;
                MYSQLCon += " " + Environment.NewLine;
                // Turns the month number into its Spanish name; the grid binds its MES column to
                // Mes1.
                MYSQLCon += " SELECT case MES  when 1  then ''Enero''  when 2  then ''Febrero''  when 3  then ''Marzo''  when 4  then ''Abril''  when 5  then ''Mayo''  when 6  then ''Junio''  when 7  then ''Julio''  when 8  then ''Agosto''  when 9  then ''Septiembre''  when 10  then ''Octubre''  when 11  then ''Noviembre''  when 12  then ''Diciembre'' end as ''Mes1'',TIPO, " + Environment.NewLine;
                MYSQLCon += " SUM(CantidadMD)AS ''CfdiDiario'',SUM(cantidad)AS ''XML'',sum(cantidadDMD ) as ''Metadatos''  , " + Environment.NewLine;
                // Example: CfdiDiario 10, XML 8, Metadatos 9 give DIFERENCIA METADATOS 1,
                // DIFERECIA XML DIARIO -2 and DIFERECIA XML METADATOS -1.
                MYSQLCon += " SUM(CantidadMD)-sum(cantidadDMD ) AS ''DIFERENCIA METADATOS'', " + Environment.NewLine;
                MYSQLCon += " SUM(cantidad)-SUM(CantidadMD) AS''DIFERECIA XML DIARIO'', " + Environment.NewLine;
                MYSQLCon += " SUM(cantidad)-SUM(cantidadDMD) AS''DIFERECIA XML METADATOS'', " + Environment.NewLine;
                // The first matching branch wins. Example: 10, 8, 9 match the first branch. Diario
                // 5, XML 5, Metadatos 3 skip the first five branches and match the one about
                // inserting into DbMetadatos. Three equal values give OKK.
                MYSQLCon += " case  " + Environment.NewLine;
                MYSQLCon += " when SUM(CantidadMD) > sum(cantidadDMD )  and SUM(CantidadMD) > SUM(cantidad ) then ''Falda descargar XML  e insertar info en DbMetadatos'' " + Environment.NewLine;
                MYSQLCon += " when  SUM(cantidad) > SUM(CantidadMD) and SUM(cantidad) > sum(cantidadDMD ) then ''Falta descargar Metadatos en CfdiDiaro y en DbMetadatos'' " + Environment.NewLine;
                MYSQLCon += " when sum(cantidadDMD ) >SUM(CantidadMD) and sum(cantidadDMD ) >SUM(cantidad) then ''Falta descargar XML y Actualizar CfdiDiaro'' " + Environment.NewLine;
                MYSQLCon += " when sum(cantidadDMD ) =SUM(CantidadMD) and sum(cantidadDMD ) >SUM(cantidad) then ''Falta descargar XML'' " + Environment.NewLine;
                MYSQLCon += " when sum(cantidadDMD ) = SUM(cantidad) and sum(cantidadDMD ) >SUM(CantidadMD) then ''Falta Actualizar CfdiDiario'' " + Environment.NewLine;
                MYSQLCon += " when SUM(cantidad) =SUM(CantidadMD)and SUM(CantidadMD) > sum(cantidadDMD ) then ''falta insertar informacion en DbMetadatos'' " + Environment.NewLine;
                MYSQLCon += " when  SUM(cantidad) =SUM(CantidadMD)and SUM(CantidadMD)  = sum(cantidadDMD ) then ''OKK'' " + Environment.NewLine;
                MYSQLCon += " when SUM(cantidad) <1 and SUM(CantidadMD) < 1 and sum(cantidadDMD) <1 then ''Error''" + Environment.NewLine;
                MYSQLCon += "  " + Environment.NewLine;
                MYSQLCon += " end as Result " + Environment.NewLine;
                MYSQLCon += " FROM #TEMPMTVSSAT " + Environment.NewLine;
                MYSQLCon += "  ";
                // Grouping by month only means that a range spanning two years adds, for example,
                // January of both years into one Enero row.
                MYSQLCon += " GROUP BY MES,TIPO " + Environment.NewLine;
                MYSQLCon += " ORDER BY MES,TIPO " + Environment.NewLine;
                MYSQLCon += " ' " + Environment.NewLine;
                MYSQLCon += "  " + Environment.NewLine;
                MYSQLCon += " ) " + Environment.NewLine;
                // Runs against CONFIG.SystemConnectionString, so it queries whichever project
                // VerifySelectProject selected last.
                return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(MYSQLCon, CONFIG.SystemConnectionString, 999);
            }
            catch (Exception Ex)
            {
                // Rethrows with only the message text.
                throw new Exception(Ex.Message);
            }
        }

        /// <summary>
        /// Used by the export. It works like GetInfo, but groups by year as well, can limit to one
        /// year, and adds counts of vigentes and cancelados from XML and from metadatos.
        /// </summary>
        private DataTable GetReport_anio(string fhaINI, string fhaFIN, string RFC, int semestre = 0, string anio = "0")
        {
            try
            {

                string MYSQLCon = " declare @FhaIni varchar(50),@Fhafin varchar(50),@RFC varchar(50),@book nvarchar(50),@tipo nvarchar,@bookCompany nvarchar(50),@filtro nvarchar(50) ,@semestre int ,@anioCfdiDiario nvarchar(40),@aniogM nvarchar(40) , @anioM nvarchar(40) , @anio nvarchar(40) " + Environment.NewLine;
                MYSQLCon += " Set @FhaIni = '" + fhaINI + "'" + Environment.NewLine;
                MYSQLCon += " set @Fhafin = '" + fhaFIN + "'" + Environment.NewLine;
                MYSQLCon += " set @RFC ='" + (RFC ?? "").Replace("'", "''''") + "' " + Environment.NewLine;
                // The value is FULL or a year from the config row's Anio column.
                MYSQLCon += " set @anio = '"+ anio + "' " + Environment.NewLine;
                MYSQLCon += " set @anioCfdiDiario ='' ;set @aniogM ='' ;set @anioM ='' ; " + Environment.NewLine;
                MYSQLCon += String.Format(" set @semestre = {0} {1}", semestre, Environment.NewLine);
                MYSQLCon += "  set @filtro = case @semestre when 1 then ' between 1 and 6' when 2 then ' between 7 and 12' else ' between 1 and 12' end " + Environment.NewLine;
                MYSQLCon += "   " + Environment.NewLine;
                // Unless anio is FULL, each source gets an extra year condition. Example: 2023
                // sets @anioCfdiDiario to ' and Year(M.FECHA)  =2023 '. With FULL the three
                // strings stay empty and nothing is appended.
                MYSQLCon += "  if\t@anio <>'FULL' \t\tbegin set @anioCfdiDiario =' and Year(M.FECHA)  ='+@anio+' ' ;\tset @aniogM =' and Year(FechaFacturacionSAT ) ='+@anio+' '\t;set @anioM =' and Year(fechaemision ) ='+@anio+' ' end " + Environment.NewLine;
                MYSQLCon += "  " + Environment.NewLine;
                // with(nolock) reads without taking shared locks; the same hint is used on every
                // table in the query.
                MYSQLCon += " select @book = CVE_BLOQ from dbconf_bloq with(nolock) where DES_BLOQ like 'SAT_CFDI_Diario' " + Environment.NewLine;
                MYSQLCon += " exec(N'SELECT x.* " + Environment.NewLine;
                MYSQLCon += " INTO #TEMPMTVSSAT " + Environment.NewLine;
                MYSQLCon += " FROM ( " + Environment.NewLine;
                // Book rows carry ANIO plus zero placeholders for the four status columns, so they
                // add nothing to those sums.
                MYSQLCon += " select MONTH(M.FECHA ) AS MES , isnull( sum(M.Cantidad),0) as CantidadMD,''''as cantidad ,''''as cantidadDMD,''EMITIDOS''as ''TIPO'',Year(M.FECHA ) AS ANIO ,0 as ''Vigentes_XML'',0as ''Vigentes_Metadatos'',0 as ''Cancelados_XML'',0as ''Cancelados_Metadatos''  from dbenc'+@book+' M with(nolock) where (Convert(date,M.Fecha)) " + Environment.NewLine;
                MYSQLCon += " between '''+@FhaIni+''' and '''+@Fhafin+''' AND M.TipoComprobante = 0 AND NUM_DOC >0 and month(M.FECHA) '+@filtro+ @anioCfdiDiario +'   " + Environment.NewLine;
                MYSQLCon += " GROUP BY MONTH(M.FECHA ),Year(M.FECHA )  " + Environment.NewLine;
                MYSQLCon += " union " + Environment.NewLine;
                // COUNT skips the NULLs produced by CASE, so Vigentes_XML counts CanceladoSAT = 0
                // and Cancelados_XML counts CanceladoSAT = 1.
                MYSQLCon += " select MONTH(FechaFacturacionSAT ) AS MES , ''''as CantidadMD, count(num_doc) as cantidad,''''as cantidadDMD,''EMITIDOS''as ''TIPO'',Year(FechaFacturacionSAT) AS ANIO,Count (case when CanceladoSAT = 0 then CanceladoSAT end) as ''Vigentes_XML'',0as ''Vigentes_Metadatos'', Count(case when CanceladoSAT = 1 then CanceladoSAT end) as ''Cancelados_XML'',0as ''Cancelados_Metadatos''  from gMaestrasat with(nolock) where NUM_DOC>0and " + Environment.NewLine;
                MYSQLCon += " (Convert(date,FechaFacturacionSAT)) between '''+@FhaIni+''' and '''+@Fhafin+''' and LEN(UUIDSAT) = 36 and month(FechaFacturacionSAT) '+@filtro+@aniogM +'   " + Environment.NewLine;
                MYSQLCon += " and ltrim(rtrim(RFCEmisorSAT)) = '''+@RFC+''' AND NUM_DOC >0 " + Environment.NewLine;
                MYSQLCon += " GROUP BY MONTH(FechaFacturacionSAT ),Year(FechaFacturacionSAT) " + Environment.NewLine;
                MYSQLCon += " UNION " + Environment.NewLine;
                MYSQLCon += " select MONTH(M.FECHA ) AS MES , isnull(sum(M.Cantidad),0) as CantidadMD,''''as cantidad ,''''as cantidadDMD,''RECIBIDOS''as ''TIPO'',Year(M.FECHA ) AS ANIO,0 as ''Vigentes_XML'',0as ''Vigentes_Metadatos'',0 as ''Cancelados_XML'', 0as ''Cancelados_Metadatos''  from dbenc'+@book+' M with(nolock) where (Convert(date,M.Fecha)) " + Environment.NewLine;
                MYSQLCon += " between '''+@FhaIni+''' and '''+@Fhafin+''' AND M.TipoComprobante = 1 AND NUM_DOC >0 and month(M.FECHA) '+@filtro+ @anioCfdiDiario +' " + Environment.NewLine;
                MYSQLCon += " GROUP BY MONTH(M.FECHA ),Year(M.FECHA ) " + Environment.NewLine;
                MYSQLCon += " union " + Environment.NewLine;
                MYSQLCon += " select MONTH(FechaFacturacionSAT ) AS MES , ''''as CantidadMD, isnull(count(num_doc),0) as cantidad ,''''as cantidadDMD,''RECIBIDOS''as ''TIPO'',Year(FechaFacturacionSAT ) AS ANIO,Count (case when CanceladoSAT= 0 then CanceladoSAT end) as ''Vigentes_XML'',0as ''Vigentes_Metadatos'',Count(case when CanceladoSAT = 1 then CanceladoSAT end) as ''Cancelados_XML'',0as ''Cancelados_Metadatos''  from gMaestrasat with(nolock) where NUM_DOC>0 and  " + Environment.NewLine;
                MYSQLCon += " (Convert(date,FechaFacturacionSAT)) between '''+@FhaIni+''' and '''+@Fhafin+''' and LEN(UUIDSAT) = 36 and month(FechaFacturacionSAT) '+@filtro+@aniogM +'    " + Environment.NewLine;
                MYSQLCon += " AND ltrim(rtrim(RFCReceptorSAT)) = '''+@RFC+''' and ltrim(rtrim(RFCEmisorSAT)) <> '''+@RFC+''' AND NUM_DOC >0 " + Environment.NewLine;
                MYSQLCon += " GROUP BY MONTH(FechaFacturacionSAT ),Year(FechaFacturacionSAT ) " + Environment.NewLine;
                MYSQLCon += " union " + Environment.NewLine;
                // In dbmetadatos the coding runs the other way: Estatus 1 is counted as vigente
                // and Estatus 0 as cancelado.
                MYSQLCon += " select MONTH(fechaemision ) AS MES , ''''as CantidadMD, ''''as cantidad,isnull(count(Distinct(UUID)),0) as cantidadDMD,''EMITIDOS''as ''TIPO'',Year(fechaemision ) AS ANIO,0 as ''Vigentes_XML'',COUNT(case when Estatus = 1 then Estatus end) as ''Vigentes_Metadatos'', 0 as ''Cancelados_XML'',COUNT(case when Estatus = 0 then Estatus end) as ''Cancelados_Metadatos'' from dbmetadatos with(nolock) where  " + Environment.NewLine;
                MYSQLCon += " (Convert(date,fechaemision)) between '''+@FhaIni+''' and '''+@Fhafin+'''  and month(fechaemision) '+@filtro+@anioM+'  " + Environment.NewLine;
                MYSQLCon += " and ltrim(rtrim(RFCEmisor)) = '''+@RFC+''' " + Environment.NewLine;
                MYSQLCon += " GROUP BY MONTH(fechaemision ),Year(fechaemision ) " + Environment.NewLine;
                MYSQLCon += " union " + Environment.NewLine;
                MYSQLCon += " select MONTH(fechaemision ) AS MES , ''''as CantidadMD, '''' as cantidad ,isnull(count(Distinct(UUID)),0) as cantidadDMD,''RECIBIDOS''as ''TIPO'',Year(fechaemision ) AS ANIO,0 as ''Vigentes_XML'',COUNT(case when Estatus = 1 then Estatus end) as ''Vigentes_Metadatos'',0 as ''Cancelados_XML'',COUNT(case when Estatus = 0 then Estatus end) as ''Cancelados_Metadatos'' from dbmetadatos with(nolock) where  " + Environment.NewLine;
                MYSQLCon += " (Convert(date,fechaemision)) between '''+@FhaIni+''' and '''+@Fhafin+'''  and month(fechaemision) '+@filtro+@anioM+'  " + Environment.NewLine;
                MYSQLCon += " AND ltrim(rtrim(RFCReceptor)) = '''+@RFC+''' and ltrim(rtrim(RFCEmisor)) <> '''+@RFC+'''  " + Environment.NewLine;
                MYSQLCon += " GROUP BY MONTH(fechaemision ),Year(fechaemision )  " + Environment.NewLine;
                MYSQLCon += " )x " + Environment.NewLine;
                MYSQLCon += "  " + Environment.NewLine;
                // ANIO comes first, which makes it column A in the exported sheet.
                MYSQLCon += " SELECT ANIO,case MES  when 1  then ''Enero''  when 2  then ''Febrero''  when 3  then ''Marzo''  when 4  then ''Abril''  when 5  then ''Mayo''  when 6  then ''Junio''  when 7  then ''Julio''  when 8  then ''Agosto''  when 9  then ''Septiembre''  when 10  then ''Octubre''  when 11  then ''Noviembre''  when 12  then ''Diciembre'' end as ''Mes1'',TIPO,  " + Environment.NewLine;
                MYSQLCon += " SUM(CantidadMD)AS ''CfdiDiario'', " + Environment.NewLine;
                MYSQLCon += " SUM(cantidad)AS ''XML'', " + Environment.NewLine;
                MYSQLCon += " sum(cantidadDMD ) as ''Metadatos''  , " + Environment.NewLine;
                MYSQLCon += " SUM(CantidadMD)-sum(cantidadDMD ) AS ''DIFERENCIA METADATOS'', " + Environment.NewLine;
                MYSQLCon += " SUM(cantidad)-SUM(CantidadMD) AS''DIFERECIA XML DIARIO'', " + Environment.NewLine;
                MYSQLCon += " SUM(cantidad)-SUM(cantidadDMD) AS''DIFERECIA XML METADATOS'', " + Environment.NewLine;
                MYSQLCon += " case  " + Environment.NewLine;
                MYSQLCon += " when SUM(CantidadMD) > sum(cantidadDMD )  and SUM(CantidadMD) > SUM(cantidad ) then ''Falda descargar XML  e insertar info en DbMetadatos'' " + Environment.NewLine;
                MYSQLCon += " when  SUM(cantidad) > SUM(CantidadMD) and SUM(cantidad) > sum(cantidadDMD ) then ''Falta descargar Metadatos en CfdiDiaro y en DbMetadatos'' " + Environment.NewLine;
                MYSQLCon += " when sum(cantidadDMD ) >SUM(CantidadMD) and sum(cantidadDMD ) >SUM(cantidad) then ''Falta descargar XML y Actualizar CfdiDiaro'' " + Environment.NewLine;
                MYSQLCon += " when sum(cantidadDMD ) =SUM(CantidadMD) and sum(cantidadDMD ) >SUM(cantidad) then ''Falta descargar XML'' " + Environment.NewLine;
                MYSQLCon += " when sum(cantidadDMD ) = SUM(cantidad) and sum(cantidadDMD ) >SUM(CantidadMD) then ''Falta Actualizar CfdiDiario'' " + Environment.NewLine;
                MYSQLCon += " when SUM(cantidad) =SUM(CantidadMD)and SUM(CantidadMD) > sum(cantidadDMD ) then ''falta insertar informacion en DbMetadatos'' " + Environment.NewLine;
                MYSQLCon += " when  SUM(cantidad) =SUM(CantidadMD)and SUM(CantidadMD)  = sum(cantidadDMD ) then ''OKK'' " + Environment.NewLine;
                MYSQLCon += " when SUM(cantidad) <1 and SUM(CantidadMD) < 1 and sum(cantidadDMD) <1 then ''Error''" + Environment.NewLine;
                MYSQLCon += "  " + Environment.NewLine;
                MYSQLCon += " end as Result, " + Environment.NewLine;
                // Example: Vigentes_XML 40 and Vigentes_Metadatos 38 give Dif_Vigentes 2.
                // Dif_Cancelados is computed the same way from the cancelled counts.
                MYSQLCon += " SUM(Vigentes_XML)as''Vigentes_XML'', " + Environment.NewLine;
                MYSQLCon += " SUM(Vigentes_Metadatos) as ''Vigentes_Metadatos'', " + Environment.NewLine;
                MYSQLCon += " SUM(Vigentes_XML) -SUM(Vigentes_Metadatos) as''Dif_Vigentes'', " + Environment.NewLine;
                MYSQLCon += " SUM(Cancelados_XML) as ''Cancelados_XML'', " + Environment.NewLine;
                MYSQLCon += " SUM(Cancelados_Metadatos) as ''Cancelados_Metadatos'', " + Environment.NewLine;
                MYSQLCon += " SUM(Cancelados_XML) -SUM(Cancelados_Metadatos) ''Dif_Cancelados'' " + Environment.NewLine;
                MYSQLCon += "  " + Environment.NewLine;
                MYSQLCon += " FROM #TEMPMTVSSAT " + Environment.NewLine;
                MYSQLCon += "  " + Environment.NewLine;
                // Grouping by ANIO keeps the same month of different years apart, which GetInfo
                // does not do.
                MYSQLCon += " GROUP BY  ANIO,MES,TIPO " + Environment.NewLine;
                MYSQLCon += " ORDER BY ANIO,MES,TIPO " + Environment.NewLine;
                MYSQLCon += " ' " + Environment.NewLine;
                MYSQLCon += "  " + Environment.NewLine;
                MYSQLCon += " ) " + Environment.NewLine;
                return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(MYSQLCon, CONFIG.SystemConnectionString, 999);
            }
            catch (Exception Ex)
            {
                // The method-name prefix shows where the error came from once the export handler
                // wraps it again.
                throw new Exception(" GetReport_anio: " + Ex.Message);
            }
        }

        #region SplashScreen
        //*****************************************************************************
        //  Nombre	    : MessageToSplash
        //  Descripcion : Muestra un mensaje en texto "Espere..." 
        //                  en el Splash Forma por lo que mientras dure en ejecutarse 
        //                  el proceso no se podr utilizar dicho formulario
        //*****************************************************************************
        private void MessageToSplash(string _caption, string _description)
        {

            // Every call after the first only updates the caption and description text of the form
            // that is already open.
            try
            {
                // The manager is built on first use only; CloseSplash sets the field back to null
                // so that it gets rebuilt.
                if (splash == null)
                    splash = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(WaitForm1), false, false);

                // Shown only when hidden, so repeated progress messages do not open a second wait
                // form.
                if (!splash.IsSplashFormVisible)
                    splash.ShowWaitForm();
                splash.SetWaitFormCaption(_caption);
                splash.SetWaitFormDescription(_description);
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(
                    string.Format(
                    "MessageToSplash(): {0}", ex.Message));
            }
        }
        //*****************************************************************************
        //  Nombre	    : CloseSplash
        //  Descripcion : Oculta el Splash Forma y lo elimina para que el 
        //                  programa pueda volver a utilizar dicho formulario
        //*****************************************************************************
        private void CloseSplash()
        {
            try
            {
                // Does nothing when no splash exists, for example after a cancelled folder dialog
                // that returns before the first MessageToSplash.
                if (splash != null)
                {
                    if (splash.IsSplashFormVisible)
                        splash.CloseWaitForm();

                    splash.Dispose();
                    // Cleared so the next MessageToSplash creates a new manager instead of reusing
                    // a disposed one.
                    splash = null;
                }
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(
                    string.Format(
                    "CloseSplash(): {0}", ex.Message));
            }
        }
        #endregion

       
        /// <summary>
        /// Switches the process-wide CONFIG to the given project: it loads the project's settings,
        /// rebuilds every connection string and then checks that the system database can be
        /// reached. All errors come back with a VerifySelectProject prefix.
        /// </summary>
        public void VerifySelectProject(string ProjectId)
        {
            try
            {
                CLS_Project ObjProject = new CLS_Project();
                // A ProjectId that is not numeric makes Convert.ToInt32 throw before any lookup.
                CLS_ProjectInfo Project = ObjProject.GetProjectFromSys(Convert.ToInt32(ProjectId));

                // If the local lookup finds nothing, the project is fetched from the SOAP service
                // instead.
                if (Project == null)
                {
                    using (Service proyectos = new Service())
                    {
                        // Both header credentials are decrypted from stored constants and then
                        // encrypted again with Encrypt before they are sent.
                        proyectos.AuthSoapHdValue = new AuthSoapHd();
                        proyectos.AuthSoapHdValue.UserName = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("ENCRYPTED_SERVICE_USERNAME_PLACEHOLDER"));
                        proyectos.AuthSoapHdValue.Password = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("ENCRYPTED_SERVICE_PASSWORD_PLACEHOLDER"));
                        LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.CLS_ProjectInfo _ProjectInfo = proyectos.GetProject(Convert.ToInt32(ProjectId));
                        // A project unknown to both sources stops the run with an error naming the
                        // ProjectId.
                        if (_ProjectInfo == null)
                        {
                            throw new Exception(String.Format("No fue posible encontrar al proyecto [{0}] especificado en el Projects.sys", ProjectId));
                        }
                        else
                        {
                            // Copies the service result into the local info type. IdSerial is set
                            // to 0 and LicenseSerial to an empty string, because the service
                            // result does not supply them.
                            Project = new CLS_ProjectInfo();
                            Project.EstuderDatabase = _ProjectInfo.EstuderDatabsase;
                            Project.PasswordDatabase = _ProjectInfo.PasswordDatabase;
                            Project.EbookDatabase = _ProjectInfo.EbookDatabase;
                            Project.PasswordPassword = _ProjectInfo.PasswordPassword;
                            Project.ConfigurationName = _ProjectInfo.ConfigurationName;
                            Project.PasswordServer = _ProjectInfo.PasswordServer;
                            Project.PasswordUser = _ProjectInfo.PasswordUser;
                            Project.IdSerial = 0;
                            Project.Id = _ProjectInfo.Id;
                            Project.LicenseObjectId = _ProjectInfo.LicenseObjectId;
                            Project.LicenseSerial = string.Empty;
                        }
                    }
                }

                // These are global writes. Every later data call in the process, including
                // GetReport_anio and GetInfo, uses these values until the next switch.
                CONFIG.DbEstuder = Project.EstuderDatabase;
                CONFIG.DbPass = Project.PasswordDatabase;
                CONFIG.DbSystem = Project.EbookDatabase;
                CONFIG.Password = Project.PasswordPassword;
                CONFIG.ProjectName = Project.ConfigurationName;
                CONFIG.Server = Project.PasswordServer;
                CONFIG.Username = Project.PasswordUser;
                CONFIG.LicenseCode = Project.IdSerial.ToString();
                CONFIG.ProjectCode = Project.Id.ToString();
                CONFIG.LicenseObjectId = Project.LicenseObjectId;
                CONFIG.LicenseSerial = Project.LicenseSerial;
                #region cadenas de configuracion

                // A non-empty username selects SQL login strings; otherwise integrated Windows
                // security is used. All three strings point at the same server and differ only in
                // database.
                if (!string.IsNullOrEmpty(CONFIG.Username))
                {
                    CONFIG.SystemConnectionString = String.Format("server={0};uid={1};pwd={2};database={3}",
                                CONFIG.Server.ToString().Trim(),
                                CONFIG.Username.ToString().Trim(),
                                CONFIG.Password.ToString().Trim(),
                                CONFIG.DbSystem.ToString().Trim());

                    CONFIG.PassConnectionString = String.Format("server={0};uid={1};pwd={2};database={3}",
                        CONFIG.Server.ToString().Trim(),
                        CONFIG.Username.ToString().Trim(),
                        CONFIG.Password.ToString().Trim(),
                        CONFIG.DbPass.ToString().Trim());

                    CONFIG.EstuderConnectionString = String.Format("server={0};uid={1};pwd={2};database={3}",
                        CONFIG.Server.ToString().Trim(),
                        CONFIG.Username.ToString().Trim(),
                        CONFIG.Password.ToString().Trim(),
                        CONFIG.DbEstuder.ToString().Trim());
                }
                else
                {
                    CONFIG.SystemConnectionString = String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}",
                        CONFIG.DbSystem.ToString().Trim(),
                        CONFIG.Server.ToString().Trim());
                    CONFIG.PassConnectionString = String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}",
                        CONFIG.DbPass.ToString().Trim(),
                        CONFIG.Server.ToString().Trim());
                    CONFIG.EstuderConnectionString = String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}",
                        CONFIG.DbEstuder.ToString().Trim(),
                        CONFIG.Server.ToString().Trim());
                }

                // Mirrors the new strings into the second set of CONFIG names, so code that reads
                // either set sees the same project.
                CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString;
                CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString;
                CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString;
                CONFIG.CLAVE_SISTEMA = AuditaNET.Properties.Resources.ProgramName;
                #endregion
                // Fails fast if the system database of the new project cannot be reached, so no
                // query runs against a half-switched CONFIG.
                if (!SqlHelper.VerifyDatabaseConnection(CONFIG.SystemConnectionString))
                {
                    throw new Exception(String.Format("No fue posible contectarse al proyecto especificado: {0}", ProjectId));
                }
            }
            catch (Exception ex)
            {
                // Wraps every failure, including the project-not-found and connection errors,
                // under one prefix.
                throw new Exception(String.Format("VerifySelectProject: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Search path: it runs GetInfo only for config rows whose RFC equals the current company's
        /// RFC and shows that RFC's merged table in the grid. It writes no file and fills no error
        /// rows.
        /// </summary>
        private void BuscarSimpleButton_Click(object sender, EventArgs e)
        {
            try
            {
                #region Fechas Busqueda
                CLS_CompaniaBAL CompanyBAL = new CLS_CompaniaBAL();
                // Read before any project switch, so this RFC, taken from the project CONFIG
                // points to at the start, is used both for the row filter and for every query in
                // the loop.
                CLS_CompaniaInfo CompanyInfo = CompanyBAL.GetCompaniaInfo();
                DateTime FhaFin = FhaFinDateEdit.DateTime.Date;
                DateTime FhaIniSAT = FhaIniDateEdit.DateTime.Date;
                TableError = new DataTable();
                crearColumnas();
                List<DateTime> dates = Enumerable.Range(0, Math.Max(0, 1 + FhaFin.Subtract(FhaIniSAT).Days)).Select(incremento => FhaIniSAT.AddDays(incremento)).ToList();

                #endregion

                this.ProyectIdConcentrador = CONFIG.ProjectName;

                string Anioini = FhaIniDateEdit.DateTime.Year.ToString();
                string AnioFin = FhaFinDateEdit.DateTime.Year.ToString();
                string NombreReporte = "Reporte" + System.DateTime.Now.ToString("yyyy-MM-dd") + ".xlsx";
                string DocuPath = "";

                if (isAuto)
                {
                    DocuPath = Application.StartupPath + @"\Temp\" + NombreReporte;
                }
                else
                {

                    FolderBrowserDialog FDB = new FolderBrowserDialog();
                    FDB.ShowDialog();

                    DocuPath = Path.Combine(FDB.SelectedPath, NombreReporte);


                }

                MessageToSplash("Por favor espere...", "");
                bEnableEvents = true;
                this.Cursor = Cursors.WaitCursor;

                CompanyBALConcentrado = new CLS_CompaniaBAL();
                CompanyInfoConcentrado = CompanyBALConcentrado.GetCompaniaInfo();
                #region Obtener o crear XML config
                XLWorkbook wb = null;
                DataSet dsxml = new DataSet("miDataSet");
                MessageToSplash("Por favor espere...", "Obteniendo XML Config");
                string pfilename = Path.Combine(Environment.CurrentDirectory, "MultiEmpresaConfigHUB.xml");
                if (File.Exists(pfilename))
                    dsxml.ReadXml(pfilename);
                else
                {
                    MessageBox.Show("No se encotro el XML config");
                    return;
                }

                DataTable DTConfigMulti = dsxml.Tables[0].Copy();
                // DataTable.Select with an RFC equality filter. Only matching config rows are
                // queried, unlike the export, which walks every row.
                DataRow[] DT2 = DTConfigMulti.Select("RFC = '" + CompanyInfo.Rfc + "'");
                DataTable DT = new DataTable();
                DataSet Rows = new DataSet();
                MessageToSplash("Por favor espere...", "Se encontraron " + DTConfigMulti.Rows.Count.ToString() + " Empresas");
                int contador = 0;
                foreach (DataRow row in DT2)
                {
                    string ProyectId = row["ProjectId"].ToString();
                    string aniocheck = row["Anio"].ToString();
                    int bimestre = 0;
                    contador += 1;
                    // The denominator is the total number of config rows, not the number of
                    // filtered rows. Example: 1 matching row out of 12 shows Consultando 1/12.
                    MessageToSplash("Por favor espere...", "Consultando " + contador.ToString() + "/" + DTConfigMulti.Rows.Count.ToString());
                    if (aniocheck == "FULL" || (Convert.ToInt32(aniocheck) >= Convert.ToInt32(Anioini) && Convert.ToInt32(aniocheck) <= Convert.ToInt32(AnioFin)))
                    {
                        // The switch comes before the semester checks, because those read
                        // CONFIG.ProjectName as set here.
                        VerifySelectProject(ProyectId);
                        bimestre = 3;
                        if (CONFIG.ProjectName.Contains("ENE-JUN"))
                        {
                            bimestre = 1;
                        }
                        if (CONFIG.ProjectName.Contains("JUL-DIC"))
                        {
                            bimestre = 2;
                        }
                        string pRFC = row["RFC"].ToString() == null ? "" : row["RFC"].ToString();


                        // GetInfo groups by month only. Its aliases Mes1, TIPO, CfdiDiario, XML,
                        // Metadatos and Result match the FieldName values of the grid columns.
                        DataTable dt = GetInfo(FhaIniDateEdit.DateTime.ToString("yyyy-MM-dd"), FhaFinDateEdit.DateTime.ToString("yyyy-MM-dd"), CompanyInfo.Rfc, bimestre);
                        if (dt.Rows.Count > 0)
                        {
                            bool existe = false;
                            if (Rows.Tables.Count > 0)
                            {
                                foreach (DataTable dtnew in Rows.Tables)
                                {
                                    if (dtnew.TableName == pRFC)
                                    {
                                        existe = true;
                                    }
                                }
                                if (!existe)
                                {
                                    Rows.Tables.Add(pRFC);
                                }
                            }
                            else
                            {
                                Rows.Tables.Add(pRFC);
                            }

                            Rows.Tables[pRFC].Merge(dt);
                        }
                    }
                }
                // The string indexer returns null when no table has that name, for example when no
                // query returned rows, and the grid is then left empty.
                ResultGridControl.DataSource = Rows.Tables[CompanyInfo.Rfc];
                #endregion
            }
            catch (Exception)
            {
                // Rethrows unchanged; finally still closes the splash.
                throw;
            }
            finally
            {
                CloseSplash();
            }
        }


    }
}
