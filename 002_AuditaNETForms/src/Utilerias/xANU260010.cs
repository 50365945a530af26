/*
 * Exports a multi-company reconciliation workbook. A ribbon click, or Load in automatic mode,
 * reads the date range, picks the output path and loads a company list from an XML file. For each
 * company whose year fits the range, VerifySelectProject repoints the global CONFIG at its
 * project, and GetReport_anio then counts documents per month from three sources. Rows whose
 * Result is not OKK are copied into TableError, and all rows merge into one DataTable per RFC.
 * Each table becomes a ClosedXML worksheet, and the file is saved, optionally emailed with
 * TableError as an HTML table, and opened in Excel.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Windows.Forms;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using DevExpress.XtraSplashScreen;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using ClosedXML.Excel;
using System.IO;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using System.Security.Principal;
using System.Runtime.InteropServices;
using System.Security;
using System.ServiceModel;


namespace AuditaNET.Forms.Utilerias
{
    public partial class xANU260010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /* CLASES PARA MULTIEMPRESA */
        private CLS_CompaniaBAL CompanyBALConcentrado;
        /// <summary>
        /// Filled once per export, before the company loop, from the project that is active when
        /// the run starts. It therefore reflects the starting project rather than any company that
        /// VerifySelectProject switches to inside the loop.
        /// </summary>
        private CLS_CompaniaInfo CompanyInfoConcentrado;

        /// <summary>
        /// Collects one row per non-OKK result across all companies. It is rebuilt on every click
        /// and gets its five string columns from crearColumnas; SendEmailReport later reads it to
        /// build the HTML body of the message.
        /// </summary>
        private DataTable TableError;

        /// <summary>
        /// Created lazily by MessageToSplash and disposed and reset to null by CloseSplash, so each
        /// export run shows a fresh wait form.
        /// </summary>
        private SplashScreenManager splash;

        /// <summary>
        /// Keeps CONFIG.ProjectName as it was before the loop, because VerifySelectProject
        /// overwrites CONFIG.ProjectName for every company it processes.
        /// </summary>
        private string ProyectIdConcentrador;
        /// <summary>
        /// Path of the saved workbook, handed to openfile in the finally block. It is reset to null
        /// at the start of each run and stays null when no worksheet was written or the run stops
        /// early.
        /// </summary>
        private string _FileName;

        /// <summary>
        /// When true, the report is emailed even if the checkbox on the form is unticked; either
        /// one is enough.
        /// </summary>
        public bool SendEmail { get; set; }

        /// <summary>
        /// Automatic mode: Load copies FechaInicio and FechaFin into the editors and clicks the
        /// export button. The file then goes to the Temp folder under the startup path without a
        /// folder dialog, and the form closes itself once the export finishes.
        /// </summary>
        public bool isAuto { get; set; }

        /// <summary>
        /// Read only by Load when isAuto is true, so it must be set before the form loads.
        /// </summary>
        public DateTime FechaInicio { get; set; }

        /// <summary>
        /// End of the range in automatic mode; like FechaInicio, it is read only at Load.
        /// </summary>
        public DateTime FechaFin { get; set; }



        /// <summary>
        /// Only builds the designer controls; the default dates and automatic mode are applied
        /// later, in xANU260010_Load.
        /// </summary>
        public xANU260010()
        {
            InitializeComponent();
        }



        /// <summary>
        /// Runs the whole export. Every early return and every exception still pass through the
        /// finally block, which closes the wait form, then either closes the form (automatic mode)
        /// or shows the completion message, and then tries to open _FileName.
        /// </summary>
        private void barButtonItem1_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {

            try
            {
                // Only the date parts are kept, so a time of day left in the editors does not
                // change the day count below.
                var FhaFinSAT = FhaFinDateEdit.DateTime.Date;
                var FhaIniSAT = FhaIniDateEdit.DateTime.Date;

                _FileName = null;
                // A new table is created on each run because crearColumnas adds columns by fixed
                // name, and Columns.Add would throw on a table that already has them.
                TableError = new DataTable();
                crearColumnas();

                // One entry per calendar day, counting both ends: the 1st to the 3rd of a month
                // gives Range(0, 3), which is three dates. Math.Max clamps a negative span, when
                // the end is before the start, to an empty list.
                var allDates = Enumerable.Range(0, Math.Max(0, 1 + FhaFinSAT.Subtract(FhaIniSAT).Days)).Select(offset => FhaIniSAT.AddDays(offset)).ToList();
                ProyectIdConcentrador = CONFIG.ProjectName;
                // The start and end years bound which XML rows get processed; a range that crosses
                // a year end yields two different strings here.
                string currentYear = FhaIniDateEdit.DateTime.Year.ToString();
                string currentYearEnd = FhaFinDateEdit.DateTime.Year.ToString();


                // The name carries only today's date, so two runs on the same day into the same
                // folder target the same file.
                string newFilename = "Reporte" + DateTime.Now.ToString("yyyy-MM-dd") + ".xlsx";
                string fullPathstring = "";


                if (isAuto)
                {
                    fullPathstring = Application.StartupPath + "\\Temp\\" + newFilename;
                }
                else
                {
                    FolderBrowserDialog CopyFile = new FolderBrowserDialog();
                    if (CopyFile.ShowDialog() != DialogResult.OK)
                    {
                        // Cancelling returns before any work is done, but the finally block still
                        // runs. The completion message is shown, and openfile receives a null
                        // name, whose failure the try around that call absorbs.
                        return;
                    }
                    fullPathstring = Path.Combine(CopyFile.SelectedPath, newFilename);
                }



                // The first call creates and shows the wait form; later calls only change its
                // caption and description.
                MessageToSplash("Por favor espere...", "");


                bEnableEvents = true;

                this.Cursor = Cursors.WaitCursor;



                /* CONSULTAR RFC CONCENTRADORA O EMPRESA PADRE */
                CompanyBALConcentrado = new CLS_CompaniaBAL();
                CompanyInfoConcentrado = CompanyBALConcentrado.GetCompaniaInfo();


                XLWorkbook Worbook = null;
                var DataSetMulti = new DataSet("miDataSet");
                MessageToSplash("Por favor espere...", "Obteniendo XML Config");

                // Resolved against the process working directory, not the startup path, so where
                // the file must sit depends on the directory the application is launched from.
                string RutaXML = Path.Combine(System.Environment.CurrentDirectory, "MultiEmpresaConfigHUB.xml");

                if (File.Exists(RutaXML))
                {
                    // ReadXml infers the tables from the file. The loop below takes the first
                    // table and expects it to have ProjectId, Anio and RFC columns.
                    DataSetMulti.ReadXml(RutaXML);
                }
                else
                {
                    // Returning here also passes through the finally block, just as the cancel
                    // case does.
                    MessageBox.Show("No se encotro el XML config");
                    return;
                }


                /* Tablas para uso de insersion de registros */
                DataTable dtMultiEmpresa = DataSetMulti.Tables[0].Copy();
                DataTable _dtNewTable = new DataTable();
                // Holds one DataTable per RFC, each named by that RFC; every table becomes a
                // worksheet, in the order the tables were added.
                DataSet dsXls = new DataSet();

                MessageToSplash("Por favor espere...", "Se encontraron " + dtMultiEmpresa.Rows.Count.ToString() + " Empresas");


                // 1-based position shown in the wait form, for example 3/10 for the third of ten
                // companies. Rows skipped by the year test are counted too.
                var contador = 0;
                foreach (DataRow foo in dtMultiEmpresa.Rows)
                {

                    string ProjectId = foo["ProjectId"].ToString();
                    string AnioReal = foo["Anio"].ToString();

                    // Written before VerifySelectProject, so the log file name uses the Username
                    // and ProjectCode of whichever project CONFIG held last. That is the starting
                    // project for the first row and the previous company's project for every later
                    // row.
                    saveLog(AnioReal.ToString()+"_"+ProjectId.ToString(), "info");
                    var semestre = 0;
                    contador++;
                    MessageToSplash("Por favor espere...", "Consultando " + contador.ToString()+"/"+dtMultiEmpresa.Rows.Count.ToString());

                    // A row is processed when Anio is FULL or falls within the selected years: for
                    // 2023 to 2024, rows with 2023 or 2024 pass and 2022 is skipped. Any other
                    // non-numeric Anio makes Convert.ToInt32 throw, which ends the whole run
                    // through the catch.
                    if ((AnioReal == "FULL" || (Convert.ToInt32(AnioReal) >= Convert.ToInt32(currentYear) && Convert.ToInt32(AnioReal) <= Convert.ToInt32(currentYearEnd))))
                    {

                        // Repoints the global CONFIG, including ProjectName and
                        // SystemConnectionString, at this company's project. The semestre tests,
                        // GetCompaniaInfo and the query below all depend on that switch having
                        // happened.
                        VerifySelectProject(ProjectId);
                        // 3 is the default, and the SQL maps it to months 1 to 12. A project name
                        // containing ENE-JUN gives 1 (months 1 to 6), and JUL-DIC gives 2 (months
                        // 7 to 12). If a name contains both, the second test wins and the value is
                        // 2.
                        semestre = 3;
                                                 
                        if (LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectName.Contains("ENE-JUN"))
                        {
                            semestre = 1;
                        }

                        if (LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectName.Contains("JUL-DIC"))
                        {
                            semestre = 2;
                        }

                        string newRFC = foo["RFC"].ToString() ?? "";
                        var NewCompanyBAL = new CLS_CompaniaBAL();
                        // Read after the switch, so it returns the company of the project just
                        // selected. Its Rfc, not the RFC from the XML row, is what the query
                        // filters on.
                        var newCompanyInfo = NewCompanyBAL.GetCompaniaInfo();
                                               

                        // The yyyy-MM-dd pattern has no culture-dependent separators, so the
                        // strings fed into the SQL date comparisons look the same on every locale.
                        DataTable _dt = GetReport_anio(FhaIniDateEdit.DateTime.ToString("yyyy-MM-dd"), FhaFinDateEdit.DateTime.ToString("yyyy-MM-dd"), newCompanyInfo.Rfc,semestre, AnioReal.ToString());

                        if (_dt.Rows.Count > 0)
                        {
                            // Error rows keep the RFC from the XML row but take year, month name,
                            // type and message from the query columns ANIO, Mes1, TIPO and Result.
                            DataRow[] foundRows = _dt.Select("Result <> 'OKK'");

                            if (foundRows.Count() > 0)
                            {

                                foreach (DataRow row in foundRows)
                                {
                                    var Row = TableError.NewRow();
                                    Row["RFC"] = foo["RFC"].ToString();
                                    Row["Anio"] = row["ANIO"].ToString();
                                    Row["Mensaje"] = row["Result"].ToString();
                                    Row["Mes"] = row["Mes1"].ToString();
                                    Row["Tipo"] = row["TIPO"].ToString();
                                    TableError.Rows.Add(Row);
                                }
                            }


                            // Several XML rows can share an RFC, for instance one row per year.
                            // The name check makes them all land in the same table, and therefore
                            // on the same worksheet.
                            bool exists = false;

                            if (dsXls.Tables.Count > 0)
                            {

                                foreach (DataTable item in dsXls.Tables)
                                {
                                    if (item.TableName == newRFC)
                                    {
                                        exists = true;
                                    }
                                }

                                if (!exists)
                                {
                                    dsXls.Tables.Add(newRFC);
                                }


                            }
                            else
                            {
                                dsXls.Tables.Add(newRFC);
                            }
                            // Merge copies both the schema and the rows of _dt into the RFC's
                            // table, so the first merge supplies the columns and later merges
                            // append rows.
                            dsXls.Tables[newRFC].Merge(_dt);

                        }

                        


                    }

                    
                }

             

                // Built even when no table exists. In that case it has no worksheets, and the
                // checks below skip both saving and email.
                Worbook = new XLWorkbook();

                foreach (DataTable dt in dsXls.Tables)
                {

                    // The worksheet is named after the RFC table, so each RFC gets exactly one
                    // sheet.
                    var worksheet = Worbook.Worksheets.Add(dt.TableName.ToString());
                    var worksheetCell = 1;
                    // Row 1 holds the RFC as a title over the merged range A1:E1, row 2 holds the
                    // column names, and data starts on row 3. A table with two rows therefore
                    // fills rows 3 and 4.
                    worksheet.Range("A1:E1").Merge();
                    worksheet.Cell(1, 1).Value = dt.TableName;

                    foreach (DataColumn column in dt.Columns)
                    {
                        worksheet.Cell(2, worksheetCell).Value = column.ColumnName;
                        worksheetCell++;
                    }

                    var worksheetRow = 3;
                    foreach (DataRow row in dt.Rows)
                    {
                        worksheetCell = 1;
                        for (int i = 0; i < row.ItemArray.Length; i++)
                        {
                            // FromObject builds the cell value from the boxed DataTable value, so
                            // the value types carry over into the cells instead of everything
                            // becoming text.
                            worksheet.Cell(worksheetRow, worksheetCell).Value = XLCellValue.FromObject(row.ItemArray[i]);
                            worksheetCell++;
                            
                        }
                        worksheetRow++;
                    }

                    // Column widths are sized only after all rows are written, so they fit the
                    // widest content in each column.
                    worksheet.Columns().AdjustToContents();

                }

              
                // When no company returned rows the file is never written, so no email is sent
                // and openfile is given no path.
                if (Worbook.Worksheets.Count > 0)
                {
                    // SaveAs needs the target folder to exist already; in automatic mode that is
                    // the Temp folder under the startup path.
                    Worbook.SaveAs(fullPathstring);
                }
                              


                


                // Email goes out when either the SendEmail property or the checkbox is set, and
                // only when a file was actually saved.
                if ((SendEmail || EnviarCorreocheckEdit.Checked) && Worbook.Worksheets.Count > 0)
                {
                    MessageToSplash("Por favor espere...", "Enviando Correo");
                    SendEmailReport(fullPathstring);
                    _FileName = fullPathstring;
                }

                // Final value for openfile: the saved path, or null when nothing was written.
                _FileName = Worbook.Worksheets.Count > 0 ? fullPathstring : null;


            }
            catch (Exception ex)
            {
                // Rethrows as a new Exception that carries only the message text; the finally
                // block runs before it leaves the method.
                throw new Exception(ex.Message);

            }
            finally
            {
                // Closed first so the wait form is gone before any message box appears or the form
                // closes.
                CloseSplash();

                if (isAuto)
                {
                    // In automatic mode the form closes itself, and openfile below is still
                    // attempted afterwards.
                    this.Close();
                }
                else
                {
                    MessageBox.Show("ProcesoFinalizo");
                   
                }

                try
                {
                    // Any failure to open the file, including a null name after an early return,
                    // is absorbed here. Otherwise it could replace an exception that is already
                    // leaving the try block.
                    openfile(_FileName);

                }
                catch (Exception ex)
                {

                }
                this.Cursor = Cursors.Default;
            }

        }


        /// <summary>
        /// Creates the COM object registered under the given CLSID, casts it to the Excel interop
        /// Application, makes it visible, and opens the file with every optional argument left as
        /// Type.Missing. Nothing here closes or releases the application, so the workbook stays
        /// open for the user. Failures are rethrown to the caller.
        /// </summary>
        static void openfile(string fileName)
        {
            try
            {
                string filename = fileName;
                Type typeApp = Type.GetTypeFromCLSID(new Guid("00024500-0000-0000-C000-000000000046"));



                var app = (Microsoft.Office.Interop.Excel.Application)Activator.CreateInstance(typeApp);

                app.Visible = true;

                Microsoft.Office.Interop.Excel.Workbooks workbooks = app.Workbooks;
                Microsoft.Office.Interop.Excel.Workbook workbook = workbooks.Open(filename,
                                                                Type.Missing,
                                                                Type.Missing,
                                                                Type.Missing,
                                                                Type.Missing,
                                                                Type.Missing,
                                                                Type.Missing,
                                                                Type.Missing,
                                                                Type.Missing,
                                                                Type.Missing,
                                                                Type.Missing,
                                                                Type.Missing,
                                                                Type.Missing,
                                                                Type.Missing,
                                                                Type.Missing);
            }
            catch (Exception)
            {

                throw;
            }

        }

        /// <summary>
        /// Appends one line to a daily file under Temp, relative to the working directory: the
        /// timestamp, the type in brackets, then the message. With Username u and ProjectCode 7 the
        /// name is Temp/Log-u-7- followed by the yyyyMMdd date, so each new day starts a new file.
        /// </summary>
        public void saveLog(string Message, string type)
        {
            try
            {
                // Placeholder {0} is the date but comes last in the name, after {1}, the user, and
                // {2}, the project code.
                string LOGFile = string.Format("Temp/Log-{1}-{2}-{0}.txt",
                    DateTime.Now.ToString("yyyyMMdd"),
                    CONFIG.Username,
                    CONFIG.ProjectCode);

                if (!Directory.Exists("Temp"))
                    Directory.CreateDirectory("Temp");

                // Creating the file and disposing the stream at once only ensures the file exists
                // before AppendText opens it for writing.
                if (!File.Exists(LOGFile))
                    File.Create(LOGFile).Dispose();

                StreamWriter myFile = File.AppendText(LOGFile);
                myFile.Write(string.Format("{0} [{1}]:{2}", DateTime.Now, type, Message));
                myFile.WriteLine();
                myFile.Flush();
                myFile.Close();
            }
            catch (Exception) { /* prohibido entrar en loop */ }
        }



        /// <summary>
        /// Adds the five columns, all typed as string by default, that the error loop and
        /// SendEmailReport address by name. On a table that already has them, Columns.Add throws
        /// DuplicateNameException, which is rethrown.
        /// </summary>
        private void crearColumnas()
        {
            try
            {
                TableError.Columns.Add("RFC");
                TableError.Columns.Add("Anio");
                TableError.Columns.Add("Mensaje");
                TableError.Columns.Add("Mes");
                TableError.Columns.Add("Tipo");
            }
            catch (Exception)
            {

                throw;
            }
        }

        /// <summary>
        /// Emails the saved workbook as the only attachment. It uses the SMTP server, port, login,
        /// password and SSL flag from the client configuration, and the recipient list is split
        /// from a fixed string. The body is a fixed sentence, followed by an HTML table of
        /// TableError when that table has rows.
        /// </summary>
        private void SendEmailReport(string FileName)
        {
            try
            {
                var ClientConfigBAL = new CLS_ClientConfiguration();
                CLS_EstuderConfigurationInfo config = ClientConfigBAL.GetConfig();
                CLS_EstuderConfigurationInfo eStuderconfig = config;
                var NewCompaniaBAL = new CLS_CompaniaBAL();
                CLS_CompaniaInfo newCompaniaInfo;
                var fileNames = new List<string>();
                fileNames.Add(FileName);


                newCompaniaInfo = NewCompaniaBAL.GetCompaniaInfo();

                System.Collections.Generic.List<string> To = new System.Collections.Generic.List<string>();
                System.Collections.Generic.List<string> CC = new System.Collections.Generic.List<string>();


                string StrCopy = "reportes1@correo.example;reportes2@correo.example;reportes3@correo.example";

               

                var strTO = "";
                var strBody = "";
                // Splitting on semicolons and skipping empty pieces means a trailing or doubled
                // semicolon adds no blank address.
                string[] words = StrCopy.Split(';');

                foreach (string word in words)
                {
                    if (!string.IsNullOrEmpty(word))
                    {
                        CC.Add(word);
                    }
                   
                }
                
                



                // With no error rows, strBody stays empty and the message carries only the fixed
                // sentence.
                if (TableError.Rows.Count > 0)
                {
                    strBody = "<table width=\"1000\" border=\"1\" >";
                    strBody += "<tbody>";
                    strBody += "<tr style=\"height: 36px;\">";
                    strBody += "<td style=\"text-align: center;\"><b>RFC</b></td>";
                    strBody += "<td style=\"text-align: center;\"><b>Anio</b></td>";
                    strBody += "<td style=\"text-align: center;\"><b>Mes</b></td>";
                    strBody += "<td style=\"text-align: center;\"><b>Tipo de Comprobante</b></td>";
                    strBody += "<td style=\"text-align: center;\"><b>Mensaje</b></td>";
                    strBody += "</tr>";



                    // strTO holds the HTML data rows, not recipients; once the loop ends it is
                    // placed between the header row and the closing tags, with cells in the order
                    // RFC, Anio, Mes, Tipo, Mensaje.
                    foreach (DataRow item in TableError.Rows)
                    {
                        strTO += "<tr>";
                        strTO += string.Format("<td style=\"text-align: center;\"><b>{0}</b></td>", item["RFC"]);
                        strTO += string.Format("<td style=\"text-align: center;\"><b>{0}</b></td>", item["Anio"]);
                        strTO += string.Format("<td style=\"text-align: center;\"><b>{0}</b></td>", item["Mes"]);
                        strTO += string.Format("<td style=\"text-align: center;\"><b>{0}</b></td>", item["Tipo"]);
                        strTO += string.Format("<td style=\"text-align: center;\"><b>{0}</b></td>", item["Mensaje"]);
                        strTO += "</tr>";
                    }
                    strBody = strBody + strTO + " </tbody> </table> ";
                }




                string strhead = "Reporte Trible Check Talvatec";
                string strbody = "Se Genero Reporte de General de Cuadre de Empresas.";


                // SmtpLogin is passed twice, in the fourth-from-server login position and again as
                // the fifth argument. The list built from StrCopy goes in the seventh position,
                // and SmtpSSL comes last.
                CLS_Email.SendEmailMessage(
                     eStuderconfig.SmtpServer,
                     eStuderconfig.SmtpPort,
                     eStuderconfig.SmtpLogin,
                     eStuderconfig.SmtpPass,
                     eStuderconfig.SmtpLogin,
                     "Verificación de Bitacora",
                     CC,
                     strhead,
                     strbody + strBody,
                     false,
                     true,
                     fileNames,
                     eStuderconfig.SmtpSSL);



            }
            catch (Exception)
            {

                throw;
            }
        }
        



        /// <summary>
        /// Builds one T-SQL batch that counts documents from three sources for the given RFC and
        /// date range, per month and per EMITIDOS or RECIBIDOS, and returns the grouped totals with
        /// their differences. Unlike GetReport_anio, it has no year column, no year filter, no
        /// status counts and no Result column.
        /// </summary>
        private DataTable GetInfo(string fhaINI, string fhaFIN, string RFC,int semestre)
        {
            try
            {


                string query = "declare @FhaIni varchar(50),@Fhafin varchar(50),@RFC varchar(50),@book nvarchar(50),@tipo nvarchar,@bookCompany nvarchar(50) ,@filtro nvarchar(50) ,@semestre int " + Environment.NewLine;
                query += " Set @FhaIni = '" + fhaINI + "'" + Environment.NewLine;
                query += " set @Fhafin = '" + fhaFIN + "'" + Environment.NewLine;
                // The RFC sits inside two nested string literals: the outer set statement, and the
                // EXEC text where it is spliced between tripled quotes. Each quote is therefore
                // doubled twice: O'X is sent as O''''X, is stored in @RFC as O''X, and reaches the
                // dynamic query as O'X.
                query += " set @RFC ='" + (RFC ?? "").Replace("'", "''''") + "' " + Environment.NewLine;
                query += string.Format(" set @semestre = {0} {1}",semestre,Environment.NewLine);

                // @filtro is spliced as text after month(...). Semestre 1 produces month(x)
                // between 1 and 6, 2 produces between 7 and 12, and any other value produces
                // between 1 and 12.
                query += " set @filtro = case @semestre when 1 then ' between 1 and 6' when 2 then ' between 7 and 12' else ' between 1 and 12' end " + Environment.NewLine;

                query += " " + Environment.NewLine;
                // @book is the key of the SAT_CFDI_Diario block. The dynamic SQL reads the table
                // named dbenc followed by that key, and because that table name is only known at
                // run time, the rest of the batch has to run through EXEC.
                query += " select @book = CVE_BLOQ from dbconf_bloq where DES_BLOQ like 'SAT_CFDI_Diario'" + Environment.NewLine;
                // Everything from here to the closing parenthesis is one N'...' literal, so every
                // quote meant for the dynamic SQL is written doubled. The temp table #TEMPMTVSSAT
                // exists only inside that EXEC, which is why the final SELECT over it is part of
                // the same string.
                query += " EXEC(N'SELECT x.*" + Environment.NewLine;

                query += " INTO #TEMPMTVSSAT " + Environment.NewLine;
                query += " FROM ( " + Environment.NewLine;
                // Each branch fills one of three count columns: CantidadMD from the diary table,
                // cantidad from gMaestrasat, and cantidadDMD from dbmetadatos. The other two
                // columns get empty-string placeholders, which SQL Server converts to 0 when the
                // union resolves them against the integer counts.
                query += " select MONTH(M.FECHA ) AS MES , sum(M.Cantidad) as CantidadMD,''''as cantidad ,''''as cantidadDMD,''EMITIDOS''as ''TIPO'' from dbenc'+@book+' M where (Convert(date,M.Fecha)) " + Environment.NewLine;
                query += " between '''+@FhaIni+''' and '''+@Fhafin+''' AND M.TipoComprobante = 0 AND NUM_DOC >0 and month(M.FECHA) '+@filtro+'" + Environment.NewLine;
                query += " GROUP BY MONTH(M.FECHA ) " + Environment.NewLine;
                query += " union " + Environment.NewLine;

                // Only rows with a 36-character UUIDSAT count as XML documents, and emitted ones
                // are matched on RFCEmisorSAT with its spaces trimmed.
                query += " select MONTH(FechaFacturacionSAT ) AS MES , ''''as CantidadMD, count(num_doc) as cantidad,''''as cantidadDMD,''EMITIDOS''as ''TIPO'' from gMaestrasat where NUM_DOC>0 and" + Environment.NewLine;
                query += " (Convert(date,FechaFacturacionSAT)) between '''+@FhaIni+''' and '''+@Fhafin+''' and LEN(UUIDSAT) = 36 and month(FechaFacturacionSAT) '+@filtro+'" + Environment.NewLine;
                query += " and ltrim(rtrim(RFCEmisorSAT)) = '''+@RFC+''' AND NUM_DOC >0 " + Environment.NewLine;
                query += " GROUP BY MONTH(FechaFacturacionSAT ) " + Environment.NewLine;
                query += " UNION " + Environment.NewLine;

                query += " select MONTH(M.FECHA ) AS MES , sum(M.Cantidad) as CantidadMD,''''as cantidad ,''''as cantidadDMD,''RECIBIDOS''as ''TIPO''from dbenc'+@book+' M where (Convert(date,M.Fecha))" + Environment.NewLine;
                query += " between '''+@FhaIni+''' and '''+@Fhafin+''' AND M.TipoComprobante = 1 AND NUM_DOC >0 and month(M.FECHA) '+@filtro+'" + Environment.NewLine;
                query += " GROUP BY MONTH(M.FECHA ) " + Environment.NewLine;
                query += " union " + Environment.NewLine;

                // Received documents require the RFC as receptor and exclude any that the same RFC
                // also emitted, so a self-issued document counts only under EMITIDOS.
                query += " select MONTH(FechaFacturacionSAT ) AS MES , ''''as CantidadMD, count(num_doc) as cantidad ,''''as cantidadDMD,''RECIBIDOS''as ''TIPO'' from gMaestrasat where NUM_DOC>0and" + Environment.NewLine;
                query += " (Convert(date,FechaFacturacionSAT)) between '''+@FhaIni+''' and '''+@Fhafin+''' and LEN(UUIDSAT) = 36 and month(FechaFacturacionSAT) '+@filtro+' " + Environment.NewLine;
                query += " AND ltrim(rtrim(RFCReceptorSAT)) = '''+@RFC+''' and ltrim(rtrim(RFCEmisorSAT)) <> '''+@RFC+''' AND NUM_DOC >0 " + Environment.NewLine;
                query += " GROUP BY MONTH(FechaFacturacionSAT ) " + Environment.NewLine;
                query += " union " + Environment.NewLine;


                // Metadata counts distinct UUIDs, so repeated rows for one document count once.
                query += " select MONTH(fechaemision ) AS MES , ''''as CantidadMD, ''''as cantidad,count(Distinct(UUID)) as cantidadDMD,''EMITIDOS''as ''TIPO'' from dbmetadatos where " + Environment.NewLine;
                query += " (Convert(date,fechaemision)) between '''+@FhaIni+''' and '''+@Fhafin+''' and month(fechaemision) '+@filtro+' " + Environment.NewLine;
                query += " and ltrim(rtrim(RFCEmisor)) = '''+@RFC+''' " + Environment.NewLine;

                query = query + " GROUP BY MONTH(fechaemision ) ";
                query = query + " union ";
                query += " select MONTH(fechaemision ) AS MES , ''''as CantidadMD, '''' as cantidad ,count(Distinct(UUID)) as cantidadDMD,''RECIBIDOS''as ''TIPO'' from dbmetadatos where " + Environment.NewLine;
                query += " (Convert(date,fechaemision)) between '''+@FhaIni+''' and '''+@Fhafin+''' and month(fechaemision) '+@filtro+' " + Environment.NewLine;
                query += " AND ltrim(rtrim(RFCReceptor)) = '''+@RFC+''' and ltrim(rtrim(RFCEmisor)) <> '''+@RFC+''' " + Environment.NewLine;
                query += " GROUP BY MONTH(fechaemision ) " + Environment.NewLine;
                query += " )x " + Environment.NewLine;
                query += " " + Environment.NewLine;

                // Month numbers become Spanish month names in Mes1. MES stays the grouping and
                // ordering key, so the rows sort by calendar month rather than alphabetically.
                query += " SELECT case MES " +
                " when 1 " +
                " then ''Enero''" +
                " when 2" +
                " then ''Febrero''" +
                " when 3" +
                " then ''Marzo''" +
                " when 4" +
                " then ''Abril''" +
                " when 5" +
                " then ''Mayo''" +
                " when 6" +
                " then ''Junio''" +
                " when 7" +
                " then ''Julio''" +
                " when 8" +
                " then ''Agosto''" +
                " when 9" +
                " then ''Septiembre''" +
                " when 10" +
                " then ''Octubre'' " +
                " when 11" +
                " then ''Noviembre''" +
                " when 12" +
                " then ''Diciembre'' end as ''Mes1'',TIPO, "+ Environment.NewLine;
                // Three differences compare the sources pairwise. For CfdiDiario 10, XML 8 and
                // Metadatos 9 they come out as 1, -2 and -1.
                query += " SUM(CantidadMD)AS ''CfdiDiario'',SUM(cantidad)AS ''XML'',sum(cantidadDMD ) as ''Metadatos''  , "+ Environment.NewLine;
                query += " SUM(CantidadMD)-sum(cantidadDMD ) AS ''DIFERENCIA METADATOS'', " + Environment.NewLine;
                query += " SUM(cantidad)-SUM(CantidadMD) AS''DIFERECIA XML DIARIO'', "+ Environment.NewLine;
                query += " SUM(cantidad)-SUM(cantidadDMD) AS''DIFERECIA XML METADATOS'' " + Environment.NewLine;
                query += " FROM #TEMPMTVSSAT " + Environment.NewLine;
                query += " ";
                query += " GROUP BY MES,TIPO " + Environment.NewLine;
                query += " ORDER BY MES,TIPO " + Environment.NewLine;
                query += " ' " + Environment.NewLine;
                query += " " + Environment.NewLine;
                query += " ) " + Environment.NewLine;

                // The batch runs against CONFIG.SystemConnectionString, so it reads whichever
                // project VerifySelectProject selected last.
                return SqlHelper.ExecuteDatatable(query, CONFIG.SystemConnectionString, 999);


            }
            catch (Exception ex)
            {

                throw new Exception(ex.Message);
            }

        }


        /// <summary>
        /// Runs the same three-source monthly count as GetInfo, extended with several additions.
        /// The year becomes a column and a grouping key, an optional single-year filter applies,
        /// current and cancelled documents are counted, and a Result text classifies each month.
        /// The export loop keeps the whole table and copies the non-OKK rows into TableError.
        /// </summary>
        private DataTable GetReport_anio(string fhaINI, string fhaFIN, string RFC, int semestre,string anio)
        {
            try
            {

                string query = " declare @FhaIni varchar(50),@Fhafin varchar(50),@RFC varchar(50),@book nvarchar(50),@tipo nvarchar,@bookCompany nvarchar(50),@filtro nvarchar(50) ,@semestre int ,@anioCfdiDiario nvarchar(40),@aniogM nvarchar(40) , @anioM nvarchar(40) , @anio nvarchar(40) " + Environment.NewLine;
                query += " Set @FhaIni = '" + fhaINI + "'" + Environment.NewLine;
                query += " set @Fhafin = '" + fhaFIN + "'" + Environment.NewLine;
                query += " set @RFC ='" + (RFC ?? "").Replace("'", "''''") + "' " + Environment.NewLine;
                // @anio is later concatenated without quotes into the year filters, so a value
                // such as 2024 becomes and Year(M.FECHA) =2024.
                query += " set @anio = '" + anio + "' " + Environment.NewLine;
                // The year filters start empty, so with FULL they add nothing and only the date
                // range limits the rows.
                query += " set @anioCfdiDiario ='' ;set @aniogM ='' ;set @anioM ='' ; " + Environment.NewLine;
                query += string.Format(" set @semestre = {0} {1}", semestre, Environment.NewLine);
                query += "  set @filtro = case @semestre when 1 then ' between 1 and 6' when 2 then ' between 7 and 12' else ' between 1 and 12' end " + Environment.NewLine;
                query += "   " + Environment.NewLine;
                // For a specific year, each source gets its own filter on its own date column,
                // because the three tables name their date columns differently.
                query += "  if\t@anio <>'FULL' \t\tbegin set @anioCfdiDiario =' and Year(M.FECHA)  ='+@anio+' ' ;\tset @aniogM =' and Year(FechaFacturacionSAT ) ='+@anio+' '\t;set @anioM =' and Year(fechaemision ) ='+@anio+' ' end " + Environment.NewLine;
                query += "  " + Environment.NewLine;
                query += " select @book = CVE_BLOQ from dbconf_bloq with(nolock) where DES_BLOQ like 'SAT_CFDI_Diario' " + Environment.NewLine;
                query += " exec(N'SELECT x.* " + Environment.NewLine;
                query += " INTO #TEMPMTVSSAT " + Environment.NewLine;
                query += " FROM ( " + Environment.NewLine;
                // The diary branches report zero for all four status columns. Only the XML
                // branches fill Vigentes_XML and Cancelados_XML, from CanceladoSAT 0 or 1, and
                // only the metadata branches fill the metadata pair, from Estatus 1 or 0.
                query += " select MONTH(M.FECHA ) AS MES , isnull( sum(M.Cantidad),0) as CantidadMD,''''as cantidad ,''''as cantidadDMD,''EMITIDOS''as ''TIPO'',Year(M.FECHA ) AS ANIO ,0 as ''Vigentes_XML'',0as ''Vigentes_Metadatos'',0 as ''Cancelados_XML'',0as ''Cancelados_Metadatos''  from dbenc'+@book+' M with(nolock) where (Convert(date,M.Fecha)) " + Environment.NewLine;
                query += " between '''+@FhaIni+''' and '''+@Fhafin+''' AND M.TipoComprobante = 0 AND NUM_DOC >0 and month(M.FECHA) '+@filtro+ @anioCfdiDiario +'   " + Environment.NewLine;

                query += " GROUP BY MONTH(M.FECHA ),Year(M.FECHA )  " + Environment.NewLine;
                query += " union " + Environment.NewLine;

                // COUNT over a CASE with no ELSE counts only the rows where the condition holds,
                // because non-matching rows yield NULL and COUNT skips NULL.
                query += " select MONTH(FechaFacturacionSAT ) AS MES , ''''as CantidadMD, count(num_doc) as cantidad,''''as cantidadDMD,''EMITIDOS''as ''TIPO'',Year(FechaFacturacionSAT) AS ANIO,Count (case when CanceladoSAT = 0 then CanceladoSAT end) as ''Vigentes_XML'',0as ''Vigentes_Metadatos'', Count(case when CanceladoSAT = 1 then CanceladoSAT end) as ''Cancelados_XML'',0as ''Cancelados_Metadatos''  from gMaestrasat with(nolock) where NUM_DOC>0and " + Environment.NewLine;
                query += " (Convert(date,FechaFacturacionSAT)) between '''+@FhaIni+''' and '''+@Fhafin+''' and LEN(UUIDSAT) = 36 and month(FechaFacturacionSAT) '+@filtro+@aniogM +'   " + Environment.NewLine;
                query += " and ltrim(rtrim(RFCEmisorSAT)) = '''+@RFC+''' AND NUM_DOC >0 " + Environment.NewLine;
                query += " GROUP BY MONTH(FechaFacturacionSAT ),Year(FechaFacturacionSAT) " + Environment.NewLine;
                query += " UNION " + Environment.NewLine;

                query += " select MONTH(M.FECHA ) AS MES , isnull(sum(M.Cantidad),0) as CantidadMD,''''as cantidad ,''''as cantidadDMD,''RECIBIDOS''as ''TIPO'',Year(M.FECHA ) AS ANIO,0 as ''Vigentes_XML'',0as ''Vigentes_Metadatos'',0 as ''Cancelados_XML'', 0as ''Cancelados_Metadatos''  from dbenc'+@book+' M with(nolock) where (Convert(date,M.Fecha)) " + Environment.NewLine;
                query += " between '''+@FhaIni+''' and '''+@Fhafin+''' AND M.TipoComprobante = 1 AND NUM_DOC >0 and month(M.FECHA) '+@filtro+ @anioCfdiDiario +' " + Environment.NewLine;

                query += " GROUP BY MONTH(M.FECHA ),Year(M.FECHA ) " + Environment.NewLine;
                query += " union " + Environment.NewLine;

                query += " select MONTH(FechaFacturacionSAT ) AS MES , ''''as CantidadMD, isnull(count(num_doc),0) as cantidad ,''''as cantidadDMD,''RECIBIDOS''as ''TIPO'',Year(FechaFacturacionSAT ) AS ANIO,Count (case when CanceladoSAT= 0 then CanceladoSAT end) as ''Vigentes_XML'',0as ''Vigentes_Metadatos'',Count(case when CanceladoSAT = 1 then CanceladoSAT end) as ''Cancelados_XML'',0as ''Cancelados_Metadatos''  from gMaestrasat with(nolock) where NUM_DOC>0 and  " + Environment.NewLine;
                query += " (Convert(date,FechaFacturacionSAT)) between '''+@FhaIni+''' and '''+@Fhafin+''' and LEN(UUIDSAT) = 36 and month(FechaFacturacionSAT) '+@filtro+@aniogM +'    " + Environment.NewLine;
                query += " AND ltrim(rtrim(RFCReceptorSAT)) = '''+@RFC+''' and ltrim(rtrim(RFCEmisorSAT)) <> '''+@RFC+''' AND NUM_DOC >0 " + Environment.NewLine;
                query += " GROUP BY MONTH(FechaFacturacionSAT ),Year(FechaFacturacionSAT ) " + Environment.NewLine;
                query += " union " + Environment.NewLine;

                query += " select MONTH(fechaemision ) AS MES , ''''as CantidadMD, ''''as cantidad,isnull(count(Distinct(UUID)),0) as cantidadDMD,''EMITIDOS''as ''TIPO'',Year(fechaemision ) AS ANIO,0 as ''Vigentes_XML'',COUNT(case when Estatus = 1 then Estatus end) as ''Vigentes_Metadatos'', 0 as ''Cancelados_XML'',COUNT(case when Estatus = 0 then Estatus end) as ''Cancelados_Metadatos'' from dbmetadatos with(nolock) where  " + Environment.NewLine;
                query += " (Convert(date,fechaemision)) between '''+@FhaIni+''' and '''+@Fhafin+'''  and month(fechaemision) '+@filtro+@anioM+'  " + Environment.NewLine;
                query += " and ltrim(rtrim(RFCEmisor)) = '''+@RFC+''' " + Environment.NewLine;
                query += " GROUP BY MONTH(fechaemision ),Year(fechaemision ) " + Environment.NewLine;
                query += " union " + Environment.NewLine;
                query += " select MONTH(fechaemision ) AS MES , ''''as CantidadMD, '''' as cantidad ,isnull(count(Distinct(UUID)),0) as cantidadDMD,''RECIBIDOS''as ''TIPO'',Year(fechaemision ) AS ANIO,0 as ''Vigentes_XML'',COUNT(case when Estatus = 1 then Estatus end) as ''Vigentes_Metadatos'',0 as ''Cancelados_XML'',COUNT(case when Estatus = 0 then Estatus end) as ''Cancelados_Metadatos'' from dbmetadatos with(nolock) where  " + Environment.NewLine;
                query += " (Convert(date,fechaemision)) between '''+@FhaIni+''' and '''+@Fhafin+'''  and month(fechaemision) '+@filtro+@anioM+'  " + Environment.NewLine;
                query += " AND ltrim(rtrim(RFCReceptor)) = '''+@RFC+''' and ltrim(rtrim(RFCEmisor)) <> '''+@RFC+'''  " + Environment.NewLine;
                query += " GROUP BY MONTH(fechaemision ),Year(fechaemision )  " + Environment.NewLine;

                query += " )x " + Environment.NewLine;
                query += "  " + Environment.NewLine;

                // ANIO leads both the select and the grouping, so for a FULL range spanning two
                // years, the same month of each year stays on separate rows.
                query += " SELECT ANIO,case MES " +
                " when 1 " +
                " then ''Enero''" +
                " when 2" +
                " then ''Febrero''" +
                " when 3" +
                " then ''Marzo''" +
                " when 4" +
                " then ''Abril''" +
                " when 5" +
                " then ''Mayo''" +
                " when 6" +
                " then ''Junio''" +
                " when 7" +
                " then ''Julio''" +
                " when 8" +
                " then ''Agosto''" +
                " when 9" +
                " then ''Septiembre''" +
                " when 10" +
                " then ''Octubre'' " +
                " when 11" +
                " then ''Noviembre''" +
                " when 12" +
                " then ''Diciembre'' end as ''Mes1'',TIPO,  " + Environment.NewLine;
                query += " SUM(CantidadMD)AS ''CfdiDiario'', " + Environment.NewLine;
                query += " SUM(cantidad)AS ''XML'', " + Environment.NewLine;
                query += " sum(cantidadDMD ) as ''Metadatos''  , " +
                Environment.NewLine;
                query += " SUM(CantidadMD)-sum(cantidadDMD ) AS ''DIFERENCIA METADATOS'', " + Environment.NewLine;
                query += " SUM(cantidad)-SUM(CantidadMD) AS''DIFERECIA XML DIARIO'', " + Environment.NewLine;
                query += " SUM(cantidad)-SUM(cantidadDMD) AS''DIFERECIA XML METADATOS'', " + Environment.NewLine;
                // The WHEN branches are tested in order, and the first true one wins. CfdiDiario
                // 10, XML 8, Metadatos 8 matches the first branch, 10, 10, 10 reaches OKK, and
                // Metadatos 5, CfdiDiario 5, XML 3 matches the fourth. The export treats rows
                // whose Result differs from OKK as error rows.
                query += " case  " + Environment.NewLine;
                query += " when SUM(CantidadMD) > sum(cantidadDMD )  and SUM(CantidadMD) > SUM(cantidad ) then ''Falda descargar XML  e insertar info en DbMetadatos'' " + Environment.NewLine;
                query += " when  SUM(cantidad) > SUM(CantidadMD) and SUM(cantidad) > sum(cantidadDMD ) then ''Falta descargar Metadatos en CfdiDiaro y en DbMetadatos'' " + Environment.NewLine;
                query += " when sum(cantidadDMD ) >SUM(CantidadMD) and sum(cantidadDMD ) >SUM(cantidad) then ''Falta descargar XML y Actualizar CfdiDiaro'' " + Environment.NewLine;
                query += " when sum(cantidadDMD ) =SUM(CantidadMD) and sum(cantidadDMD ) >SUM(cantidad) then ''Falta descargar XML'' " + Environment.NewLine;
                query += " when sum(cantidadDMD ) = SUM(cantidad) and sum(cantidadDMD ) >SUM(CantidadMD) then ''Falta Actualizar CfdiDiario'' " + Environment.NewLine;
                query += " when SUM(cantidad) =SUM(CantidadMD)and SUM(CantidadMD) > sum(cantidadDMD ) then ''falta insertar informacion en DbMetadatos'' " + Environment.NewLine;
                query += " when  SUM(cantidad) =SUM(CantidadMD)and SUM(CantidadMD)  = sum(cantidadDMD ) then ''OKK'' " + Environment.NewLine;
                query += " when SUM(cantidad) <1 and SUM(CantidadMD) < 1 and sum(cantidadDMD) <1 then ''Error''" + Environment.NewLine;
                query += "  " + Environment.NewLine;
                query += " end as Result, " + Environment.NewLine;
                query += " SUM(Vigentes_XML)as''Vigentes_XML'', " + Environment.NewLine;
                query += " SUM(Vigentes_Metadatos) as ''Vigentes_Metadatos'', " + Environment.NewLine;
                // Dif_Vigentes and Dif_Cancelados subtract the metadata counts from the XML
                // counts; 7 current XML documents and 9 current metadata records give -2.
                query += " SUM(Vigentes_XML) -SUM(Vigentes_Metadatos) as''Dif_Vigentes'', " + Environment.NewLine;
                query += " SUM(Cancelados_XML) as ''Cancelados_XML'', " + Environment.NewLine;
                query += " SUM(Cancelados_Metadatos) as ''Cancelados_Metadatos'', " + Environment.NewLine;
                query += " SUM(Cancelados_XML) -SUM(Cancelados_Metadatos) ''Dif_Cancelados'' " + Environment.NewLine;
                query += "  " + Environment.NewLine;
                query += " FROM #TEMPMTVSSAT " + Environment.NewLine;
                query += "  " + Environment.NewLine;
                query += " GROUP BY  ANIO,MES,TIPO " + Environment.NewLine;
                query += " ORDER BY ANIO,MES,TIPO " + Environment.NewLine;
                query += " ' " + Environment.NewLine;
                query += "  " + Environment.NewLine;
                query += " ) " + Environment.NewLine;

                // Runs on the connection of the project most recently selected through
                // VerifySelectProject.
                return SqlHelper.ExecuteDatatable(query, CONFIG.SystemConnectionString, 999);


            }
            catch (Exception ex)
            {

                // The prefix names this method in the message, which is the only context that
                // survives the caller's own rethrow.
                throw new Exception(" GetReport_anio: "+ex.Message);
            }

        }
        /// <summary>
        /// Shows progress text on the wait form, so callers need no setup. The first call creates
        /// the form bound to this window, and any later call reopens it if it is not visible.
        /// Failures are rethrown with the method name prefixed.
        /// </summary>
        private void MessageToSplash(string _caption, string _description)
        {
            try
            {
                // messages to splash
                if (splash == null)
                    splash = new SplashScreenManager(this, typeof(WaitForm1),
                           false, false);
                if (!splash.IsSplashFormVisible)
                    splash.ShowWaitForm();
                splash.SetWaitFormCaption(_caption);
                splash.SetWaitFormDescription(_description);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("MessageToSplash(): {0}", ex.Message));
            }
        }

        /// <summary>
        /// Closes the wait form if it is shown, then disposes it and clears the field so the next
        /// MessageToSplash builds a new one. When there is no splash, it does nothing.
        /// </summary>
        private void CloseSplash()
        {
            try
            {
                if (splash != null)
                {
                    if (splash.IsSplashFormVisible)
                        splash.CloseWaitForm();
                    splash.Dispose();
                    splash = null;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CloseSplash(): {0}", ex.Message));
            }
        }

        /// <summary>
        /// Makes the given project the active one for the whole process. It loads the project
        /// record and copies its database names, server, credentials and identifiers into the
        /// global CONFIG. It then rebuilds the connection strings and checks that the system
        /// database can be reached. Later queries, log names and GetCompaniaInfo calls all read
        /// these CONFIG values.
        /// </summary>
        public void VerifySelectProject(String ProjectId)
        {
            try
            {
                CLS_Project projectBAL = new CLS_Project();
                // ProjectId must be an integer string; otherwise Convert.ToInt32 throws, and the
                // error is rethrown with this method's prefix.
                LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo myProject = projectBAL.GetProjectFromSys(Convert.ToInt32(ProjectId));

                if (myProject == null)
                {
                    // A project missing from the local list is fetched from the web service. Its
                    // SOAP header carries the user and password, which are decrypted from stored
                    // values with AES256_Decrypt and then encrypted again with Encrypt.
                    using (Service ws = new Service())
                    {
                        ws.AuthSoapHdValue = new AuthSoapHd();
                        ws.AuthSoapHdValue.UserName = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("ENCRYPTED_SERVICE_USER_PLACEHOLDER"));
                        ws.AuthSoapHdValue.Password = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("ENCRYPTED_SERVICE_PASSWORD_PLACEHOLDER"));

                        var proj = ws.GetProject(Convert.ToInt32(ProjectId));
                        if (proj == null)
                        {
                            throw new Exception(string.Format("No fue posible encontrar al proyecto [{0}] especificado en el Projects.sys", ProjectId));
                        }

                        // Only the fields CONFIG needs are copied. The serial becomes 0 and the
                        // license serial becomes empty, so CONFIG.LicenseCode ends up as 0 for
                        // projects fetched this way.
                        myProject = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();
                        myProject.EstuderDatabase = proj.EstuderDatabsase;
                        myProject.PasswordDatabase = proj.PasswordDatabase;
                        myProject.EbookDatabase = proj.EbookDatabase;
                        myProject.PasswordPassword = proj.PasswordPassword;
                        myProject.ConfigurationName = proj.ConfigurationName;
                        myProject.PasswordServer = proj.PasswordServer;
                        myProject.PasswordUser = proj.PasswordUser;
                        myProject.IdSerial = 0;
                        myProject.Id = proj.Id;
                        myProject.LicenseObjectId = proj.LicenseObjectId;
                        myProject.LicenseSerial = String.Empty;
                    }
                }

                // The entity's PasswordServer, PasswordUser and PasswordPassword fields feed
                // CONFIG.Server, Username and Password, which the connection strings below are
                // built from.
                CONFIG.DbEstuder = myProject.EstuderDatabase;
                CONFIG.DbPass = myProject.PasswordDatabase;
                CONFIG.DbSystem = myProject.EbookDatabase;
                CONFIG.Password = myProject.PasswordPassword;
                CONFIG.ProjectName = myProject.ConfigurationName;
                CONFIG.Server = myProject.PasswordServer;
                CONFIG.Username = myProject.PasswordUser;
                CONFIG.LicenseCode = myProject.IdSerial.ToString();
                CONFIG.ProjectCode = myProject.Id.ToString();
                CONFIG.LicenseObjectId = myProject.LicenseObjectId;
                CONFIG.LicenseSerial = myProject.LicenseSerial;

                // A non-empty user selects SQL logins with uid and pwd. An empty user switches all
                // three connection strings to Integrated Security on the same server.
                if (!string.IsNullOrEmpty(CONFIG.Username))
                {
                    CONFIG.SystemConnectionString = string.Format(
                        "server={0};uid={1};pwd={2};database={3}",
                        CONFIG.Server.ToString().Trim(),
                        CONFIG.Username.ToString().Trim(),
                        CONFIG.Password.ToString().Trim(),
                        CONFIG.DbSystem.ToString().Trim());

                    CONFIG.PassConnectionString = string.Format(
                        "server={0};uid={1};pwd={2};database={3}",
                        CONFIG.Server.ToString().Trim(),
                        CONFIG.Username.ToString().Trim(),
                        CONFIG.Password.ToString().Trim(),
                        CONFIG.DbPass.ToString().Trim());

                    CONFIG.EstuderConnectionString = string.Format(
                        "server={0};uid={1};pwd={2};database={3}",
                        CONFIG.Server.ToString().Trim(),
                        CONFIG.Username.ToString().Trim(),
                        CONFIG.Password.ToString().Trim(),
                        CONFIG.DbEstuder.ToString().Trim());
                }
                else
                {
                    CONFIG.SystemConnectionString = string.Format(
                        "Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}",
                        CONFIG.DbSystem.ToString().Trim(),
                        CONFIG.Server.ToString().Trim());

                    CONFIG.PassConnectionString = string.Format(
                        "Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}",
                        CONFIG.DbPass.ToString().Trim(),
                        CONFIG.Server.ToString().Trim());

                    CONFIG.EstuderConnectionString = string.Format(
                        "Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}",
                        CONFIG.DbEstuder.ToString().Trim(),
                        CONFIG.Server.ToString().Trim());
                }

                // The CONN_STRING_ aliases are mapped crosswise: CONN_STRING_SIST gets the Estuder
                // string, and CONN_STRING_BOOK gets the system one.
                CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString;
                CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString;
                CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString;
                CONFIG.CLAVE_SISTEMA = Properties.Resources.ProgramName;

                // Only the system database is tested. A failure here aborts the export run through
                // the caller's catch.
                if (!SqlHelper.VerifyDatabaseConnection(CONFIG.SystemConnectionString))
                {
                    throw new Exception(string.Format("No fue posible contectarse al proyecto especificado: {0}", ProjectId));
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("VerifySelectProject: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Defaults the range to the first day of the current month through today. In automatic
        /// mode it then replaces that range with FechaInicio and FechaFin and clicks the export
        /// button, so the whole export runs during Load and ends by closing the form.
        /// </summary>
        private void xANU260010_Load(object sender, EventArgs e)
        {
            FhaIniDateEdit.DateTime = new DateTime(DateTime.Now.Year, DateTime.Now.Month, 1);
            // The end date is built from year, month and day only, so it carries no time of day.
            FhaFinDateEdit.DateTime = new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day);

            if (isAuto)
            {
                FhaIniDateEdit.DateTime = FechaInicio;
                FhaFinDateEdit.DateTime = FechaFin;

                barButtonItem1.PerformClick();

            }
        }
    }
}
