/*
 * Exports payroll receipt rows for a date range into ClosedXML workbooks, one workbook per
 * calendar month, with one or more worksheets for each day that returns rows. The button handler
 * collects the period, the current company's RFC and a destination folder, then runs
 * ExportToExcelA on a separate thread through CallBack. At each month change the export reads an
 * RFC-to-project map from Temp\empresasConfig.xml under the startup path, picks a project ID from
 * the half-year column and switches the global CONFIG connection strings to that project with
 * VerifySelectProject. When no project is mapped, it falls back to the project that was active
 * when the export began, and it restores that project in finally after the last run.
 */
using ClosedXML.Excel;
using DevExpress.XtraEditors;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using CLS_ProjectInfo = LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo;


namespace AuditaNET.Forms.Talvatec
{
    public partial class xANC740010 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Gets a project ID for the month, year and RFC. When the ID is positive, it loads that
        /// project's settings, writes them into the global CONFIG and returns the eBook (system)
        /// connection string. When getProjectID yields 0 it returns an empty string and leaves
        /// CONFIG untouched. It throws when neither the local project list nor the license service
        /// knows the project, or when the connection test fails.
        /// </summary>
        private string VerifySelectProject(int mes, int anio, string RFC, DataSet dsCompanies)
        {
            int ProjectID = 0;
            string _EbookDatabase = string.Empty;

            ProjectID = getProjectID(mes, anio, RFC, dsCompanies);

            // A zero ID means the map has no project for this RFC and period, and the caller takes
            // the empty return as its cue to fall back.
            if (ProjectID > 0)
            {
                CLS_Project pProject = new CLS_Project();
                // The local project list is tried first, and the license web service is asked only
                // when that lookup returns null.
                CLS_ProjectInfo ProjectSel = pProject.GetProjectFromSys(Convert.ToInt32(ProjectID));

                if (ProjectSel == null)
                {
                    using (Service ServiceLicense = new Service())
                    {
                        // The SOAP header carries the service user and password, each decrypted
                        // from its stored AES256 form and encrypted again with
                        // CLS_Encryption.Encrypt before the call.
                        ServiceLicense.AuthSoapHdValue = new AuthSoapHd();
                        ServiceLicense.AuthSoapHdValue.UserName = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("<ENCRYPTED_LICENSE_SERVICE_USER>"));
                        ServiceLicense.AuthSoapHdValue.Password = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("<ENCRYPTED_LICENSE_SERVICE_PASSWORD>"));
                        LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.CLS_ProjectInfo ProyectSelected = ServiceLicense.GetProject(Convert.ToInt32(ProjectID));

                        if (ProyectSelected == null)
                        {
                            throw new Exception(string.Format("No fue posible encontrar al proyecto [{0}] especificado en el Projects.sys", ProjectID));
                        }
                        // Copies the service record into the local project type. IdSerial and
                        // LicenseSerial are not taken from the service; they are set to 0 and
                        // empty, so CONFIG.LicenseCode becomes "0" on this path.
                        ProjectSel = new CLS_ProjectInfo()
                        {
                            EstuderDatabase = ProyectSelected.EstuderDatabsase,
                            PasswordDatabase = ProyectSelected.PasswordDatabase,
                            EbookDatabase = ProyectSelected.EbookDatabase,
                            PasswordPassword = ProyectSelected.PasswordPassword,
                            ConfigurationName = ProyectSelected.ConfigurationName,
                            PasswordServer = ProyectSelected.PasswordServer,
                            PasswordUser = ProyectSelected.PasswordUser,
                            IdSerial = 0,
                            Id = ProyectSelected.Id,
                            LicenseObjectId = ProyectSelected.LicenseObjectId,
                            LicenseSerial = string.Empty
                        };
                    }
                }

                // Every CONFIG field is global, so from here on all later data access in the
                // program uses this project's server and databases.
                CONFIG.DbEstuder = ProjectSel.EstuderDatabase;
                CONFIG.DbPass = ProjectSel.PasswordDatabase;
                CONFIG.DbSystem = ProjectSel.EbookDatabase;
                CONFIG.Password = ProjectSel.PasswordPassword;
                CONFIG.ProjectName = ProjectSel.ConfigurationName;
                CONFIG.Server = ProjectSel.PasswordServer;
                CONFIG.Username = ProjectSel.PasswordUser;
                CONFIG.LicenseCode = ProjectSel.IdSerial.ToString();
                CONFIG.ProjectCode = ProjectSel.Id.ToString();
                CONFIG.LicenseObjectId = ProjectSel.LicenseObjectId;
                CONFIG.LicenseSerial = ProjectSel.LicenseSerial;

