/*
 * Loads payment layout rows from pipe-delimited text files and spreadsheets into dtLayoutPagos,
 * checks each row's required fields, numbers and emitter RFC, and reports progress and results as
 * CLS_BackgroundCallBack events. LoadFiles picks CargarDatos or CargarDatosMultiempresa, which
 * call TextToRow for each file. TextToRow splits every line or spreadsheet row and hands it to
 * CreateRow, then ProcesarArchivos queues the file in FilesToMove for a later MoverArchivos call.
 * CreateRowSQL validates a DataTable by the same rules, the CreateTXT methods export tables as
 * text, and CreateFileCsv writes summary and detail CSV reports. VerifySelectProject rewrites the
 * global CONFIG connection settings, so callers that switch projects restore the earlier one.
 */
using System;
using System.Linq;
using System.Data;
using System.Collections.Generic;
using System.IO;
using SpreadsheetGear;
using SpreadsheetGear.Data;
using System.Collections;
using System.Text;
using ClosedXML.Excel;
using LORVAVEX.EVRERA.BackgroundTask;
using DevExpress.XtraSplashScreen;
using System.Net.Mail;
using System.Reflection;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using ConsoftLicenseService = LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;

namespace AuditaNET.Classes
{
    /// <summary>
    /// Instances carry state between calls: every load replaces dtLayoutPagos and resultInfo, while
    /// FilesToMove keeps growing across loads until the caller moves the files. ConfigInfo,
    /// CompanyInfo and CallBack must be assigned before any load or export that reads them, and
    /// LoadingSplash before CreateFileCsv.
    /// </summary>
    class CLS_PagosERP
    {
        /// <summary>
        /// Target of every load. CargarEstructuraTabla assigns a new table at the start of each
        /// load, so a reference taken from an earlier REFRESHSOURCE event keeps pointing at the old
        /// rows. Column positions 1 to 29 line up with input field indexes, which CreateRow relies
        /// on when it writes by index.
        /// </summary>
        public DataTable dtLayoutPagos;
        /// <summary>
        /// Company rows read by CargarEmpresas, with an added RFC column. It is null when the
        /// configuration file is missing or holds no company rows. In that case LoadFiles does
        /// nothing in multi-company mode, and the RFC check in CreateRow compares against
        /// CompanyInfo.Rfc instead.
        /// </summary>
        public DataTable dtEmpresas { get; set; }
        /// <summary>
        /// Maps a source file path to the base folder it is to be moved to. Because it is a
        /// dictionary, a path queued twice keeps only its last destination. MoverArchivos reads it
        /// but does not clear it.
        /// </summary>
        public Dictionary<string, string> FilesToMove;
        /// <summary>
        /// Supplies ExitososPath and ErroresPath for queuing files and for naming the text export
        /// files. CargarDatosMultiempresa reads a per-company configuration into a local variable
        /// of the same name for its source folder, but ProcesarArchivos still uses this property's
        /// folders.
        /// </summary>
        public CLS_ConfigERPInfo ConfigInfo { get; set; }
        /// <summary>
        /// Its Rfc is the value each row's emitter RFC must equal when EsMultiempresa is false, and
        /// it also names the text export files.
        /// </summary>
        public CLS_CompaniaInfo CompanyInfo { get; set; }
        /// <summary>
        /// Per-load flags. IsItCompany and HasError are rewritten while a file is read. ErrorLoad
        /// accumulates: once any company file in the current load had a failing row, it stays true
        /// until the next load creates a new instance.
        /// </summary>
        public CLS_Result_Info resultInfo;
        /// <summary>
        /// Receives every progress event. LoadFiles, CargarDatos, CargarDatosAuto and
        /// CargarDatosMultiempresa report failures in their try blocks as ERROR events, while
        /// CreateRowSQL and the export methods throw instead.
        /// </summary>
        public CLS_BackgroundCallBack CallBack { get; set; }
        /// <summary>
        /// Read only by CreateFileCsv, which shows, updates and finally closes the wait form
        /// through it.
        /// </summary>
        public SplashScreenManager LoadingSplash { get; set; }

        /// <summary>
        /// Chooses between the per-company loop and the single-company load in LoadFiles. It also
        /// decides whether CreateRow and CreateRowSQL look the emitter RFC up in dtEmpresas or
        /// compare it with CompanyInfo.Rfc.
        /// </summary>
        public bool EsMultiempresa;

        /// <summary>
        /// Reading the company list here means that constructing an instance can switch the global
        /// project several times. CargarEmpresas re-selects the project that was current on entry
        /// before it returns, and any failure surfaces as an exception whose message is prefixed
        /// with the class name.
        /// </summary>
        public CLS_PagosERP()
        {
            try
            {
                dtEmpresas = this.CargarEmpresas();
                FilesToMove = new Dictionary<string, string>();
            }
            catch (Exception exc)
            {
                throw new Exception(string.Format("CLS_PagosERP: {0}", exc.Message));
            }
        }

        /// <summary>
        /// Only files whose last validated row belonged to the company are queued to be moved.
        /// IsItCompany is overwritten row by row in CreateRow, while HasError is cleared for each
        /// file and set by any failing row of the company, which decides the destination folder.
        /// </summary>
        private void ProcesarArchivos(string FileName)
        {
            try
            {
                if (resultInfo.IsItCompany)
                {
                    if (resultInfo.HasError)
                    {
                        // Queuing the same path again, for example when the same file list is
                        // loaded again, replaces its earlier destination.
                        FilesToMove[FileName] = ConfigInfo.ErroresPath;
                    }
                    else
                    {
                        FilesToMove[FileName] = ConfigInfo.ExitososPath;
                    }

                    // ErrorLoad only ever turns on here: an error-free file cannot clear it once
                    // an earlier file in the same load has set it.
                    resultInfo.ErrorLoad = (resultInfo.HasError || resultInfo.ErrorLoad);
                }

            }
            catch (Exception exc)
            {
                throw new Exception(string.Format("ProcesarArchivos: {0}", exc.Message));
            }
        }

