using ClosedXML.Excel;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.BackgroundTask;
using static LORVAVEX.EVRERA.GLOBAL;

using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace AuditaNET.Forms.Talvatec
{
    public partial class xANC710010 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Builds one workbook per calendar month of the range, named after the month of the day
        /// that opens it, with one sheet for each day that has rows; a day over 50000 rows is cut
        /// into several "Parte" sheets. The workbook is saved when the loop reaches the last day of
        /// a month or fecha_final and holds at least one sheet. FinalFileName is a base folder on
        /// entry and is rebuilt into a workbook path each time a workbook opens.
        /// </summary>
        public void ExportToExcelA(string FinalFileName, DateTime Fecha_inicial, DateTime fecha_final, string origen,
                                   string TDocumento, string RFCEmisor, string RFCReceptor, string RFC,
                                   bool isMulti = false, bool isthelast = false, int numVuelta = 0)
        {
            // Read before the try so the finally block can switch back to this project after the
            // loop has selected others month by month.
            string projectCode = CONFIG.ProjectCode;
            try
            {
                // contadorHojas counts sheets in the current workbook; contador and filaReco drive
                // the row split; parte is set only here, so part numbers keep rising across days
                // and months within one call.
                int contadorHojas = 0, contador = 0, filaReco = 1, parte = 1;
                CLS_gMaestraSAT_BAL gmaestraBAL = new CLS_gMaestraSAT_BAL();
                int mesAnterior = 0;
                int anioAnterior = 0;
                string cadena = string.Empty;
                string RutaBase = FinalFileName;
                bool nuevoArchivo = true;

                // Optional per-company settings; when the file is absent data stays null, cadena
                // stays blank and every day falls back to the entry project.
                var Oprutapath = Path.Combine(Application.StartupPath, "Temp");
                Oprutapath = Path.Combine(Oprutapath, "empresasConfig.xml");
                DataSet data = null;
                if (File.Exists(Oprutapath))
                {
                    data = get_xml_data(Oprutapath);
                }
                XLWorkbook workbook = null;

                // Fetched once per call; the named columns are removed from each day's table
                // before it is written.
                string[] campos = getColumnsRemove();

                // fecha advances by whole days and keeps Fecha_inicial's time of day, so the fecha
                // == fecha_final checks below match only when both dates carry the same time.
                for (DateTime fecha = Fecha_inicial; fecha <= fecha_final; fecha = fecha.AddDays(1))
                {
                    // With config loaded, this runs once per month change and stores
                    // VerifySelectProject's result in cadena; a null RFC throws at ToUpper and
                    // ends in the ERROR event. When data is null the condition holds every day but
                    // only mesAnterior changes.
                    if (mesAnterior != fecha.Month || data == null)
                    {
                        if (data != null)
                        {
                            cadena = VerifySelectProject(fecha.Month, fecha.Year, RFC.ToUpper(), data);
                        }
                        mesAnterior = fecha.Month;
                    }

                    #region MagicNewWork

                    // Runs on the first day and on the day after each save or empty month end.
                    // When exactly one of RFCEmisor and RFCReceptor is filled, that RFC becomes
                    // the file name inside the dated folder, e.g. RutaBase\2024_03-<month
                    // name>_origen_TDocumento\RFC_OpcA.xlsx; with both or neither filled the dated
                    // name itself ends in _OpcA.xlsx.
                    if (nuevoArchivo)
                    {
                        workbook = new XLWorkbook();
                        FinalFileName = RutaBase;
                        // Pads the month to two digits: 3 gives "03", 11 stays "11".
                        var mes = fecha.Month.ToString().Length < 2 ? string.Format("0{0}", fecha.Month.ToString()) : fecha.Month.ToString();
                        var folder = string.Format("{1}_{4}-{0}_{2}_{3}", GetMonthName(fecha.Month), fecha.Year, origen, TDocumento, mes);
                        if (string.IsNullOrWhiteSpace(RFCEmisor) && !string.IsNullOrWhiteSpace(RFCReceptor))
                        {
                            folder = Path.Combine(folder, RFCReceptor);
                        }
                        if (!string.IsNullOrWhiteSpace(RFCEmisor) && string.IsNullOrWhiteSpace(RFCReceptor))
                        {
                            folder = Path.Combine(folder, RFCEmisor);
                        }
                        FinalFileName = Path.Combine(FinalFileName, folder);
                        FinalFileName = string.Format("{0}_OpcA.xlsx", FinalFileName);
                        contadorHojas = 0;
                        nuevoArchivo = false;
                    }
                    #endregion

                    // Day number of the month's last day: for February 2024, March 1 minus one day
                    // gives the 29th; December is fixed at 31 because month + 1 would be 13, which
                    // the DateTime constructor rejects.
                    var ultimoDiaDelMes = new DateTime(1999, 1, 1);
                    if (fecha.Month != 12)
                        ultimoDiaDelMes = new DateTime(fecha.Year, fecha.Month + 1, 1).AddDays(-1);
                    else
                        ultimoDiaDelMes = new DateTime(fecha.Year, fecha.Month, 31);

                    // A blank cadena, from no config file or a blank result for the month, selects
                    // the entry project and takes its CONN_STRING_BOOK; once set, cadena stays
                    // until the next month change overwrites it.
                    if (string.IsNullOrWhiteSpace(cadena))
                    {
                        VerifySelectProject(projectCode);
                        cadena = CONFIG.CONN_STRING_BOOK;
                    }

                    // In a chain only the first pass raises SHOWLOADING; a standalone call raises
                    // it every day.
                    if (numVuelta == 0 || !isMulti) CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING" });

                    // Progress text such as "TDocumento - 5-<full month name>-2024"; the month
                    // name follows the current culture.
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "PROGRESS",
                        StrValue = TDocumento + " - " + fecha.Date.Day + "-" + fecha.ToString("MMMM") + "-" + fecha.Year
                    });

                    var dtComprobante = new DataTable();
                    var dtRecibosNomina = new DataTable();
                    //Empezar a obtener los datos procesar e insertar
                    dtComprobante = null;
                    // dtComprobante was just set to null, so only the AuditaNET branch below can
                    // fill it; under any other satellite, Guardata included, the day adds no
                    // sheet.
                    bool bolAuditaNET = CurrentSatellite == SatelliteType.AuditaNET;

                    if (bolAuditaNET)
                    {
                        var gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                        // Queries a single day by passing fecha as both ends of the range.
                        dtComprobante = gMaestraSAT_BAL.GetEncabezadoComprobantesSAT(fecha, fecha, origen, TDocumento, RFCEmisor, RFCReceptor);
                    }

                    bool bolGuardata = CurrentSatellite == SatelliteType.Guardata;
                    if (bolGuardata)
                    {
                        m_gMaestraBAL = new CLS_gMaestraBAL();

                    }

                    if (dtComprobante != null && dtComprobante.Rows.Count > 0)
                    {                        
                        // The table returned here is the one written; its row count decides
                        // between one sheet and several parts.
                        dtRecibosNomina = RemoveColumnByName(campos, dtComprobante);

                        var limite = 50000;
                        // Above 50000 rows the day is copied row by row into chunks: 120000 rows
                        // give two 50000-row sheets flushed at rows 50000 and 100000, and a third
                        // of 20000 flushed when filaReco reaches the row count.
                        if (dtRecibosNomina.Rows.Count > limite)
                        {
                            // filaReco is the 1-based position of the current row, so filaReco ==
                            // Rows.Count marks the last row and flushes a remainder shorter than
                            // the limit.
                            filaReco = 1;
                            // Clone copies only the schema, giving an empty chunk with the same
                            // columns.
                            var auxDt = dtRecibosNomina.Clone();
                            dtRecibosNomina.AsEnumerable().ToList().ForEach(dtrow =>
                            {
                                auxDt.ImportRow(dtrow);
                                contador++;
                                if (contador == limite || filaReco == dtRecibosNomina.Rows.Count)
                                {
                                    // Padded day and month, e.g. "Fecha 05-03-2024-Parte1";
                                    // ClosedXML uses the DataTable's TableName as the sheet name.
                                    var NameHoja = string.Format("Fecha {0}-{1}-{2}-Parte{3}",
                                                                (fecha.Day.ToString().Length < 2 ? string.Format("0{0}", fecha.Day.ToString()) : fecha.Day.ToString()),
                                                                (fecha.Month.ToString().Length < 2 ? string.Format("0{0}", fecha.Month.ToString()) : fecha.Month.ToString()),
                                                                fecha.Year,
                                                                parte);
                                    auxDt.TableName = NameHoja;
                                    workbook.Worksheets.Add(auxDt);
                                    auxDt = new DataTable();
                                    // A fresh clone for the next chunk, so the table just added to
                                    // the workbook receives no further rows.
                                    auxDt = dtRecibosNomina.Clone();
                                    // Reset per chunk; after the last row it is back at 0, ready
                                    // for the next day that needs splitting.
                                    contador = 0;
                                    parte++;
                                    contadorHojas++;
                                }
                                filaReco++;
                            });
                        }
                        else
                        {
                            // A day within the limit fits one sheet, e.g. "Fecha 05-03-2024".
                            var dataName = string.Format("Fecha {0}-{1}-{2}",
                                                        (fecha.Day.ToString().Length < 2 ? string.Format("0{0}", fecha.Day.ToString()) : fecha.Day.ToString()),
                                                        (fecha.Month.ToString().Length < 2 ? string.Format("0{0}", fecha.Month.ToString()) : fecha.Month.ToString()),
                                                        fecha.Year);
                            dtRecibosNomina.TableName = dataName;
                            workbook.Worksheets.Add(dtRecibosNomina);
                            contadorHojas++;
                            dtRecibosNomina = new DataTable();
                        }
                    }

                    //eliminar si no hay data, para dar mensaje y terminar
                    if (contadorHojas == 0 && !isMulti && fecha == fecha_final)
                    {
                        // This null path is what reaches ShowFileExport in the finally block.
                        FinalFileName = null;
                    }
                    // At a month end or fecha_final with no sheets nothing is saved and the next
                    // day opens a new workbook.
                    if (contadorHojas == 0 && (fecha.Day == ultimoDiaDelMes.Day || fecha == fecha_final))
                    {
                        nuevoArchivo = true;
                    }
                    // Day numbers are compared, so fecha.Day == ultimoDiaDelMes.Day holds only on
                    // the month's last day.
                    if (contadorHojas != 0 && (fecha.Day == ultimoDiaDelMes.Day || fecha == fecha_final))
                    {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo
                        {
                            StepCustom = "PROGRESS2",
                            StrValue = "Guardando información en disco"
                        });
                        // After SaveAs, nuevoArchivo makes the next day build a new workbook under
                        // that day's month name.
                        workbook.SaveAs(FinalFileName);
                        nuevoArchivo = true;
                    }

                    dtRecibosNomina = new DataTable();

                    // After the last day, the completion message is shown.
                    if (fecha == fecha_final)
                    {
                        // Raised on every pass that reaches fecha_final, chained or not, since the
                        // check ignores isMulti and isthelast.
                        MessageBox.Show("Proceso Finalizado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }

                }
            }
            catch (Exception ex)
            {
                // Any exception ends the loop; workbooks already saved stay on disk and the
                // message goes out as an ERROR event prefixed "ExportToExcel: ".
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = string.Format("ExportToExcel: {0}", ex.Message) });
            }
            finally
            {
                // Only the last call of a chain or a standalone call closes the progress display
                // and restores the entry project; a failure in that restore is reported rather
                // than thrown out of finally.
                if (isthelast || !isMulti)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "HIDESPLASH" });

                    try
                    {
                        VerifySelectProject(projectCode);
                    }
                    catch (Exception ex)
                    {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = string.Format("ExportToExcel: {0}", ex.Message) });
                    }
                }

                try
                {
                    // Chained calls pass nothing here; a standalone call passes the last built
                    // path or the null set above.
                    if (!isMulti) ShowFileExport(FinalFileName);
                }
                catch (Exception ex)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = string.Format("ExportToExcel: {0}", ex.Message) });
                }
            }
        }

        /// <summary>
        /// Same day walk and project handling as ExportToExcelA, but each day with rows is saved at
        /// once as its own workbook, and a day is cut into "Parte" sheets only above 500000 rows.
        /// </summary>
        public void ExportToExcel(string FinalFileName, DateTime Fecha_inicial, DateTime fecha_final, string origen,
                                  string TDocumento, string RFCEmisor, string RFCReceptor, string RFC, bool isMulti = false, bool isthelast = false, int numVuelta = 0)
        {
            string proyectCode = CONFIG.ProjectCode;
            try
            {
                int contadorHojas = 0, contador = 0, filaReco = 1, parte = 1;
                CLS_gMaestraSAT_BAL gmaestraBAL = new CLS_gMaestraSAT_BAL();
                int mesAnterior = 0;
                int anioAnterior = 0;
                string cadena = string.Empty;
                string RutaBase = FinalFileName;
                bool nuevoArchivo = true;

                var Oprutapath = Path.Combine(Application.StartupPath, "Temp");
                Oprutapath = Path.Combine(Oprutapath, "empresasConfig.xml");
                DataSet data = null;
                if (File.Exists(Oprutapath))
                {
                    data = get_xml_data(Oprutapath);
                }
                XLWorkbook workbook = null;

                string[] campos = getColumnsRemove();

                for (DateTime fecha = Fecha_inicial; fecha <= fecha_final; fecha = fecha.AddDays(1))
                {
                    if (mesAnterior != fecha.Month || data == null)
                    {
                        if (data != null)
                        {
                            cadena = VerifySelectProject(fecha.Month, fecha.Year, RFC.ToUpper(), data);
                        }
                        mesAnterior = fecha.Month;
                    }

                    #region MagicNewWork

                    // Runs every day, since both outcomes below set nuevoArchivo back to true; the
                    // path adds the padded day, e.g. RutaBase\2024_03-<month name>[Día
                    // 05]_origen_TDocumento_OpcB.xlsx, with the same single-RFC file name rule as
                    // ExportToExcelA.
                    if (nuevoArchivo)
                    {
                        workbook = new XLWorkbook();
                        FinalFileName = RutaBase;
                        var mes = fecha.Month.ToString().Length < 2 ? string.Format("0{0}", fecha.Month.ToString()) : fecha.Month.ToString();
                        var dia = fecha.Day.ToString().Length < 2 ? string.Format("0{0}", fecha.Day.ToString()) : fecha.Day.ToString();
                        var folder = string.Format("{1}_{4}-{0}[Día {5}]_{2}_{3}", GetMonthName(fecha.Month), fecha.Year, origen, TDocumento, mes, dia);
                        if (string.IsNullOrWhiteSpace(RFCEmisor) && !string.IsNullOrWhiteSpace(RFCReceptor))
                        {
                            folder = Path.Combine(folder, RFCReceptor);
                        }
                        if (!string.IsNullOrWhiteSpace(RFCEmisor) && string.IsNullOrWhiteSpace(RFCReceptor))
                        {
                            folder = Path.Combine(folder, RFCEmisor);
                        }
                        FinalFileName = Path.Combine(FinalFileName, folder);
                        FinalFileName = string.Format("{0}_OpcB.xlsx", FinalFileName);
                        // Reset with each daily workbook, so it counts only that day's sheets.
                        contadorHojas = 0;
                        nuevoArchivo = false;
                    }
                    #endregion

                    var ultimoDiaDelMes = new DateTime(1999, 1, 1);
                    if (fecha.Month != 12)
                        ultimoDiaDelMes = new DateTime(fecha.Year, fecha.Month + 1, 1).AddDays(-1);
                    else
                        ultimoDiaDelMes = new DateTime(fecha.Year, fecha.Month, 31);

                    if (string.IsNullOrWhiteSpace(cadena))
                    {
                        VerifySelectProject(proyectCode);
                        cadena = CONFIG.CONN_STRING_BOOK;
                    }

                    if (numVuelta == 0 || !isMulti) CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING" });

                    CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "PROGRESS",
                        StrValue = TDocumento + " - " + fecha.Date.Day + "-" + fecha.ToString("MMMM") + "-" + fecha.Year
                    });

                    var dtComprobante = new DataTable();
                    var dtRecibosNomina = new DataTable();
                    //Empezar a obtener los datos procesar e insertar
                    dtComprobante = null;
                    bool bolAuditaNET = CurrentSatellite == SatelliteType.AuditaNET;

                    if (bolAuditaNET)
                    {
                        var gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                        dtComprobante = gMaestraSAT_BAL.GetEncabezadoComprobantesSAT(fecha, fecha, origen, TDocumento, RFCEmisor, RFCReceptor);
                    }

                    bool bolGuardata = CurrentSatellite == SatelliteType.Guardata;
                    if (bolGuardata)
                    {
                        m_gMaestraBAL = new CLS_gMaestraBAL();

                    }

                    if (dtComprobante != null && dtComprobante.Rows.Count > 0)
                    {                        
                        dtRecibosNomina = RemoveColumnByName(campos, dtComprobante);
                        // Drops the reference to the fetched table once RemoveColumnByName's
                        // result is held.
                        dtComprobante = null;

                        // Ten times ExportToExcelA's limit; a day with 1200000 rows gives sheets
                        // of 500000, 500000 and 200000 in one workbook.
                        var limite = 500000;
                        if (dtRecibosNomina.Rows.Count > limite)
                        {
                            filaReco = 1;
                            var auxDt = dtRecibosNomina.Clone();
                            dtRecibosNomina.AsEnumerable().ToList().ForEach(dtrow =>
                            {
                                auxDt.ImportRow(dtrow);
                                contador++;
                                if (contador == limite || filaReco == dtRecibosNomina.Rows.Count)
                                {
                                    var NameHoja = string.Format("Fecha {0}-{1}-{2}-Parte{3}",
                                                                (fecha.Day.ToString().Length < 2 ? string.Format("0{0}", fecha.Day.ToString()) : fecha.Day.ToString()),
                                                                (fecha.Month.ToString().Length < 2 ? string.Format("0{0}", fecha.Month.ToString()) : fecha.Month.ToString()),
                                                                fecha.Year,
                                                                parte);
                                    auxDt.TableName = NameHoja;
                                    workbook.Worksheets.Add(auxDt);
                                    auxDt = new DataTable();
                                    auxDt = dtRecibosNomina.Clone();
                                    contador = 0;
                                    parte++;
                                    contadorHojas++;
                                }
                                filaReco++;
                            });
                        }
                        else
                        {
                            var dataName = string.Format("Fecha {0}-{1}-{2}",
                                                        (fecha.Day.ToString().Length < 2 ? string.Format("0{0}", fecha.Day.ToString()) : fecha.Day.ToString()),
                                                        (fecha.Month.ToString().Length < 2 ? string.Format("0{0}", fecha.Month.ToString()) : fecha.Month.ToString()),
                                                        fecha.Year);
                            dtRecibosNomina.TableName = dataName;
                            workbook.Worksheets.Add(dtRecibosNomina);
                            contadorHojas++;
                        }
                        dtRecibosNomina = new DataTable();
                    }

                    //eliminar si no hay data, para dar mensaje y terminar
                    if (contadorHojas == 0 && !isMulti && fecha == fecha_final)
                    {
                        FinalFileName = null;
                    }
                    // A day without sheets leaves its workbook unsaved; the next day replaces it.
                    if (contadorHojas == 0)
                    {
                        nuevoArchivo = true;
                    }
                    if (contadorHojas != 0)
                    {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo
                        {
                            StepCustom = "PROGRESS2",
                            StrValue = "Guardando información en disco"
                        });
                        // Each day with rows goes to its own file, and workbook is cleared so
                        // nothing of that day carries over.
                        workbook.SaveAs(FinalFileName);
                        workbook = null;
                        nuevoArchivo = true;
                    }

                    dtRecibosNomina = new DataTable();

                    if (fecha == fecha_final)
                    {
                        MessageBox.Show("Proceso Finalizado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }

                }
            }
            catch (Exception ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = string.Format("ExportToExcel: {0}", ex.Message) });
            }
            finally
            {
                if (isthelast || !isMulti)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "HIDESPLASH" });

                    try
                    {
                        VerifySelectProject(proyectCode);
                    }
                    catch (Exception ex)
                    {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = string.Format("ExportToExcel: {0}", ex.Message) });
                    }
                }

                try
                {
                    // When the loop completes on a standalone call, this is either the saved
                    // workbook of fecha_final's day or null when that day had no rows.
                    if (!isMulti) ShowFileExport(FinalFileName);
                }
                catch (Exception ex)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = string.Format("ExportToExcel: {0}", ex.Message) });
                }
            }
        }

        /// <summary>
        /// Collects rows across days into one table per file and saves a file whenever it reaches
        /// 300000 rows, so a workbook holds a single sheet and can span several days or months.
        /// Files are numbered by parte and named after the month of the day whose row opened them;
        /// leftover rows are written once fecha_final is reached.
        /// </summary>
        public void ExportToExcelByFile(string FinalFileName, DateTime Fecha_inicial, DateTime fecha_final, string origen,
                                        string TDocumento, string RFCEmisor, string RFCReceptor, string RFC, bool isMulti = false, bool isthelast = false, int numVuelta = 0)
        {
            string proyectCode = CONFIG.ProjectCode;
            try
            {
                // contador counts rows held in the open file across days, filaReco counts rows of
                // the current day, and parte numbers the files.
                int contadorHojas = 0, contador = 0, filaReco = 1, parte = 1;
                CLS_gMaestraSAT_BAL gmaestraBAL = new CLS_gMaestraSAT_BAL();

                int mesAnterior = 0;
                string cadena = string.Empty;
                string folderPath = FinalFileName;

                bool newFile = true;

                var Oprutapath = Path.Combine(Application.StartupPath, "Temp");
                Oprutapath = Path.Combine(Oprutapath, "empresasConfig.xml");
                DataSet data = null;
                if (File.Exists(Oprutapath))
                {
                    data = get_xml_data(Oprutapath);
                }
                // Declared outside the day loop so an unfinished file carries over from one day to
                // the next.
                DataTable auxDt = null;
                XLWorkbook workbook = null;
                for (DateTime fecha = Fecha_inicial; fecha <= fecha_final; fecha = fecha.AddDays(1))
                {
                    if (mesAnterior != fecha.Month || data == null)
                    {
                        if (data != null)
                        {
                            cadena = VerifySelectProject(fecha.Month, fecha.Year, RFC.ToUpper(), data);
                        }
                        mesAnterior = fecha.Month;
                    }

                    var ultimoDiaDelMes = new DateTime(1999, 1, 1);
                    if (fecha.Month != 12)
                        ultimoDiaDelMes = new DateTime(fecha.Year, fecha.Month + 1, 1).AddDays(-1);
                    else
                        ultimoDiaDelMes = new DateTime(fecha.Year, fecha.Month, 31);

                    if (string.IsNullOrWhiteSpace(cadena))
                    {
                        VerifySelectProject(proyectCode);
                        cadena = CONFIG.CONN_STRING_BOOK;
                    }

                    if (numVuelta == 0 || !isMulti) CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING" });

                    CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "PROGRESS",
                        StrValue = TDocumento + " - " + fecha.Date.Day + "-" + fecha.ToString("MMMM") + "-" + fecha.Year
                    });

                    var dtComprobante = new DataTable();
                    var dtRecibosNomina = new DataTable();
                    //Empezar a obtener los datos procesar e insertar
                    dtComprobante = null;
                    bool bolAuditaNET = CurrentSatellite == SatelliteType.AuditaNET;

                    if (bolAuditaNET)
                    {
                        var gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                        dtComprobante = gMaestraSAT_BAL.GetEncabezadoComprobantesSAT(fecha, fecha, origen, TDocumento, RFCEmisor, RFCReceptor);
                    }

                    bool bolGuardata = CurrentSatellite == SatelliteType.Guardata;
                    if (bolGuardata)
                    {
                        m_gMaestraBAL = new CLS_gMaestraBAL();
                    }

                    if (dtComprobante != null && dtComprobante.Rows.Count > 0)
                    {
                        string[] campos = getColumnsRemove();
                        dtRecibosNomina = RemoveColumnByName(campos, dtComprobante);

                        var limite = 300000;
                        // Restarted each day so it can be compared with that day's row count.
                        filaReco = 0;

                        dtRecibosNomina.AsEnumerable().ToList().ForEach(dtrow =>
                        {
                            // The first row, and the first row after each save, opens a new
                            // workbook and an empty clone of the current day's table; rows of
                            // later days are imported into that clone. The path follows the
                            // monthly pattern with a file number, e.g. RutaBase\2024_03-<month
                            // name>_origen_TDocumento_Parte1_OpcC.xlsx, and the same single-RFC
                            // file name rule.
                            if (newFile)
                            {
                                auxDt = dtRecibosNomina.Clone();
                                workbook = new XLWorkbook();
                                FinalFileName = folderPath;
                                var mes = fecha.Month.ToString().Length < 2 ? string.Format("0{0}", fecha.Month.ToString()) : fecha.Month.ToString();
                                var folder = string.Format("{1}_{4}-{0}_{2}_{3}", GetMonthName(fecha.Month), fecha.Year, origen, TDocumento, mes);
                                if (string.IsNullOrWhiteSpace(RFCEmisor) && !string.IsNullOrWhiteSpace(RFCReceptor))
                                {
                                    folder = Path.Combine(folder, RFCReceptor);
                                }
                                if (!string.IsNullOrWhiteSpace(RFCEmisor) && string.IsNullOrWhiteSpace(RFCReceptor))
                                {
                                    folder = Path.Combine(folder, RFCEmisor);
                                }
                                FinalFileName = Path.Combine(FinalFileName, folder);
                                FinalFileName = string.Format("{0}_Parte{1}_OpcC.xlsx", FinalFileName, parte);
                                contadorHojas = 0;
                                newFile = false;
                            }

                            auxDt.ImportRow(dtrow);
                            contador++;
                            filaReco++;

                            // Flushes at 300000 rows or at the last row of fecha_final's day.
                            // Example: 200000 rows on an earlier day and 150000 on the final day
                            // fill the first file at the final day's 100000th row (Parte1); the
                            // other 50000 open Parte2, saved at the final day's last row.
                            if (contador == limite || (workbook != null && fecha == fecha_final && dtRecibosNomina.Rows.Count == filaReco) || (workbook != null && fecha == fecha_final && dtRecibosNomina.Rows.Count == 0))
                            {
                                // Month and year of the day being processed at the flush, e.g.
                                // "Fecha 03-2024-Parte1", which can differ from the month in the
                                // file name.
                                var NameHoja = string.Format("Fecha {0}-{1}-Parte{2}",
                                                            (fecha.Month.ToString().Length < 2 ? string.Format("0{0}", fecha.Month.ToString()) : fecha.Month.ToString()),
                                                             fecha.Year,
                                                            parte);
                                auxDt.TableName = NameHoja;
                                workbook.Worksheets.Add(auxDt);

                                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                                {
                                    StepCustom = "PROGRESS2",
                                    StrValue = "Guardando información en disco"
                                });
                                workbook.SaveAs(FinalFileName);

                                newFile = true;
                                // Clearing auxDt keeps the end-of-range block below from saving
                                // the same rows again.
                                auxDt = null;
                                contador = 0;
                                parte++;
                                contadorHojas++;
                            }
                        });
                    }

                    //eliminar si no hay data, para dar mensaje y terminar
                    if (contador == 0 && !isMulti && fecha == fecha_final)
                    {
                        FinalFileName = null;
                    }

                    if (contadorHojas == 0 && fecha == fecha_final)
                    {
                        newFile = true;
                    }

                    // Runs only when fecha_final's day brought no rows, since a final day with
                    // rows flushes at its last row and clears auxDt; e.g. 200000 rows on an
                    // earlier day and none on the final day are saved here as Parte1.
                    if (fecha == fecha_final && auxDt != null && workbook != null)
                    {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo
                        {
                            StepCustom = "PROGRESS2",
                            StrValue = "Guardando información en disco"
                        });
                        var mes = fecha.Month.ToString().Length < 2 ? string.Format("0{0}", fecha.Month.ToString()) : fecha.Month.ToString();

                        auxDt.TableName = string.Format("Fecha {0}-{1}-Parte{2}",
                                                        mes,
                                                        fecha.Year,
                                                        parte);
                        workbook.Worksheets.Add(auxDt);
                        workbook.SaveAs(FinalFileName);
                        newFile = true;
                    }

                    // Unlike the other two exports, the message appears only on the last or a
                    // standalone call.
                    if (fecha == fecha_final && (isthelast || !isMulti))
                    {
                        MessageBox.Show("Proceso Finalizado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }

                }
            }
            catch (Exception ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = string.Format("ExportToExcel: {0}", ex.Message) });
            }
            finally
            {
                // Same closing order as the other exports: completion events, then the project
                // restore, then ShowFileExport for a standalone call.
                if (isthelast || !isMulti)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "HIDESPLASH" });

                    try
                    {
                        VerifySelectProject(proyectCode);
                    }
                    catch (Exception ex)
                    {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = string.Format("ExportToExcel: {0}", ex.Message) });
                    }
                }

                try
                {
                    if (!isMulti) ShowFileExport(FinalFileName);
                }
                catch (Exception ex)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = string.Format("ExportToExcel: {0}", ex.Message) });
                }
            }
        }
    }
}
