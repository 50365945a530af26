/*
 * Shared helpers for a desktop module, grouped by concern and holding no instance state, so each
 * method stands alone on a fresh `Funciones`. The book and project helpers turn a stored
 * definition into registered structures and connection strings. `NewConnectionString` chains
 * `ProjectPrincipal`, which tries the local system before a license web service, into an eBook
 * connection string. The date helpers read loosely formatted strings into a `DateTime` or a padded
 * "dd/MM/yyyy" text, falling back to 1 January 1900. The export helpers write
 * `DataTable`/`DataSet` content to .xlsx with ClosedXML, merge header and detail tables, zip a
 * folder, write icon PNGs and open stored documents.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Digitalizador;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Digitalizador;
using LORVAVEX.EVRERA;
using System.Windows.Forms;
using System.Diagnostics;
using LORVAVEX.EVRERA.BusinessLayer;
using System.Xml;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using System.Drawing;
using System.IO;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using Ionic.Zip;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Funciones
{
    /// <summary>
    /// Stateless helper class; `NewConnectionString` creates its own instance to call
    /// `ProjectPrincipal`, so instances are interchangeable.
    /// </summary>
    public class Funciones
    {



        #region Modulos de Negocio

        #region Comunes

        /// <summary>
        /// Merges a module's book definition with the stored one of the same name, verifies it
        /// against the template and registers the result under `AssemblyName`; it returns 0 on
        /// every path that does not throw.
        /// </summary>
        public int VerificarCamposLN(CoreFoundation.eBook.BusinessLayer.CLS_BookStructure AssemblyBookStruct, string AssemblyName,string ConnectionStringNew)
        {
            CoreFoundation.eBook.BusinessLayer.CLS_Book _Book = new CoreFoundation.eBook.BusinessLayer.CLS_Book() { ConnectionString = ConnectionStringNew };
            CoreFoundation.eBook.EntityObjects.CLS_BookInfo BookSource = _Book.GetBook(AssemblyBookStruct.Book.Name);
            // Copied before `Book` may be replaced below, so the module's own mandatory parameters
            // and process survive when a stored book is found.
            CoreFoundation.eBook.EntityObjects.CLS_BookInfo BookOveride = (CoreFoundation.eBook.EntityObjects.CLS_BookInfo)CLS_Reflection.CopyPropertyValues(AssemblyBookStruct.Book);
            // With no stored book, the module's definition is verified as given; otherwise the
            // stored book takes its place and is then patched.
            if (BookSource != null)
                AssemblyBookStruct.Book = BookSource;

            bool BookChanged = false;

            AssemblyBookStruct.Book.IsForModule = true;
            AssemblyBookStruct.Template.TemplateType = global::LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TemplateInfo.eType.eATBookMultiFiliales;
            AssemblyBookStruct.Book.ModuleName = AssemblyName;

            // These two settings always come from the module's definition, never from the stored
            // book.
            AssemblyBookStruct.Book.MandatoryParameters = BookOveride.MandatoryParameters;
            AssemblyBookStruct.Book.MandatoryProcess = BookOveride.MandatoryProcess;

            // The version returned here is what gets registered; `BookChanged` is filled by
            // reference but not read afterwards.
            int BookVersion = _Book.VerifyBookStruct(AssemblyBookStruct.Book, AssemblyBookStruct.Template, ref BookChanged);
            CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AppExtAssemblyBookConfig.RegisterBookStruct(AssemblyName, BookVersion, AssemblyBookStruct);
            return 0;
        }



        /// <summary>
        /// Parses `_strXML` and writes it to `_Path + _FileName`, joined with no separator, so
        /// `_Path` must already end in one.
        /// </summary>
        public void SaveXML(string _FileName, string _Path, string _strXML)
        {
            try
            {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(_strXML);
                doc.PreserveWhitespace = true;
                doc.Save(_Path + _FileName);
            }
            catch (Exception ex)
            {
                // Parse and write failures come out as a plain `Exception` carrying only the
                // original message, so the inner exception type and stack trace are lost.
                throw new Exception("Error Saving Xml. " + ex.Message);
            }
        }

        /// <summary>
        /// Reads a date from free text and never throws: any failure, including a missing year,
        /// returns 1900-01-01.
        /// </summary>
        public DateTime FormatDateStandar(string Fecha)
        {
            try
            {
                // Only the first space-separated token containing "/" or "-" is used as the date;
                // time parts such as "10:00" are skipped.
                string[] Feacha1 = Fecha.Split(Convert.ToChar(" "));
                string  Feacha2 = string.Empty;
                foreach (var Feacha in Feacha1)
                {
                    if (Feacha.Contains("/") | Feacha.Contains("-"))
                    {
                        Feacha2 = Feacha;
                        break;
                    }
                }

                // Splitting on "/" only means a token like "15-03-2020" stays one piece, goes
                // through the loop below and fails in `Convert.ToInt32`, giving 1900-01-01.
                string[] myDate = Feacha2.Split(Convert.ToChar("/"));
                int dia = 0;
                int mes = 0;
                int anio = 0;
                int parte = 0;

                // No date token found: the whole input is read as a bare year, so "2020" becomes
                // 2020-01-01 after the day and month defaults below.
                if ((myDate[0].ToString() == string.Empty || myDate[0].ToString() == "-0001") && myDate.Length == 1)
                {
                    if (Convert.ToInt32(Fecha) > 1900)
                        anio = Convert.ToInt32(Fecha);
                }
                else
                {
                    foreach (var dt in myDate)
                    {
                        // At most four parts are examined; later ones are ignored.
                        if (parte > 3)
                            break;
                        // The first value from 1 to 31 becomes the day; the next value up to 12
                        // becomes the month. For "15/03/2020" this gives day 15, month 3, year
                        // 2020.
                        if (dia == 0 && Convert.ToInt32(dt) <= 31 && Convert.ToInt32(dt) > 0)
                            dia = Convert.ToInt32(dt);
                        else if (mes == 0 && Convert.ToInt32(dt) <= 12 && dia != 0 && parte <= 3)
                            mes = Convert.ToInt32(dt);
                        else if (dia != 0 && mes == 0 && Convert.ToInt32(dt) > 12 && Convert.ToInt32(dt) <= 31 && parte <= 3)
                        {
                            // Handles month-first input: for "03/15/2020" the first part set day
                            // 3, then 15 cannot be a month, so 3 moves to the month and 15 becomes
                            // the day.
                            mes = dia;
                            dia = Convert.ToInt32(dt);
                        }
                        else if (dia != 0 && mes != 0 && Convert.ToInt32(dt) >= 1900 && parte <= 3)
                            anio = Convert.ToInt32(dt);
                        parte++;
                    }
                }


                // Missing day or month defaults to 1, but a missing year leaves `anio` at 0, which
                // the `DateTime` constructor rejects, so the catch returns 1900-01-01.
                if (dia == 0)
                    dia = 1;

                if (mes == 0)
                    mes = 1;

                return new DateTime(anio, mes, dia);
            }
            catch
            {
                return new DateTime(1900, 1, 1);
            }
        }

        /// <summary>
        /// Normalises a date string to zero-padded "dd/MM/yyyy" text, returning "01/01/1900" on any
        /// parse failure. The culture used depends on the application's configured custom date
        /// format.
        /// </summary>
        public string FormatDateStandar2(string iDate)
        {
            String outStr;
            DateTime oDate;
            CultureInfo info;
            try
            {
                String _Date = String.Empty;
                // When the configured format is "dd/MM/yyyy", slashes and backslashes become
                // dashes and the text is parsed as es-ES, day first. For example, "5/3/2021"
                // becomes "5-3-2021", which is output as "05/03/2021".
                if (CLS_DateTime.GetCurrentDateFormatsCustom() == "dd/MM/yyyy")
                {
                    CultureInfo culture = new CultureInfo("es-ES");

                    iDate = iDate.Replace("/", "-");
                    iDate = iDate.Replace("\\", "-");
                    DateTime _oDate = DateTime.Parse(iDate, culture);
                    string dateTimeFormat = "{0}/{1}/{2}";
                    string day;
                    string month;
                    string year;

                    // Values below 10 get a leading "0"; this yields the same text as the "dd" and
                    // "MM" format specifiers.
                    if (_oDate.Day >= 10)
                        day = _oDate.Day.ToString();
                    else
                        day = "0" + _oDate.Day;

                    if (_oDate.Month >= 10)
                        month = _oDate.Month.ToString();
                    else
                        month = "0" + _oDate.Month;


                    year = _oDate.Year.ToString();
                    _Date = String.Format(dateTimeFormat, day, month, year);
                    outStr = _Date;
                }
                else
                {
                    // Any other configured format parses with en-GB, which also reads day before
                    // month.
                    info = new CultureInfo("en-GB");
                    try
                    {
                        oDate = DateTime.Parse(iDate, info);
                        string dateTimeFormat = "{0}/{1}/{2}";
                        string day;
                        string month;
                        string year;

                        if (oDate.Day >= 10)
                            day = oDate.Day.ToString();
                        else
                            day = "0" + oDate.Day;

                        if (oDate.Month >= 10)
                            month = oDate.Month.ToString();
                        else
                            month = "0" + oDate.Month;


                        year = oDate.Year.ToString();
                        _Date = String.Format(dateTimeFormat, day, month, year);
                        outStr = _Date;
                    }
                    catch
                    {
                        outStr = "01/01/1900";
                    }
                }
            }
            catch
            {
                outStr = "01/01/1900";
            }
            return outStr;
        }

        #endregion

        #region Payroll

        /// <summary>
        /// Returns whether a stored procedure with the exact name exists in the database reached by
        /// `ConnectionString`, by querying INFORMATION_SCHEMA.ROUTINES.
        /// </summary>
        public bool VerifyIfStoredExists(string StoredName, string ConnectionString)
        {
            try
            {
                var sb = new System.Text.StringBuilder();

                sb.AppendLine("SELECT CASE WHEN EXISTS (SELECT * FROM INFORMATION_SCHEMA.ROUTINES ");
                // Single quotes are doubled so the name stays inside the SQL literal; a null name
                // becomes an empty string, which matches no routine and yields false.
                sb.AppendLine("WHERE SPECIFIC_NAME = '" + (StoredName ?? string.Empty).Replace("'", "''") + "' ");
                sb.AppendLine("AND ROUTINE_TYPE = 'PROCEDURE') THEN 1 ELSE 0 END");

                // The CASE expression always returns one row with 1 or 0, which converts directly
                // to true or false.
                bool _Test = Convert.ToBoolean(SqlHelper.ExecuteScalar(sb.ToString(), ConnectionString));

                return _Test;
            }
            catch (Exception ex)
            {
                // Query errors are rethrown with the message only, dropping the original type and
                // stack.
                throw new Exception(ex.Message);
            }
        }

        #endregion

        #endregion



        #region CHK_NET

        /// <summary>
        /// Loads the project catalog, returning null rather than an empty list when there are no
        /// projects or loading fails, so callers must test for null.
        /// </summary>
        public List<CLS_ProjectInfo> ProjectsCatalog()
        {
            try
            {
                List<CLS_ProjectInfo> _Projects = new List<CLS_ProjectInfo>();

                _Projects = new CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().DeserializeProjects();

                if (_Projects != null && _Projects.Count > 0)
                    return _Projects;
                else
                    return null;

            }
            catch
            {
                return null;
            }

        }

        /// <summary>
        /// Finds a project by id, first locally and then from the license web service, returning
        /// null when neither has it or any step throws.
        /// </summary>
        public CLS_ProjectInfo ProjectPrincipal(int idProject)
        {
            try
            {
                // A locally found project is returned at once and the web service is not called.
                CLS_ProjectInfo _Project = new CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(idProject);
                
                
                if (_Project != null)
                    return _Project;

                // The service client is disposed when the block ends, whether or not the lookup
                // found a project.
                using (var _Service = new CoreFoundation.MinetraLicenseService.Service())
                {
                    _Service.AuthSoapHdValue = new CoreFoundation.MinetraLicenseService.AuthSoapHd();
                    // Each credential is decrypted with AES256 and then re-encrypted with
                    // `CLS_Encryption.Encrypt` before it goes into the SOAP authentication header.
                    _Service.AuthSoapHdValue.UserName = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("<ENCRYPTED_LICENSE_SERVICE_USER>"));
                    _Service.AuthSoapHdValue.Password = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("<ENCRYPTED_LICENSE_SERVICE_PASSWORD>"));
                    var _ProjectLicense = _Service.GetProject(idProject);

                    if (_ProjectLicense != null)
                    {
                        // Copies the license record's connection fields for each database and its
                        // identity into a local project object.
                        _Project = new CLS_ProjectInfo();
                        _Project = new CLS_ProjectInfo();
                        _Project.EstuderDatabase = _ProjectLicense.EstuderDatabsase;
                        _Project.EstuderServer = _ProjectLicense.EstuderServer;
                        _Project.EstuderPassword = _ProjectLicense.EstuderPassword;
                        _Project.EstuderUser = _ProjectLicense.EstuderUser;
                        _Project.PasswordDatabase = _ProjectLicense.PasswordDatabase;
                        _Project.PasswordServer = _ProjectLicense.PasswordServer;
                        _Project.PasswordPassword = _ProjectLicense.PasswordPassword;
                        _Project.PasswordUser = _ProjectLicense.PasswordUser;
                        _Project.EbookDatabase = _ProjectLicense.EbookDatabase;
                        _Project.EbookServer = _ProjectLicense.EbookServer;
                        _Project.EbookUser = _ProjectLicense.EbookUser;
                        _Project.EbookPassword = _ProjectLicense.EbookPassword;
                        _Project.ConfigurationName = _ProjectLicense.ConfigurationName;
                        // A project obtained from the service has no serial: `IdSerial` is 0 and
                        // `LicenseSerial` is empty.
                        _Project.IdSerial = 0;
                        _Project.Id = _ProjectLicense.Id;
                        _Project.LicenseObjectId = _ProjectLicense.LicenseObjectId;
                        _Project.LicenseSerial = string.Empty;
                    }
                }
                return _Project;

            }
            catch
            {
                return null;

            }




        }


        /// <summary>
        /// Builds the eBook database connection string for a project from only its Ebook server,
        /// database, user and password fields.
        /// </summary>
        public string NewConnectionString(int IdProject)
        {




            var oPrj = new CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
            Funciones _Funciones = new Funciones();
            // A null project from ProjectPrincipal is reported with the project id.
            CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo _Project = _Funciones.ProjectPrincipal(IdProject);
            if (_Project == null)
                throw new InvalidOperationException("No se pudo obtener el proyecto " + IdProject + ".");

            CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo DatabaseConnectionInfo = new CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo();

            DatabaseConnectionInfo.Server = _Project.EbookServer;
            DatabaseConnectionInfo.Database = _Project.EbookDatabase;
            DatabaseConnectionInfo.UserName = _Project.EbookUser;
            DatabaseConnectionInfo.Password = _Project.EbookPassword;

            var _ConnectionString = new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection().GetConnectionString(DatabaseConnectionInfo);
            return _ConnectionString;
        }


        #endregion


        #region Export Excel

        /// <summary>
        /// Writes one table to an .xlsx file at `FileName` as a single worksheet, rethrowing errors
        /// with the message only.
        /// </summary>
        public void ExportExcelXLSX(DataTable dt, string FileName)
        {
            try
            {
                var wb = new ClosedXML.Excel.XLWorkbook();
                DataTable dtResult = dt;
                // `dtResult` is the same object as `dt`, so the caller's table is renamed to
                // "Principal"; the worksheet takes this name.
                dtResult.TableName = "Principal";
                wb.Worksheets.Add(dtResult);             

                wb.SaveAs(FileName);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }

        }
        /// <summary>
        /// Builds a two-column Id/Proyecto table for selection lists. A null or empty list gives
        /// the columns with no rows.
        /// </summary>
        public DataTable ProjectsToDataTable(List<CLS_ProjectInfo> Projects)
        {


            DataTable tb = new DataTable("dtProjects");

            tb.Columns.Add(new DataColumn() { ColumnName = "Id", DataType = typeof(Int32) });
            tb.Columns.Add(new DataColumn() { ColumnName = "Proyecto", DataType = typeof(string) });

            if (Projects != null)
            {
                if (Projects.Count > 0)
                {
                    // A non-empty list gets an extra first row with Id 0, "Verificar Licencia";
                    // two projects therefore produce three rows.
                    DataRow rw = tb.NewRow();
                    rw["Id"] = 0;
                    rw["Proyecto"] = "Verificar Licencia";
                    tb.Rows.Add(rw);

                    foreach (CLS_ProjectInfo item in Projects)
                    {
                        rw = tb.NewRow();
                        rw["Id"] = item.Id;
                        rw["Proyecto"] = item.ConfigurationName;
                        tb.Rows.Add(rw);
                    }

                }

            }

            return tb;
        }

        /// <summary>
        /// Writes a 16×16 icon as a PNG under the application's Resources/Icons folder and returns
        /// the file path. The folder is created if it is missing.
        /// </summary>
        public string GetResourceIcon_Path(string btnIcon)
        {
            try
            {

                // Joined with the system's separator: Save hands the path to GDI+, which MONO_IOMAP does not map.
                string _Path = Path.Combine(Application.StartupPath, "Resources", "Icons");
                DateTime dt = DateTime.Now;
                // The file name is `btnIcon`, a dash and the time to the minute in
                // "dd-MM-yyyy-HH-mm", so repeated calls for the same icon within one minute write
                // to the same file.
                string _Name = btnIcon + "-" + dt.ToString("dd-MM-yyyy-HH-mm") + ".png";
                string pathString = Path.Combine(_Path, _Name);
                if (!System.IO.Directory.Exists(_Path))
                    System.IO.Directory.CreateDirectory(_Path);

                Bitmap icono = null;

                // Case labels require the eReportes members to be string constants. The installer's
                // buttons ask for their .ico names (blank placeholders). Any other btnIcon leaves
                // icono null, so Save throws and the error is rethrown.
                switch (btnIcon)
                {
                    case "IEBook.ico":
                    case "KEYBOARD.ico":
                    case "STORAGE.ico":
                    case "SHARP.ico":
                    case "HARMONY.ico":
                        icono = new Bitmap(16, 16);
                        break;
                    case eReportes.R_Sistema_Resumen:
                        icono = global::LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Funciones.Iconos.SistemaResumen();
                        break;
                    case eReportes.Pagos:
                        icono = (Bitmap)DevExpress.Images.ImageResourceCache.Default.GetImage("images/chart/chartspiediagram_16x16.png");
                        break;
                    case eReportes.Entes_Sin_Tercero:
                        icono = global::LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Funciones.Iconos.EntesSinTercero();
                        break;
                    case eReportes.R_Sistema_Detallado:
                        icono = (Bitmap)DevExpress.Images.ImageResourceCache.Default.GetImage("images/reporting/filter_16x16.png");
                        break;
                    case eReportes.Reporte_Consulta:
                        icono = (Bitmap)DevExpress.Images.ImageResourceCache.Default.GetImage("images/people/schedule2_16x16.png");
                        break;
                    case eReportes.Sin_Digitalizar:
                        icono = global::LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Funciones.Iconos.SinDigitalizar();
                        break;
                }

                // Errors from here and from creating the folder come out as a plain `Exception`
                // carrying only the original message.
                icono.Save(pathString);

                return pathString;
            }

            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }

        }




        /// <summary>
        /// Exports every table in `dsXls` to one workbook, one sheet per table named after it. It
        /// returns false without writing when the data, path or name is missing or the name is
        /// blank.
        /// </summary>
        public bool ExportarExcel(DataSet dsXls, string Path, string FileName)
        {
            try
            {
                if (dsXls != null && Path != null && FileName != null && FileName.Trim() != string.Empty)
                {
                    ClosedXML.Excel.XLWorkbook wb = new ClosedXML.Excel.XLWorkbook();

                    foreach (DataTable dt in dsXls.Tables)
                    {
                        var ws = wb.Worksheets.Add(dt.TableName);

                        ws.Range(1, 1, 1, dt.Columns.Count);

                        // Each table is inserted at A1 as an Excel table with its header row, then
                        // the column widths are fitted to the content.
                        ws.Cell(1, 1).InsertTable(dt);
                        ws.Columns().AdjustToContents();
                    }

                    // The path goes through `mod_path_` before the file name and the ".xlsx"
                    // extension are appended.
                    var _test = LORVAVEX.EVRERA.Funciones.mod_path_(Path) + FileName + ".xlsx";

                    wb.SaveAs(_test);


                    return true;
                }

                else
                    return false;
            }
            catch (Exception ex)
            {
                throw new Exception("Exportar Excel: " + ex.Message);
            }


        }

        /// <summary>
        /// Writes one worksheet per supplier table, each merged with the same-named invoice table,
        /// and returns false without writing when an input is missing or the name is blank.
        /// </summary>
        public bool ExportExcelDetails(DataSet DsProveedores, DataSet DsFacturas, string Path, string FileName, string Modulo)
        {
            try
            {
                if (DsProveedores != null && DsFacturas != null && Path != null && FileName != null && FileName.Trim() != string.Empty)
                {
                    DataTable dtResult = new DataTable();
                    DataTable dtProveedor = new DataTable();
                    DataTable dtTemp = DsProveedores.Tables[0].Clone();
                    DataTable _dttmp = new DataTable();
                    ClosedXML.Excel.XLWorkbook wb = new ClosedXML.Excel.XLWorkbook();


                    foreach (DataTable dtP in DsProveedores.Tables)
                    {
                        string dtName = dtP.TableName;

                        var ws = wb.Worksheets.Add(dtName);
                        // Suppliers join invoices on RFC = Prov_RFC. `DsFacturas` must contain a
                        // table with the same name as each supplier table, or the merge throws.
                        _dttmp = ToCombinedatatable(dtP, "RFC", DsFacturas.Tables[dtName], "Prov_RFC");

                        int filasModulo = 0;

                        if (_dttmp.Rows.Count > 0)
                        {
                            // When any merged rows have `AP_MODULO` equal to the upper-cased
                            // module name, only those rows are exported; otherwise the whole
                            // merged table is exported. Quotes are doubled for the filter
                            // expression.
                            DataRow[] filaCorporativo = _dttmp.Select("AP_MODULO = '" + Modulo.ToUpper().Replace("'", "''") + "'");
                            filasModulo = filaCorporativo.Length;
                            if (filasModulo > 0)
                            {
                                dtResult = filaCorporativo.CopyToDataTable();
                                // The merged table must contain a "RowError" column: `Remove`
                                // throws when the column is absent, and the whole export then
                                // fails with "Error: ".
                                dtResult.Columns.Remove("RowError");
                            }
                            else
                            {
                                dtResult = _dttmp.Copy();
                                dtResult.Columns.Remove("RowError");
                            }
                        }
                        else
                        {
                            dtResult = _dttmp.Copy();
                            dtResult.Columns.Remove("RowError");
                        }

                        if (filasModulo > 0)
                            ws.Cell(1, 1).InsertTable(dtResult);
                        else
                            ws.Cell(1, 1).InsertTable(dtResult);

                        dtResult.Clear();
                        dtTemp.Clear();
                        ws.Columns().AdjustToContents();

                        // The reset to an empty clone does not affect what was exported; the next
                        // iteration replaces `dtResult` before it is used.
                        dtResult = _dttmp.Clone();
                    }

                    var _test = LORVAVEX.EVRERA.Funciones.mod_path_(Path) + FileName + ".xlsx";

                    wb.SaveAs(_test);


                    return true;
                }

                else
                    return false;
            }
            catch (Exception ex)
            {
                throw new Exception("Error: " + ex.Message);
            }


        }

        /// <summary>
        /// Zips the whole `Path` directory into a file in the same directory and returns the zip
        /// file's path.
        /// </summary>
        public string ComprimirXLSX(string FullName, string Path)
        {
            try
            {
                // ".xlsx" is replaced before ".xls": "Report.xlsx" becomes "Report.zip". In the
                // other order it would become "Report.zipx".
                string _zipName = System.IO.Path.Combine(Path, FullName.Replace(".xlsx", ".zip").Replace(".xls",".zip"));
                using (ZipFile zip = new ZipFile())
                {
                    zip.AddDirectory(Path);
                    zip.Save(_zipName ?? string.Empty);
                }
                return _zipName;
            }
            catch (Exception ex)
            {
                throw new Exception("Error: " + ex.Message);
            }
        }

        /// <summary>
        /// Left-joins `TableHeader` rows to `TableDetail` rows on `HeaderField` = `FieldDetail`.
        /// The result has every header column followed by the detail columns whose names are not
        /// header columns.
        /// </summary>
        public DataTable ToCombinedatatable(DataTable TableHeader, string HeaderField, DataTable TableDetail, string FieldDetail)
        {

            try
            {
                DataTable dtResult = new DataTable();
                DataTable dtDetail = new DataTable();
                dtResult = TableHeader.Clone();

                // New column objects are created because a `DataColumn` cannot belong to two
                // tables; detail columns named like header columns are left out.
                dtResult.Columns.AddRange(
                        TableDetail.Columns.OfType<DataColumn>()
                                           .Select(c => new DataColumn(c.ColumnName, c.DataType, c.Expression, c.ColumnMapping))
                                           .Where(c => !dtResult.Columns.Contains(c.ColumnName))
                                           .ToArray());

                // Collected first and removed afterwards because a collection cannot be changed
                // while it is being enumerated.
                List<DataColumn> duplicatedColumns = new List<DataColumn>();
                foreach (DataColumn dc in TableDetail.Columns)
                {
                    if (TableHeader.Columns.Contains(dc.ColumnName))
                    {
                        duplicatedColumns.Add(dc);
                    }
                }

                foreach (DataColumn dc in duplicatedColumns)
                {
                    // This changes the caller's `TableDetail`. `FieldDetail` must not share a name
                    // with a header column, or the join below cannot read it.
                    TableDetail.Columns.Remove(dc);
                }

                dtDetail = TableDetail.Copy();


                // Each header row is paired with each matching detail row, so a header with three
                // matches gives three rows. A header with no match gets the empty values of a
                // fresh detail row and still appears once.
                foreach (var row in
                TableHeader.AsEnumerable()
                       .GroupJoin(TableDetail.AsEnumerable(),
                                  c => c[HeaderField],
                                  o => o[FieldDetail],
                                  (c, o) => new { c, o })
                       .SelectMany(x => x.o.DefaultIfEmpty(), (co, o) => new { co.c, o })
                       .Select(s => s.c.ItemArray.Concat(s.o == null ?
                                                dtDetail.NewRow().ItemArray :
                                                s.o.ItemArray.Where(o => !s.c.ItemArray.Equals(o))
                                                ).ToArray()))
                {
                    // Each values array lines up with `dtResult`'s columns, header values first
                    // and then the remaining detail values.
                    dtResult.Rows.Add(row);
                }

                return dtResult;
            }
            catch (Exception ex)
            {
                throw new Exception("Error al Combinar Tablas: " + ex.Message);
            }
        }  

        #endregion

        #region Abrir Documento PDF
        /// <summary>
        /// Fetches a stored document by id, writes it under Resources\Documentos next to the
        /// executable and opens it with the system. Errors are shown in a warning box, not thrown.
        /// </summary>
        public void OpenDocumentFile(int DocumentoId)
        {
            System.Diagnostics.Process _Process = new System.Diagnostics.Process();
            try
            {
                var _Digitalizador = new CLS_Digitalizador_BAL();

                CLS_Digitalizador_Info _DigitalizadorInfo = _Digitalizador.GetEntityObject(DocumentoId);
                
                if (_DigitalizadorInfo != null)
                {
                    
                    string dir = Path.Combine(Application.StartupPath, "Resources\\Documentos");
                    
                    var _filename = _DigitalizadorInfo.FileName;
                    var _type = _DigitalizadorInfo.FileType;
                    // The name is `FileName_yyyyMMddhhmmss.FileType`, built with a literal
                    // backslash, so each call normally writes a new file.
                    string file = string.Format(@"{0}\{1}_{2}.{3}", dir, _filename, DateTime.Now.ToString("yyyyMMddhhmmss"), _type);

                    if (System.IO.File.Exists(file))
                    {
                        System.IO.File.Delete(file);
                    }
                  
                    if (!string.IsNullOrEmpty(file))
                    {
                        System.IO.DirectoryInfo dirInfo = new System.IO.DirectoryInfo(dir);
                        if (!dirInfo.Exists)
                        {
                            dirInfo.Create();
                        }
                       
                        // The bytes are loaded from the database by `FileDataId`. When none come
                        // back, nothing is written or opened.
                        byte[] _FileData = _Digitalizador.GetDocumentFileFromDb(_DigitalizadorInfo.FileDataId);

                        if (_FileData != null)
                        {
                            CLS_FileAccess.WriteFile(file, _FileData);
                            // The written path itself is started, so the system opens it with the
                            // application registered for the file type, working in the documents
                            // folder.
                            ProcessStartInfo startInfo = new ProcessStartInfo(file);
                            startInfo.WorkingDirectory = dir;
                            _Process.StartInfo = startInfo;

                            _Process.Start();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("Error al Abrir Documento PDF: " + ex.Message
                                ,"Open File"
                                , MessageBoxButtons.OK
                                , MessageBoxIcon.Warning);
            }
            finally
            {
                // Disposing the `Process` object here releases only the handle; a viewer that has
                // already started keeps running.
                _Process.Dispose();
            }
        }
        #endregion
    }
}
