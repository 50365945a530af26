/*
 * Loads CFDI voucher data into the form's grid on a worker thread, exports a UUID-filtered voucher
 * list to one or more Excel workbooks, and resolves which project database a company and semester
 * point to. Work started by ExecsimpleButton_Click runs on a thread managed by CallBack, and all
 * grid, timer, progress and error updates go back through CallBack.FireEvent with a StepCustom
 * keyword. The Datos field holds the last loaded table, and the project lookup writes connection
 * data into the shared GLOBAL.CONFIG that later data access reads. Validation works by throwing
 * exceptions whose messages the click handler shows to the user.
 */
#region Using Directives

using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Data.SqlClient;
using System.Windows.Forms;
using System.Linq;

// Base
using LORVAVEX.EVRERA;
using LORVAVEX.MINETRA.WinForms;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;

// BackgroundTask
using LORVAVEX.EVRERA.BackgroundTask;
// Sat
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes;

using DevExpress.Utils.Menu;
using DevExpress.XtraEditors;
using DevExpress.XtraPrinting;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;


using ClosedXML.Excel;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;
using DevExpress.XtraTreeList;
using DevExpress.XtraGrid.Views.Layout;

using BalSAT = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using DevExpress.XtraGrid.Views.Tile;
using System.Xml;
using System.Xml.Linq;
using System.Web.Services;
using System.Security.Cryptography;
using Ionic.Zip;

#endregion