                // A non-empty user name selects SQL authentication with uid and pwd. Otherwise
                // Windows integrated security is used and no password goes into the strings. The
                // three strings share server and credentials and differ only in the database.
                if (!string.IsNullOrEmpty(CONFIG.Username))
                {
                    CONFIG.SystemConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbSystem.ToString().Trim());
                    CONFIG.PassConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbPass.ToString().Trim());
                    CONFIG.EstuderConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbEstuder.ToString().Trim());
                }
                else
                {
                    CONFIG.SystemConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbSystem.ToString().Trim(), CONFIG.Server.ToString().Trim());
                    CONFIG.PassConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbPass.ToString().Trim(), CONFIG.Server.ToString().Trim());
                    CONFIG.EstuderConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbEstuder.ToString().Trim(), CONFIG.Server.ToString().Trim());
                }
                // CONN_STRING_SIST receives the Estuder string and CONN_STRING_BOOK receives the
                // system (eBook) string. Code that reads the CONN_STRING_ names depends on this
                // mapping.
                CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString;
                CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString;
                CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString;
                CONFIG.CLAVE_SISTEMA = Properties.Resources.ProgramName;
                // The return value is assigned before the connection test, but a failed test
                // throws, so a caller never gets back a string that failed the test.
                _EbookDatabase = CONFIG.SystemConnectionString;
                if (!SqlHelper.VerifyDatabaseConnection(CONFIG.SystemConnectionString))
                {
                    throw new Exception(string.Format("No fue posible contectarse al proyecto especificado: {0}", ProjectID));
                }
            }
            return _EbookDatabase;
        }

        /// <summary>
        /// Finds the COMPANIES rows whose RFC matches and reads the project ID from the column for
        /// the half-year of the month. For example, mes 3 reads Semestre1_{anio} and mes 9 reads
        /// Semestre2_{anio}. It returns 0 when the data set is null or has no tables, when the
        /// table, a matching row or the column is missing, or when the cell does not parse as an
        /// integer.
        /// </summary>
        private int getProjectID(int mes, int anio, string RFC, DataSet dsCompanies)
        {
            int ProyectoID = 0;
            if (dsCompanies != null && dsCompanies.Tables.Count > 0)
            {
                if (dsCompanies.Tables.Contains("COMPANIES"))
                {
                    // Single quotes in the RFC are doubled so the value stays a literal inside the
                    // DataTable.Select filter expression, and a null RFC is treated as empty.
                    DataRow[] dr = dsCompanies.Tables["COMPANIES"].Select(string.Format("RFC='{0}'", (RFC ?? string.Empty).Replace("'", "''")));
                    if (dr != null && dr.Count() > 0)
                    {
                        string NewColumn = string.Empty;
                        // Months outside 1 to 12 match no case and leave NewColumn empty.
                        switch (mes)
                        {
                            case 1:
                            case 2:
                            case 3:
                            case 4:
                            case 5:
                            case 6:
                                NewColumn = string.Format("Semestre1_{0}", anio);
                                break;
                            case 7:
                            case 8:
                            case 9:
                            case 10:
                            case 11:
                            case 12:
                                NewColumn = string.Format("Semestre2_{0}", anio);
                                break;
                            default:
                                break;
                        }
                        // Only the first matching row is used when several rows share the RFC.
                        if (dr[0].Table.Columns.Contains(NewColumn))
                        {
                            // A DBNull or empty value in the half-year column leaves the result
                            // at 0.
                            int.TryParse(Convert.ToString(dr[0][NewColumn]), out ProyectoID);
                        }
                    }
                }
            }
            return ProyectoID;
        }

        /// <summary>
        /// Reads an XML file into a new DataSet. When ReadXml throws, it disposes the partly filled
        /// set and returns null instead of passing the exception on, so callers test the result for
        /// null.
        /// </summary>
        private DataSet get_xml_data(string File)
        {
            DataSet _data = null;
            try
            {
                _data = new DataSet();
                _data.ReadXml(File);
            }
            catch (Exception)
            {
                _data.Dispose();
                _data = null;
            }
            finally
            {
            }
            return _data;
        }

        /// <summary>
        /// Does the same project loading as the private overload, but for an explicit project ID
        /// and without a return value. Convert.ToInt32 throws for a non-numeric ID and turns a null
        /// string into 0.
        /// </summary>
        public void VerifySelectProject(string ProjectId)
        {
            CLS_Project pProject = new CLS_Project();
            CLS_ProjectInfo ProjectSel = pProject.GetProjectFromSys(Convert.ToInt32(ProjectId));

            if (ProjectSel == null)
            {
                using (Service ServiceLicense = new Service())
                {
                    ServiceLicense.AuthSoapHdValue = new AuthSoapHd();
                    ServiceLicense.AuthSoapHdValue.UserName = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("<ENCRYPTED_LICENSE_SERVICE_USER>"));
                    ServiceLicense.AuthSoapHdValue.Password = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("<ENCRYPTED_LICENSE_SERVICE_PASSWORD>"));
                    LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.CLS_ProjectInfo ProyectSelected = ServiceLicense.GetProject(Convert.ToInt32(ProjectId));

                    if (ProyectSelected == null)
                    {
                        throw new Exception(string.Format("No fue posible encontrar al proyecto [{0}] especificado en el Projects.sys", ProjectId));
                    }
                    ProjectSel = new CLS_ProjectInfo()
                    {
                        EstuderDatabase = ProyectSelected.EstuderDatabsase,
                        PasswordDatabase = ProyectSelected.PasswordDatabase,
                        EbookDatabase = ProyectSelected.EbookDatabase,
                        PasswordPassword = ProyectSelected.PasswordPassword,
                        ConfigurationName = ProyectSelected.ConfigurationName,
                        PasswordServer = ProyectSelected.PasswordServer,
                        PasswordUser = ProyectSelected.PasswordUser,
                        IdSerial = 0,
                        Id = ProyectSelected.Id,
                        LicenseObjectId = ProyectSelected.LicenseObjectId,
                        LicenseSerial = string.Empty
                    };
                }
            }

            // As in the other overload, these writes replace the global project settings for the
            // whole program.
            CONFIG.DbEstuder = ProjectSel.EstuderDatabase;
            CONFIG.DbPass = ProjectSel.PasswordDatabase;
            CONFIG.DbSystem = ProjectSel.EbookDatabase;
            CONFIG.Password = ProjectSel.PasswordPassword;
            CONFIG.ProjectName = ProjectSel.ConfigurationName;
            CONFIG.Server = ProjectSel.PasswordServer;
            CONFIG.Username = ProjectSel.PasswordUser;
            CONFIG.LicenseCode = ProjectSel.IdSerial.ToString();
            CONFIG.ProjectCode = ProjectSel.Id.ToString();
            CONFIG.LicenseObjectId = ProjectSel.LicenseObjectId;
            CONFIG.LicenseSerial = ProjectSel.LicenseSerial;

            if (!string.IsNullOrEmpty(CONFIG.Username))
            {
                CONFIG.SystemConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbSystem.ToString().Trim());
                CONFIG.PassConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbPass.ToString().Trim());
                CONFIG.EstuderConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbEstuder.ToString().Trim());
            }
            else
            {
                CONFIG.SystemConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbSystem.ToString().Trim(), CONFIG.Server.ToString().Trim());
                CONFIG.PassConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbPass.ToString().Trim(), CONFIG.Server.ToString().Trim());
                CONFIG.EstuderConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbEstuder.ToString().Trim(), CONFIG.Server.ToString().Trim());
            }
            CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString;
            CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString;
            CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString;
            CONFIG.CLAVE_SISTEMA = Properties.Resources.ProgramName;
            // The test runs after CONFIG has already been overwritten, so when it throws, the new
            // settings stay in CONFIG.
            if (!SqlHelper.VerifyDatabaseConnection(CONFIG.SystemConnectionString))
            {
                throw new Exception(string.Format("No fue posible contectarse al proyecto especificado: {0}", ProjectId));
            }
        }

        /// <summary>
        /// Runs only while bEnableEvents is set. It checks the period and the form, reads the
        /// current company's RFC, asks for a destination folder and starts ExportToExcelA on a
        /// separate thread in single mode with FhaPago "1".
        /// </summary>
        private void barButtonItem3_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                try
                {
                    if ((FirstDate.EditValue == null) || (LastDate.EditValue == null))
                    {
                        MessageBox.Show("Debe seleccionar un periodo valido.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }
                    if (FormIsValid())
                    {

                        CLS_CompaniaBAL _CLS_CompaniaBAL = new CLS_CompaniaBAL();
                        CLS_CompaniaInfo _companyObj = new CLS_CompaniaInfo();
                        _companyObj = _CLS_CompaniaBAL.GetCompaniaInfo();
                        string RFC = _companyObj.Rfc;

                        // Cancelling the dialog leaves SelectedPath empty on a new dialog, and the
                        // whitespace check below then skips the export.
                        FolderBrowserDialog dialog_folders = new FolderBrowserDialog();
                        dialog_folders.ShowDialog();

                        // FinalFileName is a folder path at this point: the RFC is a subfolder
                        // under the chosen folder, and ExportToExcelA appends each month's file
                        // name to it.
                        string FinalFileName = Path.Combine(dialog_folders.SelectedPath, RFC);

                        if (!string.IsNullOrWhiteSpace(dialog_folders.SelectedPath))
                        {
                            // The lambda captures these locals rather than the editor controls, so
                            // the worker thread reads plain values.
                            DateTime _F_Inicial = FirstDate.DateTime;
                            DateTime _F_Final = LastDate.DateTime;
                            string EntFed = EntFedbuttonEdit.Text;

                            CallBack.RunMethod(new Thread(() =>
                                               ExportToExcelA(FinalFileName, _F_Inicial, _F_Final, EntFed, "1", RFC)
                                          ));
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Resets the status message, the event flag and the cursor after a failure
                    // here. Failures inside the export itself are reported through CallBack,
                    // because that code runs on the other thread.
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);

                    SetProgramMessage("");

                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Walks the period one day at a time. Each day's payroll rows are fetched by issue date
        /// when FhaEmisionCheckEdit is checked, or by payment date otherwise, and added as
        /// worksheets. A month's workbook is saved on the month's last day or on the period's final
        /// day, but only if it holds a sheet. isMulti, isthelast and numVuelta let a caller chain
        /// several runs, so the loading screen, the finishing events and the file display each
        /// happen once.
        /// </summary>
        public void ExportToExcelA(string FinalFileName, DateTime Fecha_inicial, DateTime fecha_final, string EntFed,
                                                                        string FhaPago, string RFC, bool isMulti = false, bool isthelast = false
                                                                        , int numVuelta = 0) {
            // Saves the project active at entry, so days without a mapped project and the end of
            // the run can return to it.
            string ProyectSelected = CONFIG.ProjectCode;
            try
            {
                // parte is never reset, so split sheets keep numbering across days and months.
                // contador goes back to 0 after every flushed chunk, including the last chunk of
                // each split day.
                int contadorHojas = 0, contador = 0,  filaReco = 1, parte = 1;
                CLS_gMaestraSAT_BAL _gMaestraSATBAL = new CLS_gMaestraSAT_BAL();
                int _tempMes = 0;
                int FilasMostradas = 0;
                string Sist_SelEmpresaActual = string.Empty;
                string _finalName = FinalFileName;
                bool NextFile = true;

                string temp_dir = Application.StartupPath;
                temp_dir = Path.Combine(temp_dir, @"Temp");
                temp_dir = Path.Combine(temp_dir, @"empresasConfig.xml");
                DataSet RFCProyectData = null;
                // Without this file RFCProyectData stays null, no project switch happens per
                // month, and every day uses the entry project.
                if (System.IO.File.Exists(temp_dir))
                {
                    RFCProyectData = get_xml_data(temp_dir);
                }

                XLWorkbook workbook = null;

                for (DateTime _date = Fecha_inicial; _date <= fecha_final; _date = _date.AddDays(1))
                {
                    // The project is resolved again only when the month changes, because the map
                    // gives one project per half-year.
                    if (_tempMes != _date.Month)
                    {
                        if (RFCProyectData != null)
                        {
                            // An exception here, such as an unknown project or a failed
                            // connection, ends the whole export through the outer catch.
                            Sist_SelEmpresaActual = VerifySelectProject(_date.Month, _date.Year, RFC.ToUpper(), RFCProyectData);
                        }
                        _tempMes = _date.Month;
                    }
                    
                    // NextFile starts true and is set again when a month's workbook is saved or
                    // found empty. A new workbook is therefore created on the first day and after
                    // each month boundary.
                    if (NextFile)
                    {
                        if (workbook != null) workbook.Dispose();
                        workbook = new XLWorkbook();
                        FinalFileName = _finalName;
                        // Pads the month to two digits, for example 3 becomes "03".
                        string tempMes = _date.Month.ToString().Length < 2 ? string.Format("0{0}", _date.Month.ToString()) : _date.Month.ToString();

                        // The format places year, padded month, month name, EntFed and a fixed
                        // label in the name. For month 3 this gives "{year}_03-{month
                        // name}_{EntFed}_Recibos de Nómina", to which "_OpcA.xlsx" is added.
                        string nameFile = string.Format("{1}_{4}-{0}_{2}_{3}", GetMonthName(_date.Month), _date.Year, EntFed, "Recibos de Nómina", tempMes);

                        FinalFileName = Path.Combine(FinalFileName, nameFile);
                        FinalFileName = string.Format("{0}_OpcA.xlsx", FinalFileName);
                        contadorHojas = 0;
                        NextFile = false;
                    }

                    // _LastDay is the last calendar day of the current month. For month 4, the
                    // first day of month 5 minus one day gives day 30, and December is set
                    // directly to day 31.
                    DateTime _LastDay = new DateTime(1999, 01, 01);
                    if (_date.Month != 12)
                    {
                        _LastDay = new DateTime(_date.Year, _date.Month + 1, 1).AddDays(-1);
                    }
                    else
                    {
                        _LastDay = new DateTime(_date.Year, _date.Month, 31);
                    }


                    // Falls back to the entry project when the map returned nothing for this month
                    // or was never loaded. Its eBook connection string then marks the month as
                    // resolved.
                    if (string.IsNullOrWhiteSpace(Sist_SelEmpresaActual))
                    {
                        VerifySelectProject(ProyectSelected);
                        Sist_SelEmpresaActual = CONFIG.CONN_STRING_BOOK;
                    }

                    // In a single run the loading screen is raised every day. In a chained run it
                    // is raised only during the run with numVuelta 0.
                    if (numVuelta == 0 || !isMulti)
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING" });
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROGRESS", StrValue = "Nomina - " + _date.Date.Day + "-" + _date.ToString("MMMM") + "-" + _date.Year });

                    DataTable dtRecibosNomina = new DataTable();
                    DataTable dtRecibosNominaTemp = new DataTable();
                    dtRecibosNomina = null;
                    if (CurrentSatellite == SatelliteType.AuditaNET)
                    {
                        CLS_gMaestraSAT_BAL _gMaestraBAL = new CLS_gMaestraSAT_BAL();
                        
                        if (FhaEmisionCheckEdit.Checked)
                        {
                            dtRecibosNomina = _gMaestraBAL.GetNominaSAT(_date, _date, EntFed, "1");
                        } else
                        {
                            dtRecibosNomina = GetNominaSATFhaPago(_date, _date, EntFed, "1");
                        }
                    }
                    if (CurrentSatellite == SatelliteType.Guardata)
                    {
                        m_gMaestraBAL = new CLS_gMaestraBAL();
                    }

                    #region Recibos de Nomina

                    #region creación de hojas

                    
                    // Sheets are built only for AuditaNET. With any other satellite,
                    // dtRecibosNomina stays null and no sheet is added.
                    if (CurrentSatellite == SatelliteType.AuditaNET)
                    {

                        if (dtRecibosNomina != null)
                        {
                            if (dtRecibosNomina.Rows.Count > 0)
                            {
                                dtRecibosNominaTemp = dtRecibosNomina;

                                int limite = 50000;

                                // A day with more than 50000 rows is split into sheets of at most
                                // 50000 rows, each named with a Parte suffix. filaReco counts the
                                // rows seen so the last partial chunk is also written. For
                                // example, 120000 rows give sheets of 50000, 50000 and 20000 rows.
                                if (dtRecibosNomina.Rows.Count > limite)
                                {
                                    DataTable auxDt = dtRecibosNomina.Clone();
                                    filaReco = 1;
                                    dtRecibosNomina.AsEnumerable().ToList().ForEach(dtrow => {
                                        auxDt.ImportRow(dtrow);
                                        if (++contador == limite || filaReco == dtRecibosNomina.Rows.Count)
                                        {
                                            var xd = _date.Day.ToString().Length < 2 ? string.Format("0{0}", _date.Day.ToString()) : _date.Day.ToString();
                                            var yy = _date.Month.ToString().Length < 2 ? string.Format("0{0}", _date.Month.ToString()) : _date.Month.ToString();
                                            auxDt.TableName = string.Format("Fecha {0}-{1}-{2}-Parte{3}", xd, yy, _date.Year, parte);
                                            // The sheet name comes from the table's TableName,
                                            // which is why that name is set just before the table
                                            // is added.
                                            workbook.Worksheets.Add(auxDt);
                                            auxDt = new DataTable();
                                            auxDt = dtRecibosNomina.Clone();
                                            contador = 0;
                                            parte = parte + 1;
                                            contadorHojas++;
                                        }
                                        filaReco = filaReco + 1;
                                    });
                                }
                                else
                                {
                                    var xd = _date.Day.ToString().Length < 2 ? string.Format("0{0}", _date.Day.ToString()) : _date.Day.ToString();
                                    var yy = _date.Month.ToString().Length < 2 ? string.Format("0{0}", _date.Month.ToString()) : _date.Month.ToString();
                                    // For day 5 of month 3 the sheet is named "Fecha
                                    // 05-03-{year}".
                                    dtRecibosNomina.TableName = string.Format("Fecha {0}-{1}-{2}", xd, yy, _date.Year);
                                    workbook.Worksheets.Add(dtRecibosNomina);
                                    contadorHojas++;
                                    dtRecibosNomina = new DataTable();
                                }
                            }
                        }
                    }
                    // When a single run ends with no sheet in the last month, FinalFileName
                    // becomes null, and that null is what ShowFileExport receives in finally.
                    if (contadorHojas == 0 && !isMulti && _date == fecha_final) { FinalFileName = null; }
                    // An empty month is not saved, and the next day starts a new workbook.
                    if (contadorHojas == 0 && (_date.Day == _LastDay.Day || _date == fecha_final) ) {
                        NextFile = true;
                    }

                    // Saves on the last day of the month or of the period, as long as the month
                    // produced at least one sheet.
                    if (contadorHojas != 0 && (_date.Day == _LastDay.Day || _date == fecha_final) ) {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROGRESS2", StrValue = "Guardando información en disco" });
                        workbook.SaveAs(FinalFileName);
                        NextFile = true;
                    }


                    #endregion
                    //limpieza
                    dtRecibosNomina = null;

                    #endregion

                    // A completion message is shown after the final day.
                    if (_date == fecha_final) { System.Windows.Forms.MessageBox.Show("Proceso Finalizado.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information); }
                }
                // Runs only when the loop completes without an exception.
                if (workbook != null) workbook.Dispose();
            }
            catch (Exception ex)
            {
                // Errors are sent to CallBack rather than rethrown because this method runs on a
                // background thread. The days after the failure are skipped.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", StrValue = string.Format("ExportToExcel: {0}", ex.Message) });
            }
            finally
            {
                // Only the last run of a chain, or a single run, sends the finishing events and
                // restores the entry project.
                if(isthelast || !isMulti)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "HIDESPLASH" });
                    // Restores the project that was active before the export, since
                    // VerifySelectProject changes the CONFIG connection strings globally. This
                    // call can itself throw inside finally; its failure is reported as an error.
                    try
                    {
                        VerifySelectProject(ProyectSelected);
                    }
                    catch (Exception ex)
                    {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", StrValue = string.Format("ExportToExcel: {0}", ex.Message) });
                    }
                }
                // The exported file is shown only in single mode.
                if (!isMulti) ShowFileExport(FinalFileName);
            }
        }
    }
}