        /// <summary>
        /// Moves each queued file into a subfolder of its destination named TXT_ followed by
        /// today's four-digit year, two-digit month and two-digit day, so month 3 and day 7 are
        /// padded to 03 and 07. Files queued on an earlier day still go to the folder for the day
        /// this method runs.
        /// </summary>
        public void MoverArchivos()
        {
            try
            {
                // Any exception inside the loop ends it and is discarded by the empty catch below,
                // so later entries are not moved on that call. On a later call, entries already
                // moved are skipped because their source no longer exists.
                foreach (KeyValuePair<string, string> fileInfo in FilesToMove)
                {
                    string inputPath = fileInfo.Key;
                    string outputPath = fileInfo.Value;
                    string PathPostFix = string.Empty;
                    string newFilePath = string.Empty;
                    // An entry with an empty source or destination is passed over without any
                    // event.
                    if (!string.IsNullOrEmpty(inputPath) && !string.IsNullOrEmpty(outputPath))
                    {
                        FileInfo fileToMove = new FileInfo(inputPath);
                        if (outputPath.Trim() != string.Empty)
                        {
                            PathPostFix = Path.Combine(outputPath
                                                , string.Format("TXT_{0}{1}{2}"
                                                                        , DateTime.Today.Year.ToString()
                                                                        , DateTime.Today.Month.ToString().PadLeft(2, '0')
                                                                        , DateTime.Today.Day.ToString().PadLeft(2, '0')
                                                                    ));
                        }
                        // The dated folder is created on first use, and CreateDirectory also
                        // creates any missing parent folders.
                        if (!Directory.Exists(PathPostFix))
                        {
                            Directory.CreateDirectory(PathPostFix);
                        }
                        // The file keeps its own name inside the dated folder. Two sources with
                        // the same name from different folders therefore reach one destination,
                        // and the later one replaces the earlier.
                        newFilePath = Path.Combine(PathPostFix, fileToMove.Name);
                        // If Destination File Exists, we will overwrite it
                        if (System.IO.File.Exists(inputPath))
                        {
                            // File.Move throws when the destination exists, so an earlier file
                            // with the same name is deleted first.
                            if (System.IO.File.Exists(newFilePath))
                            {
                                System.IO.File.Delete(newFilePath);
                            }
                            try
                            {
                                // If the move throws, a copy is attempted instead and the source
                                // is left in place. A failure of the copy reaches the outer catch.
                                System.IO.File.Move(inputPath, newFilePath);
                            }
                            catch
                            {
                                System.IO.File.Copy(inputPath, newFilePath);
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// filesPath is a folder to scan or, with IsFile, a list of file paths joined by '|'. In
        /// multi-company mode with no company rows, nothing runs and no event is fired. An
        /// exception that escapes the chosen loader is reported as an ERROR event.
        /// </summary>
        public void LoadFiles(string filesPath, bool IsFile = false)
        {
            try
            {
                if (EsMultiempresa)
                {
                    if (dtEmpresas != null && dtEmpresas.Rows.Count > 0)
                    {
                        this.CargarDatosMultiempresa(filesPath, IsFile);
                    }
                }
                else
                {
                    this.CargarDatos(filesPath, IsFile);
                }
            }
            catch (Exception exc)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = string.Format("LoadFiles: {0}", exc.Message) });
            }
        }

        /// <summary>
        /// Single-company load: rebuilds the table, resets the result flags and reads every file,
        /// then fires REFRESHSOURCE and FINISHED. Any failure fires ERROR instead.
        /// </summary>
        public void CargarDatos(string filesPath, bool IsFile = false)
        {
            try
            {
                // Cargar la estructura de la tabla destino
                this.CargarEstructuraTabla();
                // A fresh result object clears IsItCompany, HasError and ErrorLoad left over from
                // any earlier load.
                resultInfo = new CLS_Result_Info();
                // Verificar si la ruta del txt esta bien
                if (!string.IsNullOrEmpty(filesPath.Trim()))
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "BEGIN" });
                    // Traer todos los archivos
                    int ImportedDocumentCounter = 0;
                    // In folder mode only the top folder is scanned, and all .txt files are read
                    // before any spreadsheet.
                    if (IsFile == false)
                    {
                        var directory = new DirectoryInfo(filesPath);
                        if (directory.GetFiles("*.txt").Length != 0 || directory.GetFiles("*.xls*").Length != 0)//.xls´s => .xlsx, .xlsb, .xlsm.
                        {
                            // The counter counts files, not rows, and its only use is to choose
                            // the FINISHED message.
                            ImportedDocumentCounter = ImportedDocumentCounter + directory.GetFiles("*.txt").Length;
                            foreach (var file in directory.GetFiles("*.txt"))
                            {
                                // TextToRow throws on a bad file, which stops the remaining files.
                                // Rows already added stay in dtLayoutPagos, but REFRESHSOURCE and
                                // FINISHED are not fired and the ERROR event is sent instead.
                                this.TextToRow(CallBack, file.FullName, file.Name);
                            }
                            // GetFiles with a three-letter extension pattern also matches longer
                            // extensions that begin with it, so on Windows this count also
                            // includes .xlsx and similar files that the next loop reads.
                            ImportedDocumentCounter = ImportedDocumentCounter + directory.GetFiles("*.xls").Length;
                            foreach (var file in directory.GetFiles("*.xls*"))
                            {
                                this.TextToRow(CallBack, file.FullName, file.Name);
                            }
                        }
                    }
                    else
                    {
                        // Each entry is taken as a file path. An empty entry, such as one produced
                        // by a trailing '|', makes new FileInfo throw, which ends the load with an
                        // ERROR event.
                        var arrFiles = filesPath.Split('|');
                        ImportedDocumentCounter = arrFiles.Length;
                        foreach (string fileName in arrFiles)
                        {
                            var file = new FileInfo(fileName);
                            this.TextToRow(CallBack, fileName, file.Name);
                        }
                    }

                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "REFRESHSOURCE", TableValue = dtLayoutPagos });
                    // With zero files the not-found message is chosen, but the event is still
                    // FINISHED.
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED", MssgGral = ImportedDocumentCounter > 0 ? "Archivo(s) cargados(s) correctamente." : "No se encontraron archivos válidos" });
                }
            }
            catch (Exception exc)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = string.Format("CargarDatos: {0}", exc.Message) });
            }
        }

        /// <summary>
        /// Loads one named file into a freshly built table, discarding rows from earlier loads. It
        /// ends with a SHOWPLASH event carrying the file name instead of FINISHED, and it reports
        /// failures with the same CargarDatos prefix as the folder load.
        /// </summary>
        public void CargarDatosAuto(string FullName, string Name)
        {
            try
            {
                // Cargar la estructura de la tabla destino
                this.CargarEstructuraTabla();
                resultInfo = new CLS_Result_Info();
                // Verificar si la ruta del txt esta bien
                if (!string.IsNullOrEmpty(FullName.Trim()))
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "BEGIN" });
                    this.TextToRow(CallBack, FullName, Name);
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "REFRESHSOURCE", TableValue = dtLayoutPagos });
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWPLASH", MssgGral = string.Format("Archivo {0} cargados correctamente.", Name) });
                }
            }
            catch (Exception exc)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = string.Format("CargarDatos: {0}", exc.Message) });
            }
        }

        /// <summary>
        /// Reads one file and passes each non-blank line or spreadsheet row to CreateRow, then
        /// queues the file. The row counter starts at 1 here, so the No column restarts for each
        /// file. HasError is reset so that each file's destination depends only on its own rows.
        /// </summary>
        private void TextToRow(CLS_BackgroundCallBack Callback, string path, string archivo)
        {
            try
            {
                int count = 1;
                resultInfo.HasError = false;
                // The extension alone picks the reader, compared without regard to case. Anything
                // other than .txt is opened as a workbook.
                if (new FileInfo(path).Extension.ToLower() == ".txt")
                {
                    //Leemos el archivo
                    using (StreamReader sr = new StreamReader(path))
                    {
                    string texto = string.Empty;
                    while ((texto = sr.ReadLine()) != null)
                    {
                        // The event fires for every line, blank ones included. It shows the number
                        // the next row will get rather than the line number, because count
                        // advances only when CreateRow adds a row.
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = string.Format("Procesando archivos...{0} ", count), MssgDet = new FileInfo(path).Name });
                        // Whitespace-only lines are skipped and never become rows.
                        if (!string.IsNullOrWhiteSpace(texto))
                        {
                            // Adding a leading pipe makes datos[0] empty, so field N of the layout
                            // always lands at datos[N]. Both '1.0|ABC|...' and '|1.0|ABC|...' give
                            // datos[1] = '1.0' and datos[2] = 'ABC'.
                            if (!texto.Trim().Substring(0, 1).Equals("|"))
                            {
                                texto = string.Format("|{0}", texto);
                            }
                            // The trailing pipe leaves an empty last element. A line with 29
                            // fields therefore splits into 31 elements, the smallest count
                            // CreateRow accepts as a complete line.
                            if (!texto.Substring(texto.Trim().Length - 1, 1).Equals("|"))
                            {
                                texto = string.Format("{0}|", texto);
                            }
                            string[] datos = texto.Split('|');
                            this.CreateRow(datos, archivo, ref count);
                        }
                    }
                    sr.Close();
                    }
                }
                else
                {
                    // Every table and every row of the DataSet is read, header rows included. A
                    // header row drops out only when its version field contains none of the
                    // accepted version strings.
                    DataSet ds = this.GetExcelDataSet(path);
                    if (ds != null && ds.Tables.Count > 0)
                    {
                        foreach (DataTable dtData in ds.Tables)
                        {
                            foreach (DataRow dr in dtData.Rows)
                            {
                                string texto = string.Empty;
                                for (int i = 0; i < dr.ItemArray.Length; i++)
                                {
                                    // Each cell is followed by a pipe, and DBNull cells become
                                    // empty text. A row with cells a, b and c becomes 'a|b|c|'
                                    // and, once the leading pipe is added, splits into five
                                    // elements.
                                    texto = texto + string.Format("{0}|", dr.ItemArray[i].ToString());
                                }

                                if (!texto.Trim().Substring(0, 1).Equals("|"))
                                {
                                    texto = string.Format("|{0}", texto);
                                }
                                if (!texto.Trim().Substring(texto.Trim().Length - 1, 1).Equals("|"))
                                {
                                    texto = string.Format("{0}|", texto);
                                }
                                string[] datos = texto.Split('|');
                                this.CreateRow(datos, archivo, ref count);
                            }
                        }
                    }
                }

                ProcesarArchivos(path);
            }
            catch (Exception exc)
            {
                throw new Exception(string.Format("TextToRow: {0}", exc.Message));
            }
        }

        /// <summary>
        /// Validates one split line and appends one row to dtLayoutPagos, reading input field N at
        /// datos[N]. A blank required field adds its label to the error text, while a blank
        /// optional field just leaves its cell DBNull. A numeric field that fails to parse puts a
        /// bracketed message in front of the error text. The row's HasError and Observaciones
        /// columns record the outcome.
        /// </summary>
        private void CreateRow(string[] datos, string archivo, ref int count)
        {
            try
            {
                DataRow dr;
                bool isError = false;
                string error = "";
                // This is set before the version check, so a line skipped by that check leaves
                // IsItCompany true. If that line is the last one in a file, the file is queued
                // even when the row before it belonged to another company.
                resultInfo.IsItCompany = true;
                var justCFDIVersion = new List<string> { "1.0", "1.2", "2.0" };
                // Versions are matched by substring: any datos[1] containing 1.0, 1.2 or 2.0
                // passes, so '2.0' and 'v1.2x' pass. A value such as '3.3', or an empty field,
                // makes the line vanish without a row or a count.
                if (!justCFDIVersion.Any(datos[1].Contains))
                    return;

                // A line with a valid version but fewer than 29 fields (30 elements or fewer)
                // becomes a 'Valores incompletos' error row below instead.
                if (datos.Length > 30)
                {
                    dr = dtLayoutPagos.NewRow();
                    double result = 0;
                    #region Datos
                    // No takes the per-file counter, which then advances.
                    dr[0] = count++;

                    if (datos[2] != null && datos[10] != null)
                    {
                        if (EsMultiempresa && dtEmpresas != null && dtEmpresas.Rows.Count > 0)
                        {
                            // The RFC is trimmed and uppercased, and single quotes are doubled so
                            // the text is a valid filter literal: abc'1 becomes RFC = 'ABC''1'.
                            // DataTable.Select compares strings without regard to case unless the
                            // table's CaseSensitive is set.
                            var foundRows = dtEmpresas.Select(String.Format("RFC = '{0}'", datos[2].ToString().Trim().ToUpper().Replace("'", "''"))).ToArray();
                            if (foundRows == null || foundRows.Length == 0)
                            {
                                // A mismatch flags the row and clears IsItCompany, so this row
                                // does not set HasError for the file.
                                isError = true;
                                error = error + "RFC no pertenece a la empresa, ";
                                resultInfo.IsItCompany = false;
                            }
                        }
                        else if (CompanyInfo.Rfc.ToUpper().Trim() != datos[2].ToString().Trim().ToUpper())
                        {
                            isError = true;
                            error = error + "RFC no pertenece a la empresa, ";
                            resultInfo.IsItCompany = false;
                        }
                    }
                    else
                    {
                        isError = true;
                        error = error + "RFC Empresa Obligatorio, ";
                    }

                    if (datos[1] != null)
                    {
                        if (!string.IsNullOrEmpty(datos[1].ToString().Trim()))
                        {
                            dr[1] = datos[1].ToString().Trim();
                        }
                        else
                        {
                            isError = true;
                            error = "Version, ";
                        }
                    }

                    // RFCEmisor is stored uppercased but is not required here; the company check
                    // above already flags a wrong value.
                    if (datos[2] != null && !string.IsNullOrEmpty(datos[2].ToString().Trim()))
                    {
                        dr[2] = datos[2].ToString().Trim().ToUpper();
                    }

                    if (datos[3] != null)
                    {
                        if (!string.IsNullOrEmpty(datos[3].ToString().Trim()))
                        {
                            dr[3] = datos[3].ToString().Trim();
                        }
                        else
                        {
                            isError = true;
                            error = error + "Origen Comprobante, ";
                        }
                    }

                    if (datos[4] != null)
                    {
                        if (!string.IsNullOrEmpty(datos[4].ToString().Trim()))
                        {
                            dr[4] = datos[4].ToString().Trim();
                        }
                        else
                        {
                            isError = true;
                            error = error + "TipoComprobante, ";
                        }
                    }

                    if (datos[5] != null)
                    {
                        if (!string.IsNullOrEmpty(datos[5].ToString().Trim()))
                        {
                            dr[5] = datos[5].ToString().Trim();
                        }
                        else
                        {
                            isError = true;
                            error = error + "No. Documento de Pago, ";
                        }
                    }

                    // SeriePago, FolioPago, UUIDPago and ClaveProveedor are optional, and the
                    // payment UUID is stored uppercased.
                    if (datos[6] != null && !string.IsNullOrEmpty(datos[6].ToString().Trim()))
                    {
                        dr[6] = datos[6].ToString().Trim();                        
                    }

                    if (datos[7] != null && !string.IsNullOrEmpty(datos[7].ToString().Trim()))
                    {
                        dr[7] = datos[7].ToString().Trim();
                    }

                    if (datos[8] != null && !string.IsNullOrEmpty(datos[8].ToString().Trim()))
                    {
                        dr[8] = datos[8].ToString().Trim().ToUpper();
                    }

                    if (datos[9] != null && !string.IsNullOrEmpty(datos[9].ToString().Trim()))
                    {
                        dr[9] = datos[9].ToString().Trim();
                    }

                    // RFC Receptor is required and stored uppercased; RazonSocialProveedor after
                    // it is optional.
                    if (datos[10] != null)
                    {
                        if (!string.IsNullOrEmpty(datos[10].ToString().Trim()))
                        {
                            dr[10] = datos[10].ToString().Trim().ToUpper();
                        }
                        else
                        {
                            isError = true;
                            error = error + "RFC Receptor, ";
                        }
                    }

                    if (datos[11] != null && !string.IsNullOrEmpty(datos[11].ToString().Trim()))
                    {
                        dr[11] = datos[11].ToString().Trim();
                    }

                    // Fecha Pago is required but kept as text. No date parsing happens, so any
                    // non-blank value is accepted.
                    if (datos[12] != null)
                    {
                        if (!string.IsNullOrEmpty(datos[12].ToString().Trim()))
                        {
                            dr[12] = datos[12].ToString().Trim();
                        }
                        else
                        {
                            isError = true;
                            error = error + "Fecha Pago, ";
                        }
                    }

                    // Forma de pago is required only when the version contains '2.'. A 2.0 row
                    // without it fails, while 1.0 and 1.2 rows may leave it blank.
                    if (datos[13] != null)
                    {
                        if (!string.IsNullOrEmpty(datos[13].ToString().Trim()))
                        {
                            dr[13] = datos[13].ToString().Trim();
                        }
                        else if (datos[1].ToString().Contains("2."))
                        {
                            isError = true;
                            error = error + "Forma de pago, ";
                        }
                    }

                    // Moneda is required and stored uppercased.
                    if (datos[14] != null)
                    {
                        if (!string.IsNullOrEmpty(datos[14].ToString().Trim()))
                        {
                            dr[14] = datos[14].ToString().Trim().ToUpper();
                        }
                        else
                        {
                            isError = true;
                            error = error + "Moneda, ";
                        }
                    }

                    // double.TryParse uses the current culture's number format; under a culture
                    // with a period as decimal separator, '17.25' stores 17.25. A value that fails
                    // to parse puts its bracketed message at the front of the error text, ahead of
                    // any missing-field labels.
                    if (datos[15] != null)
                    {
                        if (!string.IsNullOrEmpty(datos[15].ToString().Trim()))
                        {
                            result = 0;
                            if (double.TryParse(datos[15].ToString(), out result))
                            {
                                dr[15] = result;
                            }
                            else
                            {
                                isError = true;
                                error = "[Error de conversion de Tipo de Cambio] " + error; 
                            }
                        }
                        else
                        {
                            isError = true;
                            error = error + "Tipo de Cambio, ";
                        }
                    }

                    // Monto Pago follows the same rule: it is required and must be numeric.
                    if (datos[16] != null)
                    {
                        if (!string.IsNullOrEmpty(datos[16].ToString().Trim()))
                        {
                            result = 0;
                            if (double.TryParse(datos[16].ToString(), out result))
                            {
                                dr[16] = result;
                            }
                            else
                            {
                                isError = true;
                                error = "[Error de conversion de Monto Pago] " + error;
                            }
                        }
                        else
                        {
                            isError = true;
                            error = error + "Monto Pago, ";
                        }
                    }                    

                    // Fecha Registro is required and, like the other dates, stored as unchecked
                    // text.
                    if (datos[17] != null)
                    {
                        if (!string.IsNullOrEmpty(datos[17].ToString().Trim()))
                        {
                            dr[17] = datos[17].ToString().Trim();
                        }
                        else
                        {
                            isError = true;
                            error = error + "Fecha Registro, ";
                        }
                    }

                    // The invoice must be identified either by its UUID or by both Serie and
                    // Folio. For example, Serie 'A' with a blank Folio and a blank UUID adds two
                    // labels, the Folio one below and then the UUID one. Serie and Folio both
                    // filled with a blank UUID pass, as does a UUID alone.
                    if (datos[18] != null)
                    {
                        if (!string.IsNullOrEmpty(datos[18].ToString().Trim()))
                        {
                            dr[18] = datos[18].ToString().Trim();
                        }
                        else
                        {
                            if (datos[20] == null || string.IsNullOrEmpty(datos[20].ToString().Trim()))
                            {
                                isError = true;
                                error = error + "Al no tener valor el UUID Factura la Serie Factura es obligatorio, ";
                            }
                        }
                    }

                    if (datos[19] != null)
                    {
                        if (!string.IsNullOrEmpty(datos[19].ToString().Trim()))
                        {
                            dr[19] = datos[19].ToString().Trim();
                        }
                        else
                        {
                            if (datos[20] == null || string.IsNullOrEmpty(datos[20].ToString().Trim()))
                            {
                                isError = true;
                                error = error + "Al no tener valor el UUID Factura el Folio Factura es obligatorio, ";
                            }
                        }
                    }

                    if (datos[20] != null)
                    {
                        if (!string.IsNullOrEmpty(datos[20].ToString().Trim()))
                        {
                            dr[20] = datos[20].ToString().Trim().ToUpper();
                        }
                        else
                        {
                            if (datos[18] == null || string.IsNullOrEmpty(datos[18].ToString().Trim()) || datos[19] == null || string.IsNullOrEmpty(datos[19].ToString().Trim()))
                            {
                                isError = true;
                                error = error + "Al no tener valor Serie y Folio Factura el UUID Factura es obligatorio, ";
                            }
                        }
                    }

                    // FechaFacturacion is required and kept as text.
                    if (datos[21] != null)
                    {
                        if (!string.IsNullOrEmpty(datos[21].ToString().Trim()))
                        {
                            dr[21] = datos[21].ToString().Trim();
                        }
                        else
                        {
                            isError = true;
                            error = error + "Fecha,  ";
                        }
                    }

                    // MonedaDR is required and stored uppercased.
                    if (datos[22] != null)
                    {
                        if (!string.IsNullOrEmpty(datos[22].ToString().Trim()))
                        {
                            dr[22] = datos[22].ToString().Trim().ToUpper();
                        }
                        else
                        {
                            isError = true;
                            error = error + "MonedaDR, ";
                        }
                    }

                    if (datos[23] != null)
                    {
                        if (!string.IsNullOrEmpty(datos[23].ToString().Trim()))
                        {
                            // TipoCambioDR is a double column, so a non-numeric text here marks
                            // the row as an error.
                            result = 0;
                            if (double.TryParse(datos[23].ToString(), out result))
                            {
                                dr[23] = result;
                            }
                            else
                            {
                                isError = true;
                                error = "[Error de conversion de Tipo de Cambio DR] " + error;
                            }
                        }
                        else
                        {
                            isError = true;
                            error = error + "Tipo de Cambio DR, ";
                        }
                    }

                    // Parcialidad is optional text. ImporteFactura and SaldoFactura below are
                    // optional but must parse when present, while ImportePagado is both required
                    // and numeric.
                    if (datos[24] != null && !string.IsNullOrEmpty(datos[24].ToString().Trim()))
                    {
                        dr[24] = datos[24].ToString().Trim();
                    }

                    if (datos[25] != null && !string.IsNullOrEmpty(datos[25].ToString().Trim()))
                    {
                        result = 0;
                        if (double.TryParse(datos[25].ToString(), out result))
                        {
                            dr[25] = result;
                        }
                        else
                        {
                            isError = true;
                            error = "[Error de conversion de Importe factura] " + error; 
                        }
                    }

                    if (datos[26] != null)
                    {
                        if (!string.IsNullOrEmpty(datos[26].ToString().Trim()))
                        {
                            result = 0;
                            if (double.TryParse(datos[26].ToString(), out result))
                            {
                                dr[26] = result;
                            }
                            else
                            {
                                isError = true;
                                error = "[Error de conversion de Importe pagado] " + error;
                            }
                        }
                        else
                        {
                            isError = true;
                            error = error + "Importe Pagado, ";
                        }
                    }

                    if (datos[27] != null && !string.IsNullOrEmpty(datos[27].ToString().Trim()))
                    {
                        result = 0;
                        if (double.TryParse(datos[27].ToString(), out result))
                        {
                            dr[27] = result;
                        }
                        else
                        {
                            isError = true;
                            error = "[Error de conversion de Saldo factura] " + error;
                        }
                    }

                    if (datos[28] != null && !string.IsNullOrEmpty(datos[28].ToString().Trim()))
                    {
                        dr[28] = datos[28].ToString().Trim();
                    }

                    if (datos[29] != null && !string.IsNullOrEmpty(datos[29].ToString().Trim()))
                    {
                        dr[29] = datos[29].ToString().Trim();
                    }

                    // Columns 30 to 32 hold the file name, the error flag and the message. Input
                    // fields 30 and 31 therefore go to the named MetodoPago and Comentarios
                    // columns further down, not to these positions.
                    dr[30] = archivo;
                    dr[31] = isError;
                    // The last character of the error text, which is the trailing space after the
                    // last label, is cut off. For example, 'Fecha Pago, Moneda, ' gives 'Campos
                    // requeridos faltantes: Fecha Pago, Moneda,'. An error-free row gets 'OK'.
                    dr[32] = isError ? "Campos requeridos faltantes: " + error.Substring(0, error.Length - 1) : "OK";
                    // Each complete row loaded from a file gets NUM_DOC 0; short rows and
                    // CreateRowSQL rows leave it DBNull.
                    dr["NUM_DOC"] = 0;
                    // More than 32 elements means at least 31 fields, so MetodoPago and
                    // Comentarios are present. Shorter lines leave both cells DBNull.
                    if (datos.Length > 32)
                    {
                        dr["MetodoPago"] = datos[30];
                        if (datos[31] != null)
                        {
                            dr["Comentarios"] = datos[31].Trim();
                        }                       
                    }


                    // AcceptChanges after each add leaves every row Unchanged, so the table
                    // reports no pending changes to anything that looks for them.
                    dtLayoutPagos.Rows.Add(dr);
                    dtLayoutPagos.AcceptChanges();
                    #endregion
                }
                else
                {
                    // A short line keeps only its number, the file name and the error flag, and
                    // every data column stays DBNull. IsItCompany is still true from the start of
                    // the method, so such a row marks the file as failed.
                    dr = dtLayoutPagos.NewRow();
                    dr[0] = count++;
                    dr[30] = archivo;
                    dr[31] = true;
                    dr[32] = "Valores incompletos";
                    dtLayoutPagos.Rows.Add(dr);
                    dtLayoutPagos.AcceptChanges();
                }

                // Any failing row belonging to the company sets HasError for the current file.
                // ProcesarArchivos later reads it to pick the folder for the whole file.
                if (resultInfo.IsItCompany == true)
                {
                    if (Convert.ToBoolean(dr[31]) == true)
                    {
                        resultInfo.HasError = true;
                    }

                }
            }
            catch (Exception exc)
            {
                throw new Exception(string.Format("CreateRow: {0}", exc.Message));
            }
        }

        /// <summary>
        /// Builds the 36-column layout table. CreateRow and CreateRowSQL write most columns by
        /// position, so inserting or reordering any of the first 33 columns shifts every field.
        /// Columns added without a type hold strings.
        /// </summary>
        private void CargarEstructuraTabla()
        {
            dtLayoutPagos = new DataTable();
            dtLayoutPagos.Columns.Add("No", typeof(int));
            dtLayoutPagos.Columns.Add("Version");
            dtLayoutPagos.Columns.Add("RFCEmisor");
            dtLayoutPagos.Columns.Add("OrigenComprobante");
            dtLayoutPagos.Columns.Add("TipoComprobante");
            dtLayoutPagos.Columns.Add("NoDocumentoPago");
            dtLayoutPagos.Columns.Add("SeriePago");
            dtLayoutPagos.Columns.Add("FolioPago");
            dtLayoutPagos.Columns.Add("UUIDPago");
            dtLayoutPagos.Columns.Add("ClaveProveedor");
            dtLayoutPagos.Columns.Add("RFCProveedor");
            dtLayoutPagos.Columns.Add("RazonSocialProveedor");
            dtLayoutPagos.Columns.Add("FechaPago");
            dtLayoutPagos.Columns.Add("FormaPago");
            dtLayoutPagos.Columns.Add("Moneda");
            dtLayoutPagos.Columns.Add("TipoCambio", typeof(double));
            dtLayoutPagos.Columns.Add("MontoPago", typeof(double));
            dtLayoutPagos.Columns.Add("FechaRegistro");
            dtLayoutPagos.Columns.Add("SerieFactura");
            dtLayoutPagos.Columns.Add("FolioFactura");
            dtLayoutPagos.Columns.Add("UUIDFactura");
            dtLayoutPagos.Columns.Add("FechaFacturacion");
            dtLayoutPagos.Columns.Add("MonedaDR");
            dtLayoutPagos.Columns.Add("TipoCambioDR", typeof(double));
            dtLayoutPagos.Columns.Add("Parcialidad");
            dtLayoutPagos.Columns.Add("ImporteFactura", typeof(double));
            dtLayoutPagos.Columns.Add("ImportePagado", typeof(double));
            dtLayoutPagos.Columns.Add("SaldoFactura", typeof(double));
            dtLayoutPagos.Columns.Add("Departamento");
            dtLayoutPagos.Columns.Add("ReferenciaERP");
            dtLayoutPagos.Columns.Add("NombreArchivoOrigen");
            dtLayoutPagos.Columns.Add("HasError", typeof(Boolean));
            dtLayoutPagos.Columns.Add("Observaciones");
            dtLayoutPagos.Columns.Add("NUM_DOC", typeof(int));
            dtLayoutPagos.Columns.Add("MetodoPago");
            dtLayoutPagos.Columns.Add("Comentarios");
        }

        /// <summary>
        /// Writes every row of dtPagos as its values joined by '|' to a file named after
        /// CompanyInfo.Rfc in ExitososPath; an Rfc of ABC writes ABC.txt. A null or empty table
        /// returns before any file is touched, so an existing export is kept. Otherwise the old
        /// file is replaced.
        /// </summary>
        public void CreateTXTPagosERPNoEmitidos(DataTable dtPagos)
        {
            try
            {
                if (dtPagos == null || dtPagos.Rows.Count <= 0)
                    return;

                string outputPath = string.Format("{0}\\{1}.txt", ConfigInfo.ExitososPath, CompanyInfo.Rfc);
                try
                {
                    // A failed delete is ignored, because the StreamWriter below opens the path
                    // for overwriting in any case.
                    if (System.IO.File.Exists(outputPath))
                    {
                        System.IO.File.Delete(outputPath);
                    }
                }
                catch { }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRAMMESSAGE", MssgGral = "Generando Archivo TXT" });
                using (StreamWriter writer = new StreamWriter(outputPath))
                {
                    int i = 1;
                    foreach (DataRow dr in dtPagos.Rows)
                    {
                        // The splash text counts rows as 'i of total', starting at 1.
                        this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = string.Format("Guardando registros {0} de {1}", i, dtPagos.Rows.Count) });
                        // DBNull values become empty text and numbers use the current culture's
                        // format; values are written as they are, with no quoting.
                        string toWrite = string.Join("|", dr.ItemArray);
                        writer.WriteLine(toWrite);
                        i++;
                    }
                }
            }
            catch (Exception exc)
            {
                throw new Exception(string.Format("CreateTXTPagosERPNoEmitidos: {0}", exc.Message));
            }
        }

        /// <summary>
        /// Validates the rows of a DataTable by the same rules as CreateRow, taking column N as
        /// field N, and replaces dtLayoutPagos with the result. Unlike the file loads, it sets no
        /// No value, stores an empty file name, queues no file and fires only REFRESHSOURCE. Any
        /// failure, such as a source table with fewer than 32 columns, is thrown with a CreateRow
        /// prefix.
        /// </summary>
        public void CreateRowSQL(DataTable datos)
        {
            try
            {
                resultInfo = new CLS_Result_Info();
                this.CargarEstructuraTabla();
                var justCFDIVersion = new List<string> { "1.0", "1.2", "2.0" };
                int ImportedDocumentCounter = 0;
                foreach (DataRow row in datos.Rows)
                {
                    // A row whose version matches none of the list is skipped.
                    if (!justCFDIVersion.Any(row[1].ToString().Contains))
                        continue;



                    bool isError = false;
                    string error = "";
                    resultInfo.IsItCompany = true;

                    ImportedDocumentCounter++;
                    // Every cell is turned into text, with DBNull becoming empty, so a blank cell
                    // counts as a missing value in the checks below.
                    string[] datosArray = row.ItemArray.Select(s => s.ToString()).ToArray();

                    DataRow dr = dtLayoutPagos.NewRow();
                    double result = 0;
                    #region Datos

                    // The RFC ownership check works as in CreateRow: a foreign RFC clears
                    // IsItCompany, so that row does not count toward HasError.
                    if (datosArray[2] != null && datosArray[10] != null)
                    {
                        if (EsMultiempresa && dtEmpresas != null && dtEmpresas.Rows.Count > 0)
                        {
                            var foundRows = dtEmpresas.Select(String.Format("RFC = '{0}'", datosArray[2].ToString().Trim().ToUpper().Replace("'", "''"))).ToArray();
                            if (foundRows == null || foundRows.Length == 0)
                            {
                                isError = true;
                                error = error + "RFC no pertenece a la empresa, ";
                                resultInfo.IsItCompany = false;
                            }
                        }
                        else if (CompanyInfo.Rfc.ToUpper().Trim() != datosArray[2].ToString().Trim().ToUpper())
                        {
                            isError = true;
                            error = error + "RFC no pertenece a la empresa, ";
                            resultInfo.IsItCompany = false;
                        }
                    }
                    else
                    {
                        isError = true;
                        error = error + "RFC Empresa Obligatorio, ";
                    }

                    if (datosArray[1] != null)
                    {
                        if (!string.IsNullOrEmpty(datosArray[1].ToString().Trim()))
                        {
                            dr[1] = datosArray[1].ToString().Trim();
                        }
                        else
                        {
                            isError = true;
                            error = "Version, ";
                        }
                    }

                    if (datosArray[2] != null && !string.IsNullOrEmpty(datosArray[2].ToString().Trim()))
                    {
                        dr[2] = datosArray[2].ToString().Trim().ToUpper();
                    }

                    if (datosArray[3] != null)
                    {
                        if (!string.IsNullOrEmpty(datosArray[3].ToString().Trim()))
                        {
                            dr[3] = datosArray[3].ToString().Trim();
                        }
                        else
                        {
                            isError = true;
                            error = error + "Origen Comprobante, ";
                        }
                    }

                    if (datosArray[4] != null)
                    {
                        if (!string.IsNullOrEmpty(datosArray[4].ToString().Trim()))
                        {
                            dr[4] = datosArray[4].ToString().Trim();
                        }
                        else
                        {
                            isError = true;
                            error = error + "TipoComprobante, ";
                        }
                    }

                    if (datosArray[5] != null)
                    {
                        if (!string.IsNullOrEmpty(datosArray[5].ToString().Trim()))
                        {
                            dr[5] = datosArray[5].ToString().Trim();
                        }
                        else
                        {
                            isError = true;
                            error = error + "No. Documento de Pago, ";
                        }
                    }

                    if (datosArray[6] != null && !string.IsNullOrEmpty(datosArray[6].ToString().Trim()))
                    {
                        dr[6] = datosArray[6].ToString().Trim();
                    }

                    if (datosArray[7] != null && !string.IsNullOrEmpty(datosArray[7].ToString().Trim()))
                    {
                        dr[7] = datosArray[7].ToString().Trim();
                    }

                    if (datosArray[8] != null && !string.IsNullOrEmpty(datosArray[8].ToString().Trim()))
                    {
                        dr[8] = datosArray[8].ToString().Trim().ToUpper();
                    }

                    if (datosArray[9] != null && !string.IsNullOrEmpty(datosArray[9].ToString().Trim()))
                    {
                        dr[9] = datosArray[9].ToString().Trim();
                    }

                    if (datosArray[10] != null)
                    {
                        if (!string.IsNullOrEmpty(datosArray[10].ToString().Trim()))
                        {
                            dr[10] = datosArray[10].ToString().Trim().ToUpper();
                        }
                        else
                        {
                            isError = true;
                            error = error + "RFC Receptor, ";
                        }
                    }

                    if (datosArray[11] != null && !string.IsNullOrEmpty(datosArray[11].ToString().Trim()))
                    {
                        dr[11] = datosArray[11].ToString().Trim();
                    }

                    if (datosArray[12] != null)
                    {
                        if (!string.IsNullOrEmpty(datosArray[12].ToString().Trim()))
                        {
                            dr[12] = datosArray[12].ToString().Trim();
                        }
                        else
                        {
                            isError = true;
                            error = error + "Fecha Pago, ";
                        }
                    }

                    // As in CreateRow, Forma de pago is required only for versions containing
                    // '2.'.
                    if (datosArray[13] != null)
                    {
                        if (!string.IsNullOrEmpty(datosArray[13].ToString().Trim()))
                        {
                            dr[13] = datosArray[13].ToString().Trim();
                        }
                        else if (datosArray[1].ToString().Contains("2."))
                        {
                            isError = true;
                            error = error + "Forma de pago, ";
                        }
                    }

                    if (datosArray[14] != null)
                    {
                        if (!string.IsNullOrEmpty(datosArray[14].ToString().Trim()))
                        {
                            dr[14] = datosArray[14].ToString().Trim().ToUpper();
                        }
                        else
                        {
                            isError = true;
                            error = error + "Moneda, ";
                        }
                    }

                    if (datosArray[15] != null)
                    {
                        if (!string.IsNullOrEmpty(datosArray[15].ToString().Trim()))
                        {
                            result = 0;
                            if (double.TryParse(datosArray[15].ToString(), out result))
                            {
                                dr[15] = result;
                            }
                            else
                            {
                                isError = true;
                                error = "[Error de conversion de Tipo de Cambio] " + error;
                            }
                        }
                        else
                        {
                            isError = true;
                            error = error + "Tipo de Cambio, ";
                        }
                    }

                    if (datosArray[16] != null)
                    {
                        if (!string.IsNullOrEmpty(datosArray[16].ToString().Trim()))
                        {
                            result = 0;
                            if (double.TryParse(datosArray[16].ToString(), out result))
                            {
                                dr[16] = result;
                            }
                            else
                            {
                                isError = true;
                                error = "[Error de conversion de Monto Pago] " + error;
                            }
                        }
                        else
                        {
                            isError = true;
                            error = error + "Monto Pago, ";
                        }
                    }

                    if (datosArray[17] != null)
                    {
                        if (!string.IsNullOrEmpty(datosArray[17].ToString().Trim()))
                        {
                            dr[17] = datosArray[17].ToString().Trim();
                        }
                        else
                        {
                            isError = true;
                            error = error + "Fecha Registro, ";
                        }
                    }

                    // As in CreateRow, the invoice needs either its UUID or both Serie and Folio.
                    if (datosArray[18] != null)
                    {
                        if (!string.IsNullOrEmpty(datosArray[18].ToString().Trim()))
                        {
                            dr[18] = datosArray[18].ToString().Trim();
                        }
                        else
                        {
                            if (datosArray[20] == null || string.IsNullOrEmpty(datosArray[20].ToString().Trim()))
                            {
                                isError = true;
                                error = error + "Al no tener valor el UUID Factura la Serie Factura es obligatorio, ";
                            }
                        }
                    }

                    if (datosArray[19] != null)
                    {
                        if (!string.IsNullOrEmpty(datosArray[19].ToString().Trim()))
                        {
                            dr[19] = datosArray[19].ToString().Trim();
                        }
                        else
                        {
                            if (datosArray[20] == null || string.IsNullOrEmpty(datosArray[20].ToString().Trim()))
                            {
                                isError = true;
                                error = error + "Al no tener valor el UUID Factura el Folio Factura es obligatorio, ";
                            }
                        }
                    }

                    if (datosArray[20] != null)
                    {
                        if (!string.IsNullOrEmpty(datosArray[20].ToString().Trim()))
                        {
                            dr[20] = datosArray[20].ToString().Trim().ToUpper();
                        }
                        else
                        {
                            if (datosArray[18] == null || string.IsNullOrEmpty(datosArray[18].ToString().Trim()) || datosArray[19] == null || string.IsNullOrEmpty(datosArray[19].ToString().Trim()))
                            {
                                isError = true;
                                error = error + "Al no tener valor Serie y Folio Factura el UUID Factura es obligatorio, ";
                            }
                        }
                    }

                    if (datosArray[21] != null)
                    {
                        if (!string.IsNullOrEmpty(datosArray[21].ToString().Trim()))
                        {
                            dr[21] = datosArray[21].ToString().Trim();
                        }
                        else
                        {
                            isError = true;
                            error = error + "Fecha,  ";
                        }
                    }

                    if (datosArray[22] != null)
                    {
                        if (!string.IsNullOrEmpty(datosArray[22].ToString().Trim()))
                        {
                            dr[22] = datosArray[22].ToString().Trim().ToUpper();
                        }
                        else
                        {
                            isError = true;
                            error = error + "MonedaDR, ";
                        }
                    }

                    if (datosArray[23] != null)
                    {
                        if (!string.IsNullOrEmpty(datosArray[23].ToString().Trim()))
                        {
                            result = 0;
                            if (double.TryParse(datosArray[23].ToString(), out result))
                            {
                                dr[23] = result;
                            }
                            else
                            {
                                isError = true;
                                error = "[Error de conversion de Tipo de Cambio DR] " + error;
                            }
                        }
                        else
                        {
                            isError = true;
                            error = error + "Tipo de Cambio DR, ";
                        }
                    }

                    if (datosArray[24] != null && !string.IsNullOrEmpty(datosArray[24].ToString().Trim()))
                    {
                        dr[24] = datosArray[24].ToString().Trim();
                    }

                    if (datosArray[25] != null && !string.IsNullOrEmpty(datosArray[25].ToString().Trim()))
                    {
                        result = 0;
                        if (double.TryParse(datosArray[25].ToString(), out result))
                        {
                            dr[25] = result;
                        }
                        else
                        {
                            isError = true;
                            error = "[Error de conversion de Importe factura] " + error;
                        }
                    }

                    if (datosArray[26] != null)
                    {
                        if (!string.IsNullOrEmpty(datosArray[26].ToString().Trim()))
                        {
                            result = 0;
                            if (double.TryParse(datosArray[26].ToString(), out result))
                            {
                                dr[26] = result;
                            }
                            else
                            {
                                isError = true;
                                error = "[Error de conversion de Importe pagado] " + error;
                            }
                        }
                        else
                        {
                            isError = true;
                            error = error + "Importe Pagado, ";
                        }
                    }

                    if (datosArray[27] != null && !string.IsNullOrEmpty(datosArray[27].ToString().Trim()))
                    {
                        result = 0;
                        if (double.TryParse(datosArray[27].ToString(), out result))
                        {
                            dr[27] = result;
                        }
                        else
                        {
                            isError = true;
                            error = "[Error de conversion de Saldo factura] " + error;
                        }
                    }

                    if (datosArray[28] != null && !string.IsNullOrEmpty(datosArray[28].ToString().Trim()))
                    {
                        dr[28] = datosArray[28].ToString().Trim();
                    }

                    if (datosArray[29] != null && !string.IsNullOrEmpty(datosArray[29].ToString().Trim()))
                    {
                        dr[29] = datosArray[29].ToString().Trim();
                    }

                    // There is no source file here, so NombreArchivoOrigen is empty and nothing
                    // can be queued for moving.
                    dr[30] = "";
                    dr[31] = isError;
                    dr[32] = isError ? "Campos requeridos faltantes: " + error.Substring(0, error.Length - 1) : "OK";
                    // MetodoPago copies the raw cell object from column 30 without trimming, while
                    // Comentarios gets the trimmed text of column 31.
                    dr["MetodoPago"] = row[30];
                    if (datosArray[31] != null)
                    {
                        dr["Comentarios"] = datosArray[31].Trim();
                    }


                    dtLayoutPagos.Rows.Add(dr);
                    dtLayoutPagos.AcceptChanges();
                    error = "";
                    #endregion

                    if (resultInfo.IsItCompany == true)
                    {
                        // The flag is read back from the row just added, which is dr.
                        if (Convert.ToBoolean(dtLayoutPagos.Rows[dtLayoutPagos.Rows.Count - 1][31]) == true)
                        {
                            resultInfo.HasError = true;
                        }

                    }
                }

                // ErrorLoad is updated once after all rows. HasError is never reset within the
                // call, so a single failing company row marks the whole batch.
                resultInfo.ErrorLoad = (resultInfo.HasError || resultInfo.ErrorLoad);
                // Only REFRESHSOURCE is fired; this method sends no BEGIN, FINISHED or ERROR
                // event.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "REFRESHSOURCE", TableValue = dtLayoutPagos });
            }
            catch (Exception exc)
            {
                throw new Exception(string.Format("CreateRow: {0}", exc.Message));
            }
        }

        /// <summary>
        /// Same export as CreateTXTPagosERPNoEmitidos, but the file name adds
        /// _FacturasComplementarias after the Rfc. Its failures carry the
        /// CreateTXTPagosERPNoEmitidos prefix.
        /// </summary>
        public void CreateTXTFacturasERPNoEmitidos(DataTable dtPagos)
        {
            try
            {
                if (dtPagos == null || dtPagos.Rows.Count <= 0)
                    return;

                string outputPath = string.Format("{0}\\{1}_FacturasComplementarias.txt", ConfigInfo.ExitososPath, CompanyInfo.Rfc);
                try
                {
                    if (System.IO.File.Exists(outputPath))
                    {
                        System.IO.File.Delete(outputPath);
                    }
                }
                catch { }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRAMMESSAGE", MssgGral = "Generando Archivo TXT" });
                using (StreamWriter writer = new StreamWriter(outputPath))
                {
                    int i = 1;
                    foreach (DataRow dr in dtPagos.Rows)
                    {
                        this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = string.Format("Guardando registros {0} de {1}", i, dtPagos.Rows.Count) });
                        string toWrite = string.Join("|", dr.ItemArray);
                        writer.WriteLine(toWrite);
                        i++;
                    }
                }
            }
            catch (Exception exc)
            {
                throw new Exception(string.Format("CreateTXTPagosERPNoEmitidos: {0}", exc.Message));
            }
        }

        /// <summary>
        /// Builds two CSV reports from the reconciliation query: a summary with one line per
        /// payment document and a detail file. Tipo 'P' names them ResumenGlobal_&lt;RFC&gt;.csv
        /// and DetalladoGlobal_&lt;RFC&gt;.csv, while any other Tipo adds _C before the extension.
        /// The folder comes from a configuration read here, not from ConfigInfo. On failure the
        /// method may send a notification mail, then rethrows.
        /// </summary>
        public void CreateFileCsv(string Tipo, string IsSoloSAT)
        {
            // Declared outside the try so the catch block can rebuild the same file names. If the
            // failure happens before it is set, the names use an empty RFC, as in
            // ResumenGlobal_.csv.
            string RFCEmpresa = string.Empty;
            try
            {
                // The form is opened only when it is not already visible. The finally block closes
                // it whenever it is visible, so a form the caller already had open is closed as
                // well.
                if (this.LoadingSplash.IsSplashFormVisible == false)
                {
                    this.LoadingSplash.ShowWaitForm();
                }
                this.LoadingSplash.SetWaitFormCaption("Generando Archivo TXT");

                CLS_PagoConciliado_BAL ComplementosPagosBAL = new CLS_PagoConciliado_BAL();
                CLS_ConfigERPInfo config = new CLS_ConfigERP_BAL().GetEntityObjectTopOne();

                this.LoadingSplash.SetWaitFormCaption("Por favor espere...");
                this.LoadingSplash.SetWaitFormDescription("Obteniendo Conciliacion Global");

                string SoloSAT = "";
                // Only the text '1' selects SI; any other value, null included, gives NO.
                if (IsSoloSAT == "1")
                {
                    SoloSAT = "SI";
                }
                else
                {
                    SoloSAT = "NO";
                }

                DataSet ds = ComplementosPagosBAL.GetConciliacionPagos("", "", Tipo, "", "", SoloSAT);

                // Both tables must have rows; otherwise no file is written. The wait form
                // opened above is closed at the end.
                if (ds.Tables[0] != null && ds.Tables[1] != null && ds.Tables[0].Rows.Count > 0 && ds.Tables[1].Rows.Count > 0)
                {
                    // OrderTablesResumen reshapes ds.Tables[0] in place and returns it, adding the
                    // row numbers that the next Select relies on.
                    DataTable tb = OrderTablesResumen(ds.Tables[0], "Resumen");

                    // After numbering, No = 1 is the first row. The file name therefore uses that
                    // row's RFCEmpresa, with commas turned into spaces, even when later rows
                    // belong to other companies.
                    DataRow[] rows = tb.Select("No= 1");
                    foreach (DataRow rw in rows)
                    {
                        RFCEmpresa = rw["RFCEmpresa"].ToString().Replace(",", " ");
                    }
                    this.LoadingSplash.SetWaitFormCaption("Por favor espere...");
                    this.LoadingSplash.SetWaitFormDescription("Guardando Archivo CSV Resumen");

                    string path = string.Empty;
                    if (Tipo == "P")
                    {
                        path = string.Format("{0}\\{1}_{2}.csv", config.ExitososPath.ToString(), "ResumenGlobal",RFCEmpresa);
                    }
                    else
                    {
                        path = string.Format("{0}\\{1}_{2}_C.csv", config.ExitososPath.ToString(), "ResumenGlobal", RFCEmpresa);
                    }
                    
                    // Collapses the summary to one row per NoDocumentoPago before writing.
                    tb = GetPagosDT(tb);
                    // 'R' selects the summary column list in CSVResumenPagos. The detail call
                    // passes 'D', and any value other than 'R' uses the detail list.
                    CSVResumenPagos(tb, path, "R");

                    this.LoadingSplash.SetWaitFormCaption("Por favor espere...");
                    this.LoadingSplash.SetWaitFormDescription("Guardando Archivo CSV Detallado");

                    // The detail table is reshaped but not grouped, so it keeps one line per
                    // source row.
                    DataTable Detalle = OrderTablesResumen(ds.Tables[1], "Detalle");
                    if (Tipo == "P")
                    {
                        path = string.Format("{0}\\{1}_{2}.csv", config.ExitososPath.ToString(), "DetalladoGlobal", RFCEmpresa);
                    }
                    else
                    {
                        path = string.Format("{0}\\{1}_{2}_C.csv", config.ExitososPath.ToString(), "DetalladoGlobal", RFCEmpresa);
                    }
                    CSVResumenPagos(Detalle, path, "D");
                }
                //Finalizamos el Archivo CSV
            }
            catch(Exception exc)
            {
                // The configuration is read again inside the handler. An exception from these
                // reads, or from sending the mail, propagates in place of the original failure.
                CLS_ConfigERPInfo config = new CLS_ConfigERP_BAL().GetEntityObjectTopOne();
                CLS_ClientConfiguration EstuderBAL = new CLS_ClientConfiguration();
                CLS_EstuderConfigurationInfo EstuderInfo = EstuderBAL.GetConfig();


                CLS_EstuderConfigurationInfo _Info = new CLS_EstuderConfigurationInfo();
                CLS_ClientConfiguration _ConfigBAL = new CLS_ClientConfiguration();
                _Info = _ConfigBAL.GetConfig();
                // These names match the names written above.
                // File.GetLastWriteTime returns a fixed 1601 date for missing files, which is
                // never today, so missing files also trigger the mail.
                DateTime fecharesumen = System.IO.File.GetLastWriteTime(string.Format("{0}\\{1}_{2}{3}.csv", config.ExitososPath.ToString(), "ResumenGlobal", RFCEmpresa, Tipo == "P" ? "" : "_C"));
                DateTime fechadetalle = System.IO.File.GetLastWriteTime(string.Format("{0}\\{1}_{2}{3}.csv", config.ExitososPath.ToString(), "DetalladoGlobal", RFCEmpresa, Tipo == "P" ? "" : "_C"));

                // A mail is considered only when an SMTP login is configured and differs from one
                // fixed login value.
                if (_Info.SmtpLogin != "notificaciones@correo.example" && !string.IsNullOrEmpty(_Info.SmtpLogin))
                {



                    // Last-write times are compared with today as short date strings. Both files
                    // must have been written today to skip the mail, so a failure after both files
                    // were written sends nothing.
                    if (fecharesumen.ToShortDateString() != DateTime.Today.ToShortDateString()
                        || fechadetalle.ToShortDateString() != DateTime.Today.ToShortDateString())
                    {
                        List<string> EmailCC = new List<string>();
                        List<string> toList = new List<string>();


                        _Info = _ConfigBAL.GetConfig();
                        // AdministratorEmail is split on ';' without trimming, so a value ending
                        // in ';' also adds an empty entry.
                        if (!String.IsNullOrEmpty(_Info.AdministratorEmail.ToString()))
                        {
                            foreach (string Email in _Info.AdministratorEmail.ToString().Split(';'))
                            {
                                toList.Add(Email);
                            }

                        }
                        else
                        {
                            // Without an administrator list, the mail goes to the SMTP login
                            // itself.
                            toList.Add(_Info.SmtpLogin.ToString());
                        }

                        CLS_EstuderConfigurationInfo Configuracion = EstuderInfo;

                        string Mensajedetalle = "Estos Archivos no estan actualizados, por lo que la información puede estar desfasada, hubo un error al momento de crear estos archivos ya sea de la infraestructura o validación del sistema. Favor de contactar al administrador";

                        // The server, port, login, password and SSL flag passed here come from the
                        // configuration read at the start of the handler, and the subject ends
                        // with its ClientName.
                        CLS_Email.SendEmailMessage(Configuracion.SmtpServer,
                                          Configuracion.SmtpPort,
                                          Configuracion.SmtpLogin,
                                          Configuracion.SmtpPass,
                                          Configuracion.SmtpLogin.Trim(),
                                          "Archivos CSV",
                                          toList,
                                          string.Format("INFOSAT CREACION ARCHIVOS CSV -{0}", Configuracion.ClientName),
                                          Mensajedetalle, false, true, EmailCC, Configuracion.SmtpSSL);
                    }
                }
                // The rethrow happens whether or not a mail was sent, and the finally block then
                // closes the wait form.
                throw new Exception(string.Format("CreateFileCsv: {0}", exc.Message));
            }
            finally
            {
                if (this.LoadingSplash.IsSplashFormVisible == true)
                {
                    this.LoadingSplash.CloseWaitForm();
                }
            }
        }


        /// <summary>
        /// Writes Dt as a comma-separated file: a header line of column names, then one line per
        /// row. Values are joined without quoting, so the listed columns first have their commas
        /// replaced by spaces, and clean also replaces accented lowercase letters. These changes
        /// are written back into Dt itself. The file is overwritten as UTF-8 with a byte order
        /// mark. Every column named in the chosen branch must exist, or the method throws.
        /// </summary>
        public void CSVResumenPagos(DataTable Dt, string path, string tipo)
        {
            try
            {
                IEnumerable<string> columnNames = Dt.Columns.Cast<DataColumn>().
                                                  Select(column => column.ColumnName);
                using (StreamWriter writer = new StreamWriter(path, false, Encoding.UTF8))
                {
                    writer.WriteLine(string.Join(",", columnNames));
                    foreach (DataRow row in Dt.Rows)
                    {
                        #region Resumen
                        // The summary list matches the columns GetPagosDT produces. Numeric
                        // columns such as MontoPago are not in the list and are written in their
                        // default text form.
                        if (tipo == "R")
                        {
                            row["Selection"] = row["Selection"].ToString().Replace(",", " ");
                            row["No"] = row["No"].ToString().Replace(",", " ");
                            row["NoDocumentoPago"] = row["NoDocumentoPago"].ToString().Replace(",", " ");
                            row["RFCEmpresa"] = row["RFCEmpresa"].ToString().Replace(",", " ");
                            row["Clave"] = row["Clave"].ToString().Replace(",", " ");
                            row["RFC"] = row["RFC"].ToString().Replace(",", " ");
                            row["RazonSocial"] = clean(row["RazonSocial"].ToString());
                            row["FechaPago"] = row["FechaPago"].ToString().Replace(",", " ");
                            row["FormaPago"] = row["FormaPago"].ToString().Replace(",", " ");
                            row["Moneda"] = row["Moneda"].ToString().Replace(",", " ");
                            row["TipoComprobante"] = row["TipoComprobante"].ToString().Replace(",", " ");
                            row["TipoCambio"] = row["TipoCambio"].ToString().Replace(",", " ");
                            row["SeriePago"] = row["SeriePago"].ToString().Replace(",", " ");
                            row["FolioPago"] = row["FolioPago"].ToString().Replace(",", " ");
                            row["UUIDPago"] = row["UUIDPago"].ToString().Replace(",", " ");

                            #region XML
                            //PAGO

                            row["RFCReceptorSAT"] = row["RFCReceptorSAT"].ToString().Replace(",", " ");
                            row["RFCEmisorSAT"] = row["RFCEmisorSAT"].ToString().Replace(",", " ");
                            row["NombreEmisorSAT"] = clean(row["NombreEmisorSAT"].ToString());
                            row["UUIDPagoSAT"] = row["UUIDPagoSAT"].ToString().Replace(",", " ");
                            row["FechaPagoSAT"] = row["FechaPagoSAT"].ToString().Replace(",", " ");
                            row["FechaFacturacionSAT"] = row["FechaFacturacionSAT"].ToString().Replace(",", " ");
                            row["FechaTimbradoSAT"] = row["FechaTimbradoSAT"].ToString().Replace(",", " ");
                            row["MonedaSAT"] = row["MonedaSAT"].ToString().Replace(",", " ");
                            #endregion

                            #region Validaciones
                            //Validaciones
                            row["ExisteSAT"] = row["ExisteSAT"].ToString().Replace(",", " ");
                            row["DatosCorrectos"] = row["DatosCorrectos"].ToString().Replace(",", " ");
                            row["ExisteEmpresa"] = row["ExisteEmpresa"].ToString().Replace(",", " ");
                            #endregion

                            row["Notificar"] = row["Notificar"].ToString().Replace(",", " ");
                            row["CorreoProveedor"] = row["CorreoProveedor"].ToString().Replace(",", " ");
                            row["Plantilla1"] = row["Plantilla1"].ToString().Replace(",", " ");
                            row["Plantilla2"] = row["Plantilla2"].ToString().Replace(",", " ");
                            row["Plantilla3"] = row["Plantilla3"].ToString().Replace(",", " ");
                            row["Plantilla4"] = row["Plantilla4"].ToString().Replace(",", " ");
                            row["Plantilla5"] = row["Plantilla5"].ToString().Replace(",", " ");
                            row["Plantilla6"] = row["Plantilla6"].ToString().Replace(",", " ");
                            row["Mensajes"] = clean(row["Mensajes"].ToString());
                            row["Errores"] = clean(row["Errores"].ToString());

                            row["EstatusPagoSAT"] = row["EstatusPagoSAT"].ToString().Replace(",", " ");
                            // Because nothing is quoted, the comma replacements above are what
                            // keep each value in a single CSV column.
                            writer.WriteLine(string.Join(",", row.ItemArray));
                        }
                        #endregion
                        #region Detalle
                        else
                        {
                            row["Selection"] = row["Selection"].ToString().Replace(",", " ");
                            row["NoDocumentoPago"] = row["NoDocumentoPago"].ToString().Replace(",", " ");
                            row["RFCEmpresa"] = row["RFCEmpresa"].ToString().Replace(",", " ");
                            row["Clave"] = row["Clave"].ToString().Replace(",", " ");
                            row["RFC"] = row["RFC"].ToString().Replace(",", " ");
                            row["RazonSocial"] = clean(row["RazonSocial"].ToString());
                            row["FechaPago"] = row["FechaPago"].ToString().Replace(",", " ");
                            row["FormaPago"] = row["FormaPago"].ToString().Replace(",", " ");
                            row["Moneda"] = row["Moneda"].ToString().Replace(",", " ");
                            row["TipoComprobante"] = row["TipoComprobante"].ToString().Replace(",", " ");
                            row["MetodoPago"] = row["MetodoPago"].ToString().Replace(",", " ");
                            row["TipoCambio"] = row["TipoCambio"].ToString().Replace(",", " ");
                            row["SeriePago"] = row["SeriePago"].ToString().Replace(",", " ");
                            row["FolioPago"] = row["FolioPago"].ToString().Replace(",", " ");
                            row["UUIDPago"] = row["UUIDPago"].ToString().Replace(",", " ");
                            row["SerieFactura"] = row["SerieFactura"].ToString().Replace(",", " ");
                            row["FolioFactura"] = row["FolioFactura"].ToString().Replace(",", " ");
                            row["UUIDFactura"] = row["UUIDFactura"].ToString().Replace(",", " ");

                            row["MonedaDR"] = row["MonedaDR"].ToString().Replace(",", " ");
                            row["Parcialidad"] = row["Parcialidad"].ToString().Replace(",", " ");
                            row["Departamento"] = row["Departamento"].ToString().Replace(",", " ");
                            row["ReferenciaERP"] = row["ReferenciaERP"].ToString().Replace(",", " ");
                            row["FechaRegistro"] = row["FechaRegistro"].ToString().Replace(",", " ");
                            row["FechaFacturacion"] = row["FechaFacturacion"].ToString().Replace(",", " ");

                            row["Comentarios"] = clean(row["Comentarios"].ToString());

                            #region XML
                            //PAGO

                            row["RFCReceptorSAT"] = row["RFCReceptorSAT"].ToString().Replace(",", " ");
                            row["RFCEmisorSAT"] = row["RFCEmisorSAT"].ToString().Replace(",", " ");
                            row["NombreEmisorSAT"] = clean(row["NombreEmisorSAT"].ToString());
                            row["UUIDPagoSAT"] = row["UUIDPagoSAT"].ToString().Replace(",", " ");
                            // Non-blank SAT dates are parsed with Convert.ToDateTime under the
                            // current culture and rewritten as dd-MM-yyyy. A value that cannot be
                            // parsed throws and stops the file.
                            row["FechaPagoSAT"] = !string.IsNullOrWhiteSpace(row["FechaPagoSAT"].ToString())? Convert.ToDateTime(row["FechaPagoSAT"].ToString().Replace(",", " ")).ToString("dd-MM-yyyy") : "";
                            row["MonedaSAT"] = row["MonedaSAT"].ToString().Replace(",", " ");


                            //factura sat

                            row["UUIDFacturaSAT"] = row["UUIDFacturaSAT"].ToString().Replace(",", " ");
                            row["FechaFacturacionSAT"] = !string.IsNullOrWhiteSpace(row["FechaFacturacionSAT"].ToString()) ? Convert.ToDateTime(row["FechaFacturacionSAT"].ToString().Replace(",", " ")).ToString("dd-MM-yyyy") : "";
                            row["FechaTimbradoSAT"] = !string.IsNullOrWhiteSpace(row["FechaTimbradoSAT"].ToString()) ? Convert.ToDateTime(row["FechaTimbradoSAT"].ToString().Replace(",", " ")).ToString("dd-MM-yyyy") : "";
                            row["MonedaDRSAT"] = row["MonedaDRSAT"].ToString().Replace(",", " ");

                            #endregion

                            #region Validaciones
                            //Validaciones
                            row["ValidarExistencia"] = row["ValidarExistencia"].ToString().Replace(",", " ");
                            row["DatosCorrectos"] = row["DatosCorrectos"].ToString().Replace(",", " ");
                            row["ExisteEmpresa"] = row["ExisteEmpresa"].ToString().Replace(",", " ");
                            #endregion

                            row["Errores"] = clean(row["Errores"].ToString());
                            row["Mensajes"] = clean(row["Mensajes"].ToString());
                            row["EstatusPagoSAT"] = row["EstatusPagoSAT"].ToString().Replace(",", " ");
                            writer.WriteLine(string.Join(",", row.ItemArray));
                        }
                        #endregion
                    }
                }
            }
            catch (Exception exc)
            {
                throw new Exception("CSVResumenPagos: " + exc.Message);
            }

        }

        /// <summary>
        /// Replaces commas with spaces, then maps each accented lowercase letter in charsToRep to
        /// the plain letter at the same index in charsToRemove; both arrays hold 27 characters.
        /// 'Compañía, Educación' becomes 'Compania  Educacion', with two spaces where the comma and
        /// the following space were. Uppercase accented letters are left as they are.
        /// </summary>
        public static string clean(string s)
        {
            StringBuilder sb = new StringBuilder(s);

            sb.Replace(",", " ");

            char[] charsToRemove = new char[] {'a', 'a', 'a', 'a', 'a', 'a',
                    'c',
                    'e', 'e', 'e', 'e',
                    'i', 'i', 'i', 'i',
                    'n',
                    'o', 'o', 'o', 'o', 'o',
                    'u', 'u', 'u', 'u',
                    'y', 'y' };
            char[] charsToRep = new char[] {'à', 'á','â','ã','ä','å','ç',
                'é','è','ê','ë','ì','í','î','ï','ñ',
                'ò','ó','ô','ö','õ','ù','ú','û','ü','ý','ÿ'};



            // The two arrays are paired by index, so any letter added must go at the same position
            // in both.
            for (int i = 0; i < charsToRep.Length; i++)
            {
                sb.Replace(charsToRep[i], charsToRemove[i]);
            }
            return sb.ToString();
        }

        /// <summary>
        /// Reshapes a reconciliation table in place and returns the same instance. It adds a
        /// Selection column, moves columns to fixed positions, derives or renames some and drops
        /// others. TipoReporte 'Resumen' selects the summary layout, and any other value selects
        /// the detail layout. Every named column must exist, or an exception with this method's
        /// prefix is thrown. The resulting order is the order CSVResumenPagos writes.
        /// </summary>
        public DataTable OrderTablesResumen(DataTable tmp, string TipoReporte)
        {
            try
            {
                if (TipoReporte == "Resumen")
                {
                    // Selection is a string column filled with 'False', and No is an int column
                    // numbered below.
                    tmp.Columns.Add("Selection").SetOrdinal(0);
                    tmp.Columns.Add("No", typeof(int)).SetOrdinal(1);
                    tmp.Columns["NoDocumentoPago"].SetOrdinal(2);
                    tmp.Columns["RFCEmpresa"].SetOrdinal(3);
                    tmp.Columns["Clave"].SetOrdinal(4);
                    tmp.Columns["RFC"].SetOrdinal(5);
                    tmp.Columns["RazonSocial"].SetOrdinal(6);
                    tmp.Columns["FechaPago"].SetOrdinal(7);
                    tmp.Columns["FormaPago"].SetOrdinal(8);
                    tmp.Columns["Moneda"].SetOrdinal(9);
                    tmp.Columns["TipoComprobante"].SetOrdinal(10);
                    tmp.Columns["TipoCambio"].SetOrdinal(11);
                    tmp.Columns["MontoPago"].SetOrdinal(12);
                    tmp.Columns["SeriePago"].SetOrdinal(13);
                    tmp.Columns["FolioPago"].SetOrdinal(14);
                    tmp.Columns["UUIDPago"].SetOrdinal(15);

                    tmp.Columns["RFCReceptorSAT"].SetOrdinal(16);
                    tmp.Columns["RFCEmisorSAT"].SetOrdinal(17);
                    tmp.Columns["NombreEmisorSAT"].SetOrdinal(18);
                    tmp.Columns["UUIDPagoSAT"].SetOrdinal(19);
                    tmp.Columns["FechaPagoSAT"].SetOrdinal(20);
                    tmp.Columns["FechaFacturacionSAT"].SetOrdinal(21);
                    tmp.Columns["FechaTimbradoSAT"].SetOrdinal(22);
                    tmp.Columns["MonedaSAT"].SetOrdinal(23);
                    tmp.Columns["MontoPagoSAT"].SetOrdinal(24);

                    tmp.Columns["ExisteSAT"].SetOrdinal(25);
                    tmp.Columns["DatosCorrectos"].SetOrdinal(26);
                    tmp.Columns["ExisteEmpresa"].SetOrdinal(27);
                    tmp.Columns["Notificar"].SetOrdinal(28);
                    tmp.Columns["CorreoProveedor"].SetOrdinal(29);

                    tmp.Columns.Add("Plantilla1", typeof(string)).SetOrdinal(30);
                    tmp.Columns.Add("Plantilla2", typeof(string)).SetOrdinal(31);
                    tmp.Columns.Add("Plantilla3", typeof(string)).SetOrdinal(32);
                    tmp.Columns.Add("Plantilla4", typeof(string)).SetOrdinal(33);
                    tmp.Columns.Add("Plantilla5", typeof(string)).SetOrdinal(34);
                    tmp.Columns.Add("Plantilla6", typeof(string)).SetOrdinal(35);
                    tmp.Columns["Mensajes"].SetOrdinal(36);
                    // ErroresPago is renamed so the summary carries an Errores column, as the
                    // detail table does.
                    tmp.Columns["ErroresPago"].ColumnName = "Errores";
                    tmp.Columns["Errores"].SetOrdinal(37);
                    tmp.Columns["EstatusPagoSAT"].SetOrdinal(38);

                    int i = 0;
                    foreach (DataRow row in tmp.Rows)
                    {
                        #region Dependency_On_Mold_Version or User Profile
                        // Rows are numbered 1, 2, 3 in their current order, and CreateFileCsv then
                        // picks row 1 for the RFC.
                        row["No"] = i += 1;
                        row["Selection"] = "False";
                        // Each flag is a substring test on Plantillas: '1,3' gives SI for 1 and 3
                        // and NO for the rest, and '12' sets both 1 and 2.
                        row["Plantilla1"] = row["Plantillas"].ToString().Contains("1") ? "SI" : "NO";
                        row["Plantilla2"] = row["Plantillas"].ToString().Contains("2") ? "SI" : "NO";
                        row["Plantilla3"] = row["Plantillas"].ToString().Contains("3") ? "SI" : "NO";
                        row["Plantilla4"] = row["Plantillas"].ToString().Contains("4") ? "SI" : "NO";
                        row["Plantilla5"] = row["Plantillas"].ToString().Contains("5") ? "SI" : "NO";
                        row["Plantilla6"] = row["Plantillas"].ToString().Contains("6") ? "SI" : "NO";
                        #endregion

                        // GetPagosDT reads these columns with Field<double>, which throws on
                        // DBNull, so empty amounts become 0 here.
                        if (row["TipoCambio"] == DBNull.Value)
                        {
                            row["TipoCambio"] = 0;
                        }

                        if (row["MontoPago"] == DBNull.Value)
                        {
                            row["MontoPago"] = 0;
                        }

                        if (row["MontoPagoSAT"] == DBNull.Value)
                        {
                            row["MontoPagoSAT"] = 0;
                        }


                    }

                    tmp.Columns.Remove("OrigenComprobante");
                    tmp.Columns.Remove("TipoCambioSAT");
                    tmp.Columns.Remove("CambioEstatus");
                    tmp.Columns.Remove("Obligatorio");
                    tmp.Columns.Remove("SustitucionPago");
                    tmp.Columns.Remove("Plantillas");
                    // A column used by a DataRelation cannot be removed, so the Facturas relation
                    // is dropped from NUM_DOC's table first.
                    tmp.Columns["NUM_DOC"].Table.ChildRelations.Remove("Facturas");
                    tmp.Columns.Remove("NUM_DOC");
                }
                else
                {
                    tmp.Columns.Add("Selection").SetOrdinal(0);
                    tmp.Columns["NoDocumentoPago"].SetOrdinal(1);
                    tmp.Columns["RFCEmpresa"].SetOrdinal(2);
                    tmp.Columns["Clave"].SetOrdinal(3);
                    tmp.Columns["RFC"].SetOrdinal(4);
                    tmp.Columns["RazonSocial"].SetOrdinal(5);
                    tmp.Columns["FechaPago"].SetOrdinal(6);
                    tmp.Columns["FormaPago"].SetOrdinal(7);
                    tmp.Columns["Moneda"].SetOrdinal(8);
                    tmp.Columns["TipoComprobante"].SetOrdinal(9);
                    tmp.Columns["MetodoPago"].SetOrdinal(10);
                    tmp.Columns["TipoCambio"].SetOrdinal(11);
                    tmp.Columns["MontoPago"].SetOrdinal(12);
                    tmp.Columns["SeriePago"].SetOrdinal(13);
                    tmp.Columns["FolioPago"].SetOrdinal(14);
                    tmp.Columns["UUIDPago"].SetOrdinal(15);
                    tmp.Columns["SerieFactura"].SetOrdinal(16);
                    tmp.Columns["FolioFactura"].SetOrdinal(17);
                    tmp.Columns["UUIDFactura"].SetOrdinal(18);
                    tmp.Columns["MonedaDR"].SetOrdinal(19);
                    tmp.Columns["Parcialidad"].SetOrdinal(20);
                    tmp.Columns["Departamento"].SetOrdinal(21);
                    tmp.Columns["ReferenciaERP"].SetOrdinal(22);
                    tmp.Columns["FechaRegistro"].SetOrdinal(23);
                    tmp.Columns["FechaFacturacion"].SetOrdinal(24);
                    tmp.Columns["ImporteFactura"].SetOrdinal(25);
                    tmp.Columns["ImportePagado"].SetOrdinal(26);
                    tmp.Columns["SaldoFactura"].SetOrdinal(27);
                    tmp.Columns["Comentarios"].SetOrdinal(28);

                    tmp.Columns["RFCReceptorSAT"].SetOrdinal(29);
                    tmp.Columns["RFCEmisorSAT"].SetOrdinal(30);
                    tmp.Columns["NombreEmisorSAT"].SetOrdinal(31);
                    tmp.Columns["UUIDPagoSAT"].SetOrdinal(32);
                    tmp.Columns["FechaPagoSAT"].SetOrdinal(33);
                    tmp.Columns["MonedaSAT"].SetOrdinal(34);
                    tmp.Columns["UUIDFacturaSAT"].SetOrdinal(35);
                    tmp.Columns["FechaFacturacionSAT"].SetOrdinal(36);
                    tmp.Columns["FechaTimbradoSAT"].SetOrdinal(37);

                    tmp.Columns["MonedaDRSAT"].SetOrdinal(38);
                    tmp.Columns["ImportePagadoSAT"].SetOrdinal(39);
                    tmp.Columns["ImporteFacturaSAT"].SetOrdinal(40);
                    tmp.Columns["DiferenciaFactura"].SetOrdinal(41);

                    tmp.Columns["DiferenciaPago"].SetOrdinal(42);
                    // ExisteSAT is renamed for the detail layout, and the CSV detail branch refers
                    // to it as ValidarExistencia.
                    tmp.Columns["ExisteSAT"].ColumnName = "ValidarExistencia";
                    tmp.Columns["ValidarExistencia"].SetOrdinal(43);
                    tmp.Columns["DatosCorrectos"].SetOrdinal(44);
                    tmp.Columns["ExisteEmpresa"].SetOrdinal(45);
                    tmp.Columns["Errores"].SetOrdinal(46);
                    tmp.Columns["Mensajes"].SetOrdinal(47);
                    tmp.Columns["EstatusPagoSAT"].SetOrdinal(48);

                    tmp.Columns.Remove("OrigenComprobante");
                    tmp.Columns.Remove("Obligatorio");
                    tmp.Columns.Remove("CorreoProveedor");
                    tmp.Columns.Remove("Plantillas");
                    tmp.Columns.Remove("MetodoPagoSAT");
                    tmp.Columns.Remove("TipoCambioDRSAT");
                    tmp.Columns.Remove("FacturaObligatoria");
                    tmp.Columns.Remove("EstatusFacturaSAT");
                    tmp.Columns.Remove("EstatusFacturaERPEnSAT");
                    tmp.Columns.Remove("SustitucionFactura");
                    tmp.Columns.Remove("Notificar");
                    tmp.Columns.Remove("ExistePagoSAT");
                    tmp.Columns.Remove("TipoCambioSAT");
                    // These two columns may be absent, so they are removed only when present;
                    // every other removal here needs its column to exist.
                    if (tmp.Columns.Contains("FacturaObligatoria1"))
                    {
                        tmp.Columns.Remove("FacturaObligatoria1");
                    }
                    if (tmp.Columns.Contains("CambioEstatus1"))
                    {
                        tmp.Columns.Remove("CambioEstatus1");
                    }
                    tmp.Columns.Remove("CambioEstatus");
                    tmp.Columns.Remove("ExisteEmpresaPago");
                    tmp.Columns.Remove("DatosCorrectosPago");
                    tmp.Columns.Remove("NUM_DOC");
                    tmp.Columns.Remove("TipoCambioDR");                    
                    tmp.Columns.Remove("MontoPagoSAT");
                    tmp.Columns.Remove("TipoError");
                    foreach (DataRow row in tmp.Rows)
                    {
                        row["Selection"] = "False";
                    }
                }

                return tmp;
            }
            catch (Exception exc)
            {
                throw new Exception(string.Format("OrderTablesResumen: {0}", exc.Message));
            }
        }

        /// <summary>
        /// Groups the summary by NoDocumentoPago and keeps the first row's values for each
        /// document. Mensajes and Errores instead join the group's distinct values with '|', so
        /// Errores A, A and B give 'A|B'. Groups keep the order in which each document first
        /// appears, and No is the first row's number: rows 1 and 2 of one document and row 3 of
        /// another give numbers 1 and 3. A DBNull FechaPago throws.
        /// </summary>
        public DataTable GetPagosDT(DataTable dt)
        {
            try
            {
                var query = from o in dt.AsEnumerable()
                            group o by new
                            {
                                // The document number is the only grouping key, so all rows with a
                                // null NoDocumentoPago form one group.
                                Key1 = o.Field<string>("NoDocumentoPago"),

                            } into g
                            select new
                            {
                                Selection = g.First().Field<string>("Selection"),
                                No = Convert.ToInt32(g.First()["No"]),
                                NoDocumentoPago = g.First().Field<string>("NoDocumentoPago"),
                                RFCEmpresa = g.First().Field<string>("RFCEmpresa"),
                                Clave = g.First().Field<string>("Clave"),
                                RFC = g.First().Field<string>("RFC"),
                                RazonSocial = g.First().Field<string>("RazonSocial"),
                                FechaPago = Convert.ToDateTime(g.First().Field<DateTime>("FechaPago").ToString()),
                                FormaPago = g.First().Field<string>("FormaPago"),
                                Moneda = g.First().Field<string>("Moneda"),
                                TipoComprobante = g.First().Field<string>("TipoComprobante"),
                                TipoCambio = Convert.ToDouble(g.First().Field<double>("TipoCambio")),
                                MontoPago = Convert.ToDouble(g.First().Field<double>("MontoPago")),
                                SeriePago = g.First().Field<string>("SeriePago"),
                                FolioPago = g.First().Field<string>("FolioPago"),
                                UUIDPago = g.First().Field<string>("UUIDPago"),

                                RFCReceptorSAT = g.First().Field<string>("RFCReceptorSAT"),
                                RFCEmisorSAT = g.First().Field<string>("RFCEmisorSAT"),
                                NombreEmisorSAT = g.First().Field<string>("NombreEmisorSAT"),
                                UUIDPagoSAT = g.First()["UUIDPagoSAT"].ToString(),
                                FechaPagoSAT = !string.IsNullOrWhiteSpace(g.First()["FechaPagoSAT"].ToString()) ? Convert.ToDateTime(g.First()["FechaPagoSAT"].ToString()).ToString("dd-MM-yyyy") : "",
                                FechaFacturacionSAT = !string.IsNullOrWhiteSpace(g.First()["FechaFacturacionSAT"].ToString()) ? Convert.ToDateTime(g.First()["FechaFacturacionSAT"].ToString()).ToString("dd-MM-yyyy") : "",
                                FechaTimbradoSAT = !string.IsNullOrWhiteSpace(g.First()["FechaTimbradoSAT"].ToString()) ? Convert.ToDateTime(g.First()["FechaTimbradoSAT"].ToString()).ToString("dd-MM-yyyy") : "",
                                MonedaSAT = g.First().Field<string>("MonedaSAT"),
                                MontoPagoSAT = g.First().Field<double>("MontoPagoSAT"),

                                //Validaciones
                                ExisteSAT = g.First().Field<string>("ExisteSAT"),
                                DatosCorrectos = g.First().Field<string>("DatosCorrectos"),
                                ExisteEmpresa = g.First().Field<string>("ExisteEmpresa"),
                                Notificar = g.First().Field<string>("Notificar"),
                                CorreoProveedor = g.First().Field<string>("CorreoProveedor"),
                                Plantilla1 = g.First().Field<string>("Plantilla1"),
                                Plantilla2 = g.First().Field<string>("Plantilla2"),
                                Plantilla3 = g.First().Field<string>("Plantilla3"),
                                Plantilla4 = g.First().Field<string>("Plantilla4"),
                                Plantilla5 = g.First().Field<string>("Plantilla5"),
                                Plantilla6 = g.First().Field<string>("Plantilla6"),
                                Mensajes = string.Join("|", g.Select(i => i.Field<string>("Mensajes")).Distinct()),
                                Errores = string.Join("|", g.Select(i => i.Field<string>("Errores")).Distinct()),

                                EstatusPagoSAT = g.First().Field<string>("EstatusPagoSAT"),
                            };
                // The anonymous type's properties become the new table's columns, which
                // CSVResumenPagos then writes in column order.
                return ConvertToDataTable(query);
            }
            catch (Exception exc)
            {
                throw new Exception(string.Format("GetPagosDT: {0}",exc.Message));
            }
        }

        /// <summary>
        /// Creates one column per public property, using the property's type. It then adds one row
        /// per item, filling the values in the same property order; source is enumerated once by
        /// ToList.
        /// </summary>
        private DataTable ConvertToDataTable<TSource>(IEnumerable<TSource> source)
        {
            try
            {
                var props = typeof(TSource).GetProperties();

                var dt = new DataTable();
                dt.Columns.AddRange(
                  props.Select(p => new DataColumn(p.Name, p.PropertyType)).ToArray());

                source.ToList().ForEach(
                  i => dt.Rows.Add(props.Select(p => p.GetValue(i, null)).ToArray()));

                return dt;
            }
            catch (Exception exc)
            {
                throw new Exception(string.Format("ConvertToDataTable: {0}", exc.Message));
            }

        }


        /// <summary>
        /// SpreadsheetGear is tried first. Any exception from it falls back to ClosedXML, and only
        /// a failure of the fallback is reported.
        /// </summary>
        private DataSet GetExcelDataSet(string FileName)
        {
            try
            {
                DataSet ds = null;
                try
                {
                    ds = GetExcelData(FileName);
                }
                catch
                {
                    ds = GetExcelDataXLSX(FileName);
                }

                return ds;
            }
            catch (Exception exc)
            {
                throw new Exception(string.Format("GetExcelDataSet: {0}", exc.Message));
            }            
        }

        private DataSet GetExcelData(string FileName)
        {
            try
            {
                var wbook = Factory.GetWorkbook(FileName);
                // NoColumnHeaders keeps the first sheet row as data, so it reaches CreateRow like
                // every other row.
                return wbook.GetDataSet(GetDataFlags.NoColumnHeaders);
            }
            catch (Exception exc)
            {
                throw new Exception(exc.Message);
            }
        }

        /// <summary>
        /// Reads every worksheet into its own table of string columns named Column_0, Column_1 and
        /// so on, with one table row per used sheet row. A sheet with no used cells adds an empty
        /// table.
        /// </summary>
        private DataSet GetExcelDataXLSX(string FileName)
        {
            try
            {
                DataSet ds = null;
                using (XLWorkbook workbook = new XLWorkbook(FileName))
                {
                    var sheetsCount = workbook.Worksheets.Count();
                    ds = new DataSet(Path.GetFileName(FileName));
                    for (int j = 1; j <= sheetsCount; j++)
                    {
                        var worksheet = workbook.Worksheet(j);
                        // minColumns becomes the column number of the first cell visited, in the
                        // first row that has cells, and maxColumns becomes the highest column
                        // number of any cell.
                        Int32 minColumns = 0;
                        Int32 maxColumns = 0;
                        DataTable dt = new DataTable(worksheet.Name);
                        foreach (var row in worksheet.Rows())
                        {
                            foreach (var cell in row.Cells())
                            {
                                if (minColumns == 0)
                                {
                                    minColumns = cell.Address.ColumnNumber;
                                }
                                if (cell.Address.ColumnNumber > maxColumns)
                                {
                                    maxColumns = cell.Address.ColumnNumber;
                                }
                            }
                        }
                        // maxColumns columns are created, counted from column A, although copying
                        // starts at minColumns. With data only in columns C to F, six columns
                        // exist, the values from C onward fill Column_0 onward, and the last two
                        // columns stay DBNull, which TextToRow turns into empty fields.
                        for (int colIndex = 0; colIndex < maxColumns; colIndex++)
                        {
                            dt.Columns.Add(string.Format("Column_{0}", colIndex));
                        }
                        foreach (var row in worksheet.Rows())
                        {
                            dt.Rows.Add();
                            int rowIndex = 0;
                            foreach (var cell in row.Cells(minColumns, maxColumns))
                            {
                                dt.Rows[dt.Rows.Count - 1][rowIndex] = cell.Value.ToString();
                                rowIndex++;
                            }
                        }
                        worksheet = null;
                        ds.Tables.Add(dt);
                    }
                    workbook.Dispose();
                }
                return ds;
            }
            catch (Exception exc)
            {
                throw new Exception(string.Format("GetExcelDataXLSX: {0}", exc.Message));
            }
        }

        /// <summary>
        /// Reads the company list from EmpresasAuditaNETConfig.xml in the current working directory
        /// and returns its Sucursal table with an added RFC column. For each row, it selects that
        /// row's Proyecto as the global project and stores the company Rfc when the company record
        /// has an Id above 0; otherwise RFC stays DBNull. It returns null when the file is missing,
        /// has fewer than two tables or has no Sucursal rows.
        /// </summary>
        public DataTable CargarEmpresas()
        {
            // The project active on entry is saved so the finally block can select it again.
            string projectCode = LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode;
            try
            {
                //Definir objetos necesarios
                string companyPath = string.Format(@"EmpresasAuditaNETConfig.xml");
                DataSet dsCfgEmpresas;
                //Verificar que existe el archivo
                if (!System.IO.File.Exists(companyPath))
                    return null;
                //Inicializar DataSet de configuracion
                dsCfgEmpresas = new DataSet();
                //Leer XML con configuracion de empresas
                dsCfgEmpresas.ReadXml(companyPath);
                //Verificar que el archivo contiene la configuracion de empresas
                if (dsCfgEmpresas != null && dsCfgEmpresas.Tables.Count > 1 && dsCfgEmpresas.Tables["Sucursal"].Rows.Count > 0)
                {
                    dsCfgEmpresas.Tables["Sucursal"].Columns.Add("RFC", typeof(string));
                    foreach (DataRow rows in dsCfgEmpresas.Tables["Sucursal"].Rows)
                    {
                        //Seleccionar proyecto
                        VerifySelectProject(rows["Proyecto"].ToString());
                        // This local CompanyInfo is read under the row's project and does not
                        // touch the CompanyInfo property.
                        CLS_CompaniaBAL Company = new CLS_CompaniaBAL();
                        CLS_CompaniaInfo CompanyInfo = Company.GetCompaniaInfo();
                        if (CompanyInfo != null && CompanyInfo.Id > 0)
                        {
                            rows["RFC"] = CompanyInfo.Rfc;
                        }
                    }
                    return dsCfgEmpresas.Tables["Sucursal"];
                }
                else
                    return null;
            }
            catch (Exception exc)
            {
                throw new Exception(string.Format("LoadEmpresas: {0}", exc.Message));
            }
            finally
            {
                // This runs on every exit, the early null returns included, so each call
                // re-selects the saved project and checks its connection. An exception thrown here
                // replaces any exception from the try.
                VerifySelectProject(projectCode);
            }
        }

        /// <summary>
        /// Loads files for every company row into one shared table, selecting each row's project
        /// first so that the configuration read next belongs to that company. In folder mode
        /// filesPath is not used: each company's TxtPath is scanned, and a company with a blank
        /// TxtPath is skipped. The table and the result object are created before the try, so a
        /// failure there reaches the catch in LoadFiles.
        /// </summary>
        public void CargarDatosMultiempresa(string filesPath, bool IsFile = false)
        {
            string projectCode = LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode;
            // Cargar la estructura de la tabla destino
            this.CargarEstructuraTabla();
            resultInfo = new CLS_Result_Info();
            try
            {
                int ImportedDocumentCounter = 0;
                foreach (DataRow companyRow in this.dtEmpresas.Rows)
                {
                    //Seleccionar proyecto
                    VerifySelectProject(companyRow["Proyecto"].ToString());
                    // This local configuration only supplies TxtPath; files are still queued with
                    // the folders of the ConfigInfo property.
                    CLS_ConfigERPInfo ConfigInfo = new CLS_ConfigERP_BAL().GetEntityObjectTopOne();

                    if (!IsFile)
                    {
                        // Verificar si la ruta del txt esta bien
                        if (!string.IsNullOrEmpty(ConfigInfo.TxtPath.Trim()))
                        {
                            // Traer todos los archivos
                            var directory = new DirectoryInfo(ConfigInfo.TxtPath);
                            // BEGIN fires once for each company with a non-blank folder, so a
                            // receiver can get several BEGIN events in one load.
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "BEGIN" });

                            if (directory.GetFiles("*.txt").Length != 0 || directory.GetFiles("*.xls*").Length != 0)//.xls´s => .xlsx, .xlsb, .xlsm.
                            {
                                // In folder mode the counter keeps adding up across companies.
                                ImportedDocumentCounter = ImportedDocumentCounter + directory.GetFiles("*.txt").Length;
                                foreach (var file in directory.GetFiles("*.txt"))
                                {
                                    this.TextToRow(CallBack, file.FullName, file.Name);
                                }
                                ImportedDocumentCounter = ImportedDocumentCounter + directory.GetFiles("*.xls").Length;
                                foreach (var file in directory.GetFiles("*.xls*"))
                                {
                                    this.TextToRow(CallBack, file.FullName, file.Name);
                                }
                            }
                        }
                    }
                    else
                    {
                        // With IsFile, the same file list is read once for every company row. Each
                        // pass queues the same path again, replacing the earlier entry.
                        var arrFiles = filesPath.Split('|');
                        // In file mode the counter is set rather than added to, so it ends as the
                        // number of list entries.
                        ImportedDocumentCounter = arrFiles.Length;
                        foreach (string fileName in arrFiles)
                        {
                            var file = new FileInfo(fileName);
                            this.TextToRow(CallBack, fileName, file.Name);
                        }
                    }
                }

                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "REFRESHSOURCE", TableValue = dtLayoutPagos });
                // The FINISHED message covers all companies together. An exception in any company
                // stops the loop and sends ERROR instead.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED", MssgGral = ImportedDocumentCounter > 0 ? "Archivo(s) importado(s) correctamente." : "No se encontraron archivos validos" });
            }
            catch (Exception exc)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = string.Format("CargarDatos: {0}", exc.Message) });
            }
            finally
            {
                //Seleccionar
                VerifySelectProject(projectCode);
            }
        }

        /// <summary>
        /// Makes ProjectId, an integer in text form, the active project for the whole process by
        /// rewriting the CONFIG globals and their connection strings. The project comes from the
        /// local project list or, when the list lacks it, from the license service; an empty answer
        /// from the service throws. Every later data access uses the new settings, so callers that
        /// switch temporarily restore the earlier project themselves, as CargarEmpresas and
        /// CargarDatosMultiempresa do.
        /// </summary>
        public void VerifySelectProject(string ProjectId)
        {
            // Convert.ToInt32 throws on text that is not an integer, and that exception propagates
            // to the caller.
            CLS_ProjectInfo projInfo = new CLS_Project().GetProjectFromSys(Convert.ToInt32(ProjectId));
            if (projInfo == null)
            {
                //Si no existe en el archivo Projects.sys obtener la ifnromacion del servicio de licencias
                using (ConsoftLicenseService.Service client = new ConsoftLicenseService.Service())
                {
                    client.AuthSoapHdValue = new ConsoftLicenseService.AuthSoapHd();
                    // Both header credentials are passed through AES256_Decrypt and then Encrypt
                    // before the call.
                    client.AuthSoapHdValue.UserName = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("ENCRYPTED_SERVICE_USER_PLACEHOLDER"));
                    client.AuthSoapHdValue.Password = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("ENCRYPTED_SERVICE_PASSWORD_PLACEHOLDER"));
                    ConsoftLicenseService.CLS_ProjectInfo ProjectInfo = client.GetProject(Convert.ToInt32(ProjectId));
                    if (ProjectInfo == null)
                    {
                        throw new Exception(string.Format("No fue posible encontrar al proyecto [{0}] especificado en el Projects.sys", ProjectId));
                    }

                    //Todas las propiedades
                    projInfo = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();
                    projInfo.EstuderDatabase = ProjectInfo.EstuderDatabsase;
                    projInfo.PasswordDatabase = ProjectInfo.PasswordDatabase;
                    projInfo.EbookDatabase = ProjectInfo.EbookDatabase;
                    projInfo.PasswordPassword = ProjectInfo.PasswordPassword;
                    projInfo.ConfigurationName = ProjectInfo.ConfigurationName;
                    projInfo.PasswordServer = ProjectInfo.PasswordServer;
                    projInfo.PasswordUser = ProjectInfo.PasswordUser;
                    // A project that comes from the service gets IdSerial 0 and an empty
                    // LicenseSerial, so CONFIG.LicenseCode becomes '0'.
                    projInfo.IdSerial = 0;
                    projInfo.Id = ProjectInfo.Id;
                    projInfo.LicenseObjectId = ProjectInfo.LicenseObjectId;
                    projInfo.LicenseSerial = string.Empty;
                }
            }


            CONFIG.DbEstuder = projInfo.EstuderDatabase;
            CONFIG.DbPass = projInfo.PasswordDatabase;
            CONFIG.DbSystem = projInfo.EbookDatabase;
            CONFIG.Password = projInfo.PasswordPassword;
            CONFIG.ProjectName = projInfo.ConfigurationName;
            CONFIG.Server = projInfo.PasswordServer;
            CONFIG.Username = projInfo.PasswordUser;
            CONFIG.LicenseCode = projInfo.IdSerial.ToString();
            CONFIG.ProjectCode = projInfo.Id.ToString();
            CONFIG.LicenseObjectId = projInfo.LicenseObjectId;
            CONFIG.LicenseSerial = projInfo.LicenseSerial;
            // A user name selects SQL authentication. For example, server S, user u, password p
            // and database D give 'server=S;uid=u;pwd=p;database=D', with every part trimmed.
            // Without a user name, integrated security is used with the same server and database.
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
            // The pairing is SIST with the Estuder string, PASS with the Pass string, and BOOK
            // with the system string built from EbookDatabase.
            CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString;
            CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString;
            CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString;
            CONFIG.CLAVE_SISTEMA = AuditaNET.Properties.Resources.ProgramName;
            // Only the system connection is tested, and only after CONFIG has been rewritten. When
            // this throws, the globals already point at the new project until the caller selects
            // another one.
            if (!SqlHelper.VerifyDatabaseConnection(CONFIG.SystemConnectionString))
            {
                throw new Exception(string.Format("No fue posible contectarse al proyecto especificado: {0}", ProjectId));
            }
        }
    }
}