namespace AuditaNET.Forms.Talvatec
{
    public partial class xANC710010 : eBookGeneralRibbonForm
    {
        #region ExportaExcelByFilesAndUUid
        /// <summary>
        /// Writes the vouchers matching the UUIDs in UUIDRIEmemoEdit to workbooks of at most 300000
        /// rows each, saved in the folder passed as FinalFileName. isMulti and isthelast let a
        /// caller run several exports in a row and show the closing message and splash events only
        /// once, on the last call. Errors are reported as an ERROR event rather than thrown.
        /// </summary>
        public void ExportToExcelByFileAndUUID(string FinalFileName, bool isMulti = false, bool isthelast = false, int numVuelta = 0)
        {
            string Projectid = LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode;
            try
            {
                // contador counts rows in the current part, filaReco counts rows across the whole
                // table, and parte numbers the output files starting at 1.
                int contador = 0;
                int filaReco = 1;
                int parte = 1;
                CLS_gMaestraSAT_BAL mGestorEncabezado = new CLS_gMaestraSAT_BAL();
                string sMensaje = string.Empty;
                string _FinalPath = FinalFileName;

                // While true, the next row opens a new workbook and an empty copy of the table's
                // schema.
                bool newFile = true;

                DataTable auxDt = null;
                XLWorkbook workbook = null;
                #region BackgroundTask

                // The loading screen is shown before the database query so the user sees progress
                // while the headers are fetched.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING" });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS", StrValue = "Lista de UUID" });
                #endregion
                DataTable dtComp = new DataTable();
                DataTable dtRecibosNomina = new DataTable();
                // dtComp is set to null so that only the AuditaNET branch can fill it; for
                // Guardata it stays null and the export block below is skipped, leaving only the
                // finally steps.
                dtComp = null;

                if (CurrentSatellite==SatelliteType.AuditaNET)
                {
                    // Each line of the memo holds one UUID; the lines are joined with commas into
                    // the single list the header query takes.
                    string UUIDRI = UUIDRIEmemoEdit.Text.Replace(Environment.NewLine,",");
                    var mBALSAT = new CLS_gMaestraSAT_BAL();
                    dtComp = mBALSAT.GetEncabezadoComprobantesSATByUuid(UUIDRI);
                }
                if (CurrentSatellite == SatelliteType.Guardata)
                {
                    m_gMaestraBAL = new CLS_gMaestraBAL();
                }
                if (dtComp != null && dtComp.Rows.Count > 0)
                {
                    // The names returned are the columns the user left unchecked in gridView2, so
                    // the workbook keeps only the checked columns.
                    string[] strCol = getColumnsRemove();
                    // Remueve Columnas
                    dtRecibosNomina = RemoveColumnByName(strCol, dtComp);

                    //Export to excel
                    int limite = 300000;
                    // Reset before the loop because the finally block reads this member to decide
                    // whether to offer to open the file.
                    TotalArchivosExportXLByUUid = 0;
                    filaReco = 0;

                    // Rows are copied one at a time into auxDt, and the current part is saved
                    // whenever it fills up or the last row is reached.
                    dtRecibosNomina.AsEnumerable().ToList().ForEach(dtrow =>
                    {
                        if (newFile)
                        {
                            // Clone copies only the columns, so each part starts empty with the
                            // same schema as the filtered table.
                            auxDt = dtRecibosNomina.Clone();
                            workbook = new XLWorkbook();
                            // FinalFileName is reset to the folder first, because the previous
                            // part left it holding a full file name or null.
                            FinalFileName = _FinalPath;
                            var name = "ListaUUID_"+ DateTime.Now.ToString("yyyy-MM-dd");
                            FinalFileName = Path.Combine(FinalFileName, name);
                            // The file is named "ListaUUID_" plus the current date as yyyy-MM-dd,
                            // then "_Parte" plus the part number and "_OpcC.xlsx".
                            FinalFileName = $"{FinalFileName}_Parte{parte}_OpcC.xlsx";
                            newFile = false;
                        }

                        auxDt.ImportRow(dtrow);

                        contador++;
                        filaReco++;

                        // A part is flushed when it holds limite rows or when the last row has
                        // been imported. Example with 650000 rows: parts 1 and 2 close at 300000
                        // rows each, and part 3 closes with 50000 rows when filaReco reaches
                        // 650000, so TotalArchivosExportXLByUUid ends at 3.
                        if (contador == limite || (workbook != null && dtRecibosNomina.Rows.Count == filaReco) || (workbook != null && dtRecibosNomina.Rows.Count == 0))
                        {
                            // The table name carries the date and the part number and is set just
                            // before the table is added as a worksheet.
                            auxDt.TableName = $"Fecha {DateTime.Now.ToString("yyyy,MM,dd")}-Parte{parte}";
                            workbook.Worksheets.Add(auxDt);
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS2", StrValue = "Guardando información en disco" });
                            workbook.SaveAs(FinalFileName);
                            // The workbook is disposed after each save, and newFile makes the next
                            // row start a fresh one.
                            workbook.Dispose();
                            newFile = true;
                            auxDt = null;
                            contador = 0;
                            parte++;
                            TotalArchivosExportXLByUUid++;
                            // Only the path of the final part survives the loop, and that path is
                            // what ShowFileExport receives.
                            if (dtRecibosNomina.Rows.Count != filaReco)
                                FinalFileName = null;
                        }
                    });

                    // The completion message appears for a single export or for the last call of a
                    // series.
                    if (isthelast || !isMulti)
                    {
                        MessageBox.Show(String.Format("Proceso Finalizado."), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure, including a null table from the column-removal step, is reported
                // through an ERROR event.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = string.Format("ExportToExcel: {0}", ex.Message) });
            }
            finally
            {
                // FINISHED and HIDESPLASH are held back on the earlier calls of a series so the
                // loading screen stays visible between them.
                if (isthelast || !isMulti)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "HIDESPLASH" });
                }
                try
                {
                    // The open-file prompt appears only for a single export that produced exactly
                    // one workbook; a split export of several parts ends without the prompt.
                    if (!isMulti && TotalArchivosExportXLByUUid == 1)
                        ShowFileExport(FinalFileName);
                }
                catch (Exception ex)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = string.Format("ExportToExcel: {0}", ex.Message) });
                }
            }
        }

        /// <summary>
        /// Removes the named columns from the given table in place and returns that same table, or
        /// null after showing the error if removal throws.
        /// </summary>
        private System.Data.DataTable RemoveColumnByName(string[] columnNames, System.Data.DataTable DtToRemove)
        {
            try
            {
                DataColumnCollection columns = DtToRemove.Columns;

                foreach (var columnName in columnNames)
                {
                    // A name that is not in the table is skipped, and so is a column that
                    // DataColumnCollection.CanRemove refuses, for example one still used by a
                    // constraint or an expression.
                    if (columns.Contains(columnName))
                        if (columns.CanRemove(columns[columnName]))
                            columns.Remove(columnName);
                }

                return DtToRemove;
            }
            catch (Exception ex)
            {
                // The error is shown to the user here, and the caller receives null instead of an
                // exception.
                MessageBox.Show(ex.Message + " No se actualizo información.", "", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return null;
            }
        }

        /// <summary>
        /// Builds the list of columns to drop from the rows of gridView2 whose check-mark selection
        /// is off, reading each row's "Columna" cell.
        /// </summary>
        private string[] getColumnsRemove()
        {
            try
            {
                List<string> _columns = new List<string>();
                int i = 0;
                for (i = 0; i < gridView2.DataRowCount; i++)
                {
                    // Selected rows are the columns to keep, so only unselected rows are
                    // collected.
                    if (!TempGridCheckMarkSelection2.IsRowSelected(i))
                    {
                        // A row whose "Columna" cell is null makes ToString throw, which lands in
                        // the catch and returns null.
                        _columns.Add(gridView2.GetRowCellValue(i, gridView2.Columns["Columna"]).ToString());
                    }
                }
                return _columns.ToArray();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + " No se actualizo información.", "", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return null;
            }
        }

        /// <summary>
        /// Maps month numbers 1 to 12 to their Spanish names.
        /// </summary>
        private string GetMonthName(int MonthNum)
        {
            switch (MonthNum)
            {
                case 1:
                    return "Enero";
                case 2:
                    return "Febrero";
                case 3:
                    return "Marzo";
                case 4:
                    return "Abril";
                case 5:
                    return "Mayo";
                case 6:
                    return "Junio";
                case 7:
                    return "Julio";
                case 8:
                    return "Agosto";
                case 9:
                    return "Septiembre";
                case 10:
                    return "Octubre";
                case 11:
                    return "Noviembre";
                case 12:
                    return "Diciembre";
                // Any number outside 1 to 12 gives null, so callers must handle a missing name.
                default:
                    return null;
            }
        }
        #endregion

        #region Proyectos
        /// <summary>
        /// Reads an XML file into a DataSet, returning null if the file cannot be read or parsed.
        /// </summary>
        private DataSet get_xml_data(string File)
        {
            DataSet oDataSet = null;

            try
            {
                oDataSet = new DataSet();
                // DTDs are ignored and no resolver is set, so the reader fetches no external
                // entities while parsing.
                XmlReaderSettings oSettings = new XmlReaderSettings { DtdProcessing = DtdProcessing.Ignore, XmlResolver = null };
                using (XmlReader oReader = XmlReader.Create(File, oSettings))
                {
                    // ReadXml with no schema infers tables and columns from the elements, which is
                    // how a COMPANIES table can appear for getProjectID.
                    oDataSet.ReadXml(oReader);
                }
            }
            catch (Exception ex)
            {
                // On any failure the partly filled DataSet is disposed and null is returned, so
                // callers check for null instead of catching.
                oDataSet.Dispose();
                oDataSet = null;
            }
            finally
            {
            }

            return oDataSet;
        }

        /// <summary>
        /// Finds the project for a company RFC and the semester of the given month, loads its
        /// database settings into GLOBAL.CONFIG, and confirms the system database can be reached.
        /// The returned value is the system connection string, despite the variable name sPath.
        /// </summary>
        private string VerifySelectProject(int mes, int anio, string RFC, DataSet dsCompanies)
        {
            int ProjectIDEmisor = 0;
            string sPath = string.Empty;
            ProjectIDEmisor = getProjectID(mes, anio, RFC, dsCompanies);
            // A project id of zero means no matching company or semester column, and GLOBAL.CONFIG
            // is then left unchanged.
            if (ProjectIDEmisor > 0)
            {
                LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project oProject = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
                LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo obj = oProject.GetProjectFromSys(Convert.ToInt32(ProjectIDEmisor));
                // When the project is not found by the local lookup, its data is requested from
                // the license web service instead.
                if (obj == null)
                {
                    using (var licenseService = new LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.Service())
                    {
                        licenseService.AuthSoapHdValue = new LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.AuthSoapHd();
                        // The SOAP header credentials are produced by decrypting the stored values
                        // with AES256_Decrypt and encrypting the result again with
                        // CLS_Encryption.Encrypt.
                        licenseService.AuthSoapHdValue.UserName = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("ENCRYPTED_USERNAME_PLACEHOLDER"));
                        licenseService.AuthSoapHdValue.Password = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("ENCRYPTED_PASSWORD_PLACEHOLDER"));
                        LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.CLS_ProjectInfo prj = licenseService.GetProject(Convert.ToInt32(ProjectIDEmisor));
                        // A project unknown to both sources stops the whole lookup with an
                        // exception.
                        if (prj == null)
                        {
                            throw new Exception(string.Format("No fue posible encontrar al proyecto [{0}] especificado en el Projects.sys", ProjectIDEmisor));
                        }
                        // The service result is copied field by field into the local project type,
                        // with IdSerial set to 0 and LicenseSerial cleared.
                        obj = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();
                        obj.EstuderDatabase = prj.EstuderDatabsase;
                        obj.PasswordDatabase = prj.PasswordDatabase;
                        obj.EbookDatabase = prj.EbookDatabase;
                        obj.PasswordPassword = prj.PasswordPassword;
                        obj.ConfigurationName = prj.ConfigurationName;
                        obj.PasswordServer = prj.PasswordServer;
                        obj.PasswordUser = prj.PasswordUser;
                        obj.IdSerial = 0;
                        obj.Id = prj.Id;
                        obj.LicenseObjectId = prj.LicenseObjectId;
                        obj.LicenseSerial = string.Empty;
                    }
                }
                // From here on GLOBAL.CONFIG points at the selected project, so any later query in
                // the process reads these values.
                LORVAVEX.EVRERA.GLOBAL.CONFIG.DbEstuder = obj.EstuderDatabase;
                LORVAVEX.EVRERA.GLOBAL.CONFIG.DbPass = obj.PasswordDatabase;
                LORVAVEX.EVRERA.GLOBAL.CONFIG.DbSystem = obj.EbookDatabase;
                LORVAVEX.EVRERA.GLOBAL.CONFIG.Password = obj.PasswordPassword;
                LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectName = obj.ConfigurationName;
                LORVAVEX.EVRERA.GLOBAL.CONFIG.Server = obj.PasswordServer;
                LORVAVEX.EVRERA.GLOBAL.CONFIG.Username = obj.PasswordUser;
                LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseCode = obj.IdSerial.ToString();
                LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode = obj.Id.ToString();
                LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseObjectId = obj.LicenseObjectId;
                LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseSerial = obj.LicenseSerial;
                // A non-empty user name selects SQL Server authentication with user and password;
                // otherwise the three connection strings use integrated Windows security.
                if (!String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.Username))
                {
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}",
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.Server.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.Username.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.Password.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.DbSystem.ToString().Trim());
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}",
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.Server.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.Username.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.Password.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.DbPass.ToString().Trim());
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}",
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.Server.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.Username.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.Password.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.DbEstuder.ToString().Trim());
                }
                else
                {
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}",
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.DbSystem.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.Server.ToString().Trim());
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}",
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.DbPass.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.Server.ToString().Trim());
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}",
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.DbEstuder.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.Server.ToString().Trim());
                }

                // CONN_STRING_SIST takes the Estuder connection string and CONN_STRING_BOOK takes
                // the System one, so these names do not pair up by wording.
                LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_SIST = LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString;
                LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_PASS = LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString;
                LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                LORVAVEX.EVRERA.GLOBAL.CONFIG.CLAVE_SISTEMA = AuditaNET.Properties.Resources.ProgramName;

                sPath = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                // The connection is tested only after CONFIG has been rewritten, so after a
                // failure CONFIG still holds the new project's settings.
                if (!LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))
                {
                    throw new Exception(String.Format("No fue posible contectarse al proyecto especificado: {0}", ProjectIDEmisor));
                }
            }
            return sPath;
        }

        /// <summary>
        /// Looks up the project id stored for an RFC in the COMPANIES table, choosing the column by
        /// half-year, and returns 0 when anything is missing.
        /// </summary>
        private int getProjectID(int mes, int anio, string RFC, DataSet dsCompanies)
        {
            int ProjectIDEmisor = 0;

            if ((dsCompanies != null) && (dsCompanies.Tables.Count > 0))
            {
                if (dsCompanies.Tables.Contains("COMPANIES"))
                {
                    // Single quotes in the RFC are doubled so the DataTable.Select filter text
                    // stays valid, and a null RFC is treated as an empty one.
                    DataRow[] dr = dsCompanies.Tables["COMPANIES"].Select(String.Format("RFC='{0}'", (RFC ?? string.Empty).Replace("'", "''")));
                    if ((dr != null) && (dr.Count() > 0))
                    {
                        string sSemestre = string.Empty;
                        // Months 1 to 6 select the column "Semestre1_" plus the year and months 7
                        // to 12 select "Semestre2_" plus the year; month 8, for example, reads the
                        // Semestre2 column.
                        switch (mes)
                        {
                            case 1:
                            case 2:
                            case 3:
                            case 4:
                            case 5:
                            case 6:
                                sSemestre = String.Format("Semestre1_{0}", anio);
                                break;
                            case 7:
                            case 8:
                            case 9:
                            case 10:
                            case 11:
                            case 12:
                                sSemestre = String.Format("Semestre2_{0}", anio);
                                break;
                        }

                        // Only the first matching row is read, and the id stays 0 if the dataset
                        // has no column for that semester.
                        if (dr[0].Table.Columns.Contains(sSemestre))
                        {
                            ProjectIDEmisor = Convert.ToInt32(dr[0][sSemestre]);
                        }
                    }
                }
            }
            return ProjectIDEmisor;
        }
        #endregion

        #region eventos Formulario

        /// <summary>
        /// Shows the help entry named HelpName next to the given control, throwing if the entry
        /// does not exist in the project.
        /// </summary>
        private void CargaAyuda(object ControlTextBox, string HelpName)
        {
            // Genera Ayuda
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_HELP mAyuda = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_HELP();
            int IdHelp = mAyuda.GetHelpId(HelpName);
            // A help id of zero or less means the name is unknown.
            if (IdHelp <= 0)
                throw new Exception(string.Format("No existe la ayuda [{0}] en el proyecto.", HelpName));

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo oTabEstInfo = mAyuda.GetHelp(IdHelp);

            if (oTabEstInfo == null)
                throw new Exception(string.Format("No fue posible encontrar la ayuda [{0}].", HelpName));

            // Manda a mostrar la Ayuda
            LORVAVEX.MINETRA.WinForms.eBOOK.CLS_PERFORMHELP mHelp = new LORVAVEX.MINETRA.WinForms.eBOOK.CLS_PERFORMHELP(ControlTextBox, oTabEstInfo);
            // The help text is shown only after both the id and its content have been found.
            mHelp.PerformHelp();
        }

        /// <summary>
        /// Asks the user for an .xlsx file name and returns whatever the dialog's FileName holds.
        /// </summary>
        public string CreateNameAndSelectPathFile()
        {
            SaveFileDialog saveFileDialog1 = new SaveFileDialog();
            saveFileDialog1.Filter = "Documentos de Excel(*.xlsx)|*.xlsx";
            saveFileDialog1.FilterIndex = 1;
            saveFileDialog1.RestoreDirectory = true;
            saveFileDialog1.Title = "Ingrese el nombre del archivo";
            // The dialog result is not checked, so a cancelled dialog still returns FileName.
            saveFileDialog1.ShowDialog();



            return saveFileDialog1.FileName;
        }

        /// <summary>
        /// Offers to open the exported workbook, but only if the file exists on disk.
        /// </summary>
        public void ShowFileExport(string FinalFileName)
        {
            if (File.Exists(FinalFileName))
            {
                if (MessageBox.Show(String.Format("Información exportada, ¿Desea abrir el archivo Excel?"), "Seleccione una opción", MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    try
                    {
                        CLS_Excel.OpenExcelFile(FinalFileName);
                    }
                    catch (Exception exe)
                    {
                        // The failure is thrown again as a new exception with only the message
                        // kept; ExportToExcelByFileAndUUID catches it and reports it as an ERROR
                        // event.
                        throw new Exception(exe.Message);
                    }
                }
            }
        }

        /// <summary>
        /// Starts loading the grid on a worker thread, by UUID list or by date range depending on
        /// ByUUIDcheckEdit.
        /// </summary>
        private void ExecsimpleButton_Click(object sender, EventArgs e)
        {
            // bEnableEvents lets the form silence this handler, for example while it is setting up
            // its controls.
            if (this.bEnableEvents)
            {
                try
                {
                    // FormIsValid throws on bad input, so its message reaches the user through the
                    // catch below.
                    if (FormIsValid())
                    {
                        // Paging restarts at page 1 of 1 on every search; Paginado later sends the
                        // real page count.
                        PagetextEdit.Text = "1";
                        TotalTextEdit.Text = "1";
                        // The dates are kept in the form's fields so later steps can reuse the
                        // searched range.
                        Glob_F_Inicial = FirstDate.DateTime;
                        Glob_F_Final = LastDate.DateTime;

                        int Page = Convert.ToInt32(PagetextEdit.Text);
                        // Filter values are read on the UI thread and passed to LoadInfo as
                        // arguments.
                        string origen = OrigenbuttonEdit.Text;
                        string tipoDocumento = TipoDocumentobuttonEdit.Text.ToString();
                        string RFCEmisor = RFCEmisortextEdit.Text;
                        string RFCReceptor = RFCReceptortextEdit.Text;

                        // A new search starts only when no worker thread is running; a click
                        // during a load does nothing.
                        if (CallBack.ThreadToRun == null || !CallBack.ThreadToRun.IsAlive)
                        {
                            if (ByUUIDcheckEdit.Checked)
                            {
                                CallBack.RunMethod(new System.Threading.Thread(new System.Threading.ThreadStart(() => LoadInfoByUuid())));
                            }
                            else
                            {
                                CallBack.RunMethod(new System.Threading.Thread(new System.Threading.ThreadStart(() => LoadInfo(Glob_F_Inicial, Glob_F_Final, origen, tipoDocumento, RFCEmisor, RFCReceptor))));
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
        }
        /// <summary>
        /// Checks the search filters and throws an exception whose message names the first problem,
        /// so it returns true or throws.
        /// </summary>
        private bool FormIsValid()
        {
            // In UUID mode only the UUID memo must be filled, and the date and origin fields are
            // not checked.
            if (ByUUIDcheckEdit.Checked)
            {
                if (String.IsNullOrWhiteSpace(UUIDRIEmemoEdit.Text))
                {
                    throw new Exception("Debe especificar al menos un UUID.");
                }
            }
            else
            {
                int _filtroRfc = 0;

                if (String.IsNullOrWhiteSpace(FirstDate.Text) || String.IsNullOrWhiteSpace(LastDate.Text))
                {
                    throw new Exception("Debe establecer una Fecha inicial y Fecha final correcta.");
                }

                // Both comparisons test the same thing: the start date may not come after the end
                // date.
                if ((FirstDate.DateTime > LastDate.DateTime) || (LastDate.DateTime < FirstDate.DateTime))
                {
                    throw new Exception("Fecha inicial y Fecha final incorrecta.");
                }

                // Origin is checked through EditValue, not the text, so a displayed value with no
                // value behind it is rejected.
                if (OrigenbuttonEdit.EditValue == null || string.IsNullOrEmpty(OrigenbuttonEdit.EditValue.ToString()))
                {
                    throw new Exception("Debe establecer un Origen.");
                }

                // Counting the filled RFC fields allows a customer RFC or a supplier RFC, but not
                // both.
                if (!String.IsNullOrEmpty(RFCReceptortextEdit.Text))
                {
                    _filtroRfc++;
                }

                if (!String.IsNullOrEmpty(RFCEmisortextEdit.Text))
                {
                    _filtroRfc++;
                }

                if (_filtroRfc > 1)
                {
                    throw new Exception("Debe especificar solo un filtro [RFC Cliente] o [RFC Proveedor].");
                }
            }
            return true;
        }

        /// <summary>
        /// Loads the payroll report for the date range into the grid, using the stored procedure
        /// that matches the current satellite.
        /// </summary>
        private void LoadNomiExcel(DateTime F_Inicial, DateTime F_Final)
        {
            try
            {
                #region BackgroundTask

                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRAMMESSAGE", MssgGral = "Obteniendo los datos de comprobantes..." });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "LOADGRID", TableValue = null });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "WAITGRID", StrValue = "Obteniendo Información..." });

                #endregion

                var mBaseDatos = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
                // AuditaNET and Guardata have separate procedures that take the same two date
                // parameters.
                string sStoredProcedure = CurrentSatellite == SatelliteType.AuditaNET ? "usp_RPT_AUDITANET_NOMIEXCEL" : "usp_RPT_GUARDATA_NOMIEXCEL";
                Hashtable htParameters = new Hashtable();

                htParameters.Add("@FECHA_I", F_Inicial);
                htParameters.Add("@FECHA_F", F_Final);

                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "STARTTIMER" });

                // The query runs on the system connection from GLOBAL.CONFIG with a timeout
                // argument of 900.
                DataTable dtData = SqlHelper.GetTableFromStoredProcedure(sStoredProcedure, htParameters, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString, 900);
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "LOADGRID", TableValue = dtData });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "NOWAITGRID" });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "STOPTIMER" });
            }
            catch (Exception ex)
            {
                // On failure the error is sent as an ERROR event, and the grid stays in the
                // cleared state set at the start.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = ex.Message });
            }
            finally
            {
                // The status message is always cleared, whether or not the load succeeded.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRAMMESSAGE", MssgGral = string.Empty });
            }
        }

        /// <summary>
        /// Loads the grid one day at a time, showing the first day in the range that has vouchers
        /// and setting the page count to the days from that day to the end.
        /// </summary>
        private void LoadInfo(DateTime Fecha_inicial, DateTime fecha_final, string origen, string TDocumento, string RFCEmisor, string RFCReceptor)
        {
            try
            {
                #region BackgroundTask

                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRAMMESSAGE", MssgGral = "Obteniendo los datos de comprobantes..." });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "LOADGRID", TableValue = null });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "WAITGRID", StrValue = "Obteniendo Información..." });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "STARTTIMER" });

                #endregion

                var mBaseDatos = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();

                // Each day is queried alone. Example: a ten-day range whose first two days are
                // empty stops on day 3, and Paginado gets 8 pages.
                for (DateTime date = Fecha_inicial; date <= fecha_final; date = date.AddDays(1))
                {
                    // Datos is the shared form field, so after a search with no rows it still
                    // holds the empty or null result of the last day tried.
                    Datos = CargaReporte(date, date, origen, TDocumento, RFCEmisor, RFCReceptor);
                    if (Datos != null && Datos.Rows.Count > 0)
                    {
                        Paginado(date, fecha_final);
                        // glob_FechaActual records which day is on screen, which is the page the
                        // paging controls start from.
                        glob_FechaActual = date;
                        break;
                    }
                }

                // With no rows in any day, the user is told so and the empty result is still sent
                // to the grid.
                if (Datos == null || (!(Datos.Rows.Count > 0)))
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MSSGBX", StrValue = string.Format("El periodo seleccionado no contiene registros") });
                }

                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "LOADGRID", TableValue = Datos });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "NOWAITGRID" });
            }
            catch (Exception ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = ex.Message });
            }
            finally
            {
                // CLS_Proyectos.VerifySelectProject is called with ProjectId on every exit, before
                // the timer stops and FINALLY is sent.
                CLS_Proyectos.VerifySelectProject(ProjectId);
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "STOPTIMER" });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINALLY" });
            }
        }

        /// <summary>
        /// Loads the vouchers whose UUIDs are listed in the memo, one per line, into the grid in a
        /// single query.
        /// </summary>
        private void LoadInfoByUuid()
        {
            try
            {
                // The memo text is read on the worker thread, and its lines are joined with commas
                // into the single list the query takes.
                string UUIDRI = UUIDRIEmemoEdit.Text.Replace(Environment.NewLine, ",");
                #region BackgroundTask

                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRAMMESSAGE", MssgGral = "Obteniendo los datos de comprobantes..." });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "LOADGRID", TableValue = null });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "WAITGRID", StrValue = "Obteniendo Información..." });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "STARTTIMER" });

                #endregion

                var mBaseDatos = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();


                Datos = CargaReporteByUuid(UUIDRI);

                // The same "no records" message as the date search is shown when no UUID matched.
                if (Datos == null || (!(Datos.Rows.Count > 0)))
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MSSGBX", StrValue = string.Format("El periodo seleccionado no contiene registros") });
                }

                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "LOADGRID", TableValue = Datos });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "NOWAITGRID" }); 

            }
            catch (Exception ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = ex.Message });
            }
            finally
            {
                // On every exit this method ends the same way as LoadInfo, so the form resets the
                // same way after either search.
                CLS_Proyectos.VerifySelectProject(ProjectId);
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "STOPTIMER" });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINALLY" });
            }
        }

        /// <summary>
        /// Sends the number of days from Fecha_inicial to fecha_final, counting both ends, as the
        /// total page count, one page per day.
        /// </summary>
        private void Paginado(DateTime Fecha_inicial, DateTime fecha_final)
        {
            try
            {
                DateTime dt1 = Fecha_inicial;
                DateTime dt2 = fecha_final;
                TimeSpan ts = dt2 - dt1;
                int totalDias = ts.Days;

                // Adding one counts both end days: from the 1st to the 5th, ts.Days is 4 and the
                // total is 5. ts.Days drops any part of a day, so only the whole-day difference
                // counts.
                totalDias = totalDias + 1;
                string dias = totalDias.ToString();
                #region BackgroundTask

                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SETTOTALPAG", StrValue = dias });

                #endregion
            }
            catch (Exception ex)
            {
                #region BackgroundTask

                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = ex.Message });

                #endregion
            }
        }
        #endregion
    }
}
