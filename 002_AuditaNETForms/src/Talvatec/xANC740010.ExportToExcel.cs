/*
 * Exports payroll receipt rows from the SAT master data to Excel with ClosedXML and reports
 * progress through CallBack events with string step names. ExportToExcel runs one query per
 * calendar day and writes one workbook per day that has data. The first ExportToExcelByFile runs
 * one query over the whole range and writes parts of up to 300000 rows, one sheet per file. The
 * overload taking CLS_ConfigExportExcel hands the rows to CLS_Excel instead. All three report
 * errors as ERROR events rather than throwing, and only on the last or single run do they fire
 * FINISHED and HIDESPLASH and reselect the project code captured at the start.
 */
namespace AuditaNET.Forms.Talvatec
{
    using ClosedXML.Excel;
    using DevExpress.Dashboard.Data;
    using DevExpress.Pdf.Xmp;
    using DevExpress.XtraBars.Docking.Helpers;
    using DevExpress.XtraEditors;
    using DevExpress.XtraEditors.ButtonPanel;
    using DevExpress.XtraEditors.Controls;
    using Ionic.Zip;
    using Microsoft.Win32.TaskScheduler;
    using LORVAVEX.MINETRA.WinForms;
    using LORVAVEX.EVRERA.BackgroundTask;
    using static LORVAVEX.EVRERA.GLOBAL;
    using Oracle.ManagedDataAccess.Client;
    using System;
    using System.Data;
    using System.IO;
    using System.Linq;
    using System.Windows.Forms;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes;
    using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;

    public partial class xANC740010 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Walks every day from Fecha_inicial to fecha_final inclusive and queries that day's
        /// receipts. Each day with data becomes one file under the folder FinalFileName, holding
        /// one sheet or several 500000-row sheets. If Fecha_inicial is after fecha_final the loop
        /// never runs, so no file is written and no message appears, but the finally block still
        /// runs.
        /// </summary>
        public void ExportToExcel(string FinalFileName, DateTime Fecha_inicial, DateTime fecha_final, string EntFed, string TDocumento, string RFC, bool isMulti = false, bool isthelast = false, int numVuelta = 0)
        {
            // Captured before any per-month project lookup so that the finally block can reselect
            // it.
            string Proyecto = CONFIG.ProjectCode;
            try
            {
                // contadorHojas counts sheets in the current workbook, contador counts rows in the
                // current chunk, and parte numbers the chunks.
                int contadorHojas = 0, contador = 0;
                int filaReco = 1;
                int parte = 1;
                var m_gMaestraSAT_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL();
                int lastMonth = 0;
                int maxdays = 0;

                // The rules come from Temp\empresasConfig.xml under the startup folder; when that
                // file is missing, DataSetRules stays null, the per-month lookup is skipped and
                // the default project is used further down.
                string filepath = $"{Application.StartupPath}\\Temp";
                filepath = $"{filepath}\\{"empresasConfig.xml"}";
                string projConfig = string.Empty;
                string FinalFileNamebase = FinalFileName;
                bool flagAux = true;

                DataSet DataSetRules = null;

                if (File.Exists(filepath))
                {
                    DataSetRules = get_xml_data(filepath);
                }

                XLWorkbook workbook = null;

                for (DateTime i = Fecha_inicial; i <= fecha_final; i = i.AddDays(1))
                {
                    // lastMonth starts at 0, so the lookup runs on the first day and again
                    // whenever the month changes; a range over two months does two lookups. A null
                    // RFC throws here only when rules were loaded, and the catch below reports it
                    // as ERROR.
                    if (lastMonth != i.Month && DataSetRules != null)
                    {
                        projConfig = VerifySelectProject(i.Month, i.Year, RFC.ToUpper(), DataSetRules);
                        lastMonth = i.Month;
                    }

                    // flagAux starts true and is set true again at the end of every day, so each
                    // day starts its own workbook and file name.
                    if (flagAux)
                    {
                        // Only the empty, unsaved workbook of a day without data is still held
                        // here, because a saved workbook is already set to null.
                        workbook?.Dispose();
                        workbook = new XLWorkbook();

                        // Goes back to the base folder, since FinalFileName still holds the
                        // previous day's full path.
                        FinalFileName = FinalFileNamebase;

                        // Pads to two digits, for example month 3 becomes "03" and day 12 stays
                        // "12".
                        var sMonth = i.Month.ToString().Length < 2 ? $"0{i.Month.ToString()}" : i.Month.ToString();
                        var sDay = i.Day.ToString().Length < 2 ? $"0{i.Day.ToString()}" : i.Day.ToString();

                        // For day 5 of month 3 this gives "{year}_03-{month name}[Día
                        // 05]_{EntFed}_Recibos de Nómina", and "_OpcB.xlsx" is appended below.
                        string filename = $"{i.Year}_{sMonth}-{GetMonthName(i.Month)}[Día {sDay}]_{EntFed}_{"Recibos de Nómina"}";

                        FinalFileName = Path.Combine(FinalFileName, filename);

                        FinalFileName = $"{FinalFileName}_OpcB.xlsx";

                        contadorHojas = 0;

                        flagAux = false;
                    }

                    DateTime Ultimo_dia = new DateTime();

                    if (i.Month != 12)
                        Ultimo_dia = (new DateTime(i.Year, i.Month + 1, 1)).AddDays(-1);
                    else
                        Ultimo_dia = new DateTime(i.Year, i.Month, 31);

                    // Runs when no rule matched the month or there is no rules file: the captured
                    // project is selected and its CONN_STRING_BOOK is used.
                    if (String.IsNullOrWhiteSpace(projConfig))
                    {
                        VerifySelectProject(Proyecto);
                        projConfig = CONFIG.CONN_STRING_BOOK;
                    }

                    // In a chained run only the first pass (numVuelta 0) shows the loading screen;
                    // a single run fires it once per day.
                    if (numVuelta == 0 || !isMulti)
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING" });


                    // Produces text such as "{TDocumento} - 5-{month name}-{year}" for the day
                    // being read.
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS", StrValue = $"{TDocumento} - {i.Date.Day}-{i:MMMM}-{i.Year}" });

                    var dtRecibosNomina = new DataTable();
                    DataTable dts = new DataTable();

                    dts = null;


                    if (CurrentSatellite == SatelliteType.AuditaNET)
                    {
                        var nassaBal = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL();

                        // The emission-date check box picks GetNominaSAT; otherwise
                        // GetNominaSATFhaPago filters by payment date. Start and end are both i,
                        // so one day is read.
                        if (FhaEmisionCheckEdit.Checked)
                            dts = nassaBal.GetNominaSAT(i, i, EntFed, "1");
                        else
                            dts = GetNominaSATFhaPago(i, i, EntFed, "1");
                    }


                    // For Guardata no query runs in this method, so dts stays null and the day
                    // yields no sheet.
                    if (CurrentSatellite == SatelliteType.Guardata)
                    {
                        m_gMaestraBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
                    }



                    // A null or empty result adds no sheet, which leaves contadorHojas at 0 for
                    // the checks below.
                    if (dts != null && dts.Rows.Count > 0)
                    {
                        dtRecibosNomina = dts;
                        dts = null;
                        var limite = 500000;
                        // A worksheet holds at most 1048576 rows, so big days are split. For
                        // 1200000 rows, sheets of 500000, 500000 and 200000 rows are added with
                        // consecutive part numbers.
                        if (dtRecibosNomina.Rows.Count > limite)
                        {
                            var auxDt = dtRecibosNomina.Clone();
                            // filaReco is the 1-based position of the current row, so filaReco
                            // equal to Rows.Count marks the last row and flushes the partial
                            // chunk.
                            filaReco = 1;
                            dtRecibosNomina.AsEnumerable().ToList().ForEach(dtrow =>
                            {
                                #region excel

                                auxDt.ImportRow(dtrow);
                                // When the last row also fills the chunk, both tests are true but
                                // the chunk is flushed only once.
                                if (++contador == limite || filaReco == dtRecibosNomina.Rows.Count)
                                {
                                    var sDay = i.Day.ToString().Length >= 2 ? i.Day.ToString() : string.Format("0{0}", i.Day.ToString());
                                    var sMonth = i.Month.ToString().Length >= 2 ? i.Month.ToString() : string.Format("0{0}", i.Month.ToString());

                                    // ClosedXML names the sheet after TableName, and names must be
                                    // unique within a workbook; the part number keeps them apart,
                                    // for example "Fecha 05-03-{year}-Parte2".
                                    auxDt.TableName = string.Format("Fecha {0}-{1}-{2}-Parte{3}", sDay, sMonth, i.Year, parte);
                                    workbook.Worksheets.Add(auxDt);
                                    auxDt = new DataTable();
                                    // The clone copies the schema without rows, giving an empty
                                    // table for the next chunk.
                                    auxDt = dtRecibosNomina.Clone();
                                    contador = 0;
                                    // parte is declared outside the day loop and never reset
                                    // per day, so part numbers keep climbing across days;
                                    // contador is back at zero after each day's last sheet.
                                    parte++;
                                    contadorHojas++;
                                }
                                filaReco++;

                                #endregion
                            });
                        }
                        else
                        {
                            // With 500000 rows or fewer the day gets a single sheet without a part
                            // suffix.
                            var sDay = i.Day.ToString().Length < 2 ? string.Format("0{0}", i.Day.ToString()) : i.Day.ToString();
                            var sMonth = i.Month.ToString().Length < 2 ? string.Format("0{0}", i.Month.ToString()) : i.Month.ToString();

                            dtRecibosNomina.TableName = $"Fecha {sDay}-{sMonth}-{i.Year}";
                            workbook.Worksheets.Add(dtRecibosNomina);
                            contadorHojas++;
                        }

                        dtRecibosNomina = new DataTable();
                    }

                    // Only in a single run, and only when the final day itself produced no sheet.
                    if (contadorHojas == 0 && !isMulti && i == fecha_final)
                    {
                        FinalFileName = null;
                    }

                    // When the day produced no sheet, a fresh workbook is opened for the next day,
                    // so a later day with data gets its own file name.
                    if (contadorHojas == 0)
                    {
                        flagAux = true;
                    }

                    // Each day with data is saved straight away and the workbook is disposed and
                    // set to null, so the next day's step at the top does not dispose it twice.
                    if (contadorHojas != 0)
                    {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS2", StrValue = "Guardando información en disco" });
                        workbook.SaveAs(FinalFileName);
                        workbook.Dispose();
                        workbook = null;
                        flagAux = true;
                    }



                    dtRecibosNomina = new DataTable();

                    // The message is inside the try, so an exception on an earlier day skips it.
                    if (i == fecha_final)
                    {
                        MessageBox.Show("Proceso Finalizado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }

            }
            catch (Exception ex)
            {
                // The exception is not rethrown; files already saved for earlier days stay on
                // disk.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = $"ExportToExcel: {ex.Message}" });
            }
            finally
            {
                // In a chained run the splash stays up between passes and is closed only after the
                // pass marked isthelast.
                if (isthelast || !isMulti)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "HIDESPLASH" });
                    try
                    {
                        // This has its own try so that a failure here is reported as ERROR and
                        // ShowFileExport below still runs.
                        VerifySelectProject(Proyecto);
                    }
                    catch (Exception ex)
                    {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = $"ExportToExcel: {ex.Message}" });
                    }
                }

                // Only single exports show the result; multi-run callers handle that themselves.
                // FinalFileName is null here after an empty result.
                if (!isMulti)
                    ShowFileExport(FinalFileName);
            }
        }

        /// <summary>
        /// Runs one query for the whole range and splits the rows into files of up to 300000 rows,
        /// each holding one sheet. Each file name carries the start and end month names, the part
        /// number and the suffix "_OpcC". The chaining flags work as in ExportToExcel.
        /// </summary>
        public void ExportToExcelByFile(string FinalFileName, DateTime Fecha_inicial, DateTime fecha_final, string EntFed, string FhaPago, string RFC,
                                      bool isMulti = false, bool isthelast = false, int numVuelta = 0)
        {



            string Proyecto = CONFIG.ProjectCode;
            try
            {
                int contadorHojas = 0, contador = 0;
                int filaReco = 1;
                int parte = 1;
                var m_gMaestraSAT_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL();
                int lastMonth = 0;
                int maxdays = 0;

                string filepath = $"{Application.StartupPath}\\Temp";
                filepath = $"{filepath}\\{"empresasConfig.xml"}";
                string projConfig = string.Empty;
                // Keeps the base folder, because FinalFileName is rewritten for every part.
                string _FinalPath = FinalFileName;
                bool newFile = true;

                DataSet DataSetRules = null;

                if (File.Exists(filepath))
                {
                    DataSetRules = get_xml_data(filepath);
                }
                var auxDt = (DataTable)null;
                XLWorkbook workbook = null;
                // projConfig is still empty at this point, so the captured project is always
                // selected before the query.
                if (String.IsNullOrWhiteSpace(projConfig))
                {
                    VerifySelectProject(Proyecto);
                    projConfig = CONFIG.CONN_STRING_BOOK;
                }

                if (numVuelta == 0 || !isMulti)
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING" });

                // Shows one month name when both ends fall in the same month, otherwise the start
                // and end month names.
                if (Fecha_inicial.Month == fecha_final.Month)
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS", StrValue = $"Nomina - {fecha_final:MMMM}-{Fecha_inicial.Year}" });
                else
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS", StrValue = $"Nomina - {Fecha_inicial:MMMM}-{fecha_final:MMMM}-{Fecha_inicial.Year}" });

                var dtRecibosNomina = new DataTable();
                DataTable dts = new DataTable();

                dts = null;


                if (CurrentSatellite == SatelliteType.AuditaNET)
                {
                    var nassaBal = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL();

                    // The whole range is read in a single call, unlike the per-day loop above.
                    if (FhaEmisionCheckEdit.Checked)
                        dts = nassaBal.GetNominaSAT(Fecha_inicial, fecha_final, EntFed, "1");
                    else
                        dts = GetNominaSATFhaPago(Fecha_inicial, fecha_final, EntFed, "1");
                }


                if (CurrentSatellite == SatelliteType.Guardata)
                {
                    m_gMaestraBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
                }



                if (dts != null && dts.Rows.Count > 0)
                {
                    dtRecibosNomina = dts;
                    // filaReco starts at 0 and is incremented before the test, so it equals
                    // Rows.Count exactly on the last row.
                    var limite = 300000;
                    filaReco = 0;

                    dtRecibosNomina.AsEnumerable().ToList().ForEach(dtrow =>
                    {
                        #region excel
                        // newFile is true on the first row and after every saved part. It opens a
                        // new table, a new workbook and a name with the current part number, for
                        // example "..._Parte2_OpcC.xlsx".
                        if (newFile)
                        {
                            auxDt = dtRecibosNomina.Clone();
                            workbook = new XLWorkbook();
                            FinalFileName = _FinalPath;

                            var sMonth = Fecha_inicial.Month.ToString().Length >= 2 ? Fecha_inicial.Month.ToString() : string.Format("0{0}", Fecha_inicial.Month.ToString());
                            string filename = $"{Fecha_inicial.Year}_{GetMonthName(Fecha_inicial.Month)}-{GetMonthName(fecha_final.Month)}_{EntFed}_{"Recibos de Nómina"}";

                            FinalFileName = Path.Combine(FinalFileName, filename);
                            FinalFileName = $"{FinalFileName}_Parte{parte}_OpcC.xlsx";

                            contadorHojas = 0;

                            newFile = false;
                        }

                        auxDt.ImportRow(dtrow);

                        contador++;
                        filaReco++;

                        // A part is closed when it reaches 300000 rows, and at the last row only
                        // when the range is a single day. For longer ranges the remaining rows
                        // stay open and are saved by the block after the loop.
                        if (contador == limite || workbook != null && Fecha_inicial == fecha_final && dtRecibosNomina.Rows.Count == filaReco || workbook != null && Fecha_inicial == fecha_final && dtRecibosNomina.Rows.Count == 0)
                        {
                            // _FinalMonth is empty for a range within one month, so the sheet is
                            // "Mes 03-{year}-Parte1"; across months it becomes "Mes
                            // 03_04-{year}-Parte1".
                            var _FinalMonth = Fecha_inicial.Month == fecha_final.Month ? "" : fecha_final.Month.ToString().Length >= 2 ? fecha_final.Month.ToString() : string.Format("0{0}", fecha_final.Month.ToString());
                            var sDay = Fecha_inicial.Day.ToString().Length >= 2 ? Fecha_inicial.Day.ToString() : string.Format("0{0}", Fecha_inicial.Day.ToString());
                            var sMonth = Fecha_inicial.Month.ToString().Length >= 2 ? Fecha_inicial.Month.ToString() : string.Format("0{0}", Fecha_inicial.Month.ToString());

                            var MesName = sMonth;

                            if (!string.IsNullOrEmpty(_FinalMonth))
                                MesName = MesName + "_" + _FinalMonth;

                            auxDt.TableName = $"Mes {MesName}-{Fecha_inicial.Year}-Parte{parte}";

                            workbook.Worksheets.Add(auxDt);
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS2", StrValue = "Guardando información en disco" });
                            // Each part goes to its own file. Setting auxDt to null tells the
                            // block after the loop that nothing is pending.
                            workbook.SaveAs(FinalFileName);
                            newFile = true;
                            auxDt = null;
                            contador = 0;
                            parte++;
                            contadorHojas++;
                        }
                        #endregion

                    });
                }

                // contador is 0 when no rows were read or when the last row closed a part inside
                // the loop; in a single run ShowFileExport then receives null.
                if (contador == 0 && !isMulti)
                {
                    FinalFileName = null;
                }

                if (contadorHojas == 0)
                {
                    newFile = true;
                }

                // Saves the remaining rows. For 700000 rows over two months, Parte1 and Parte2 are
                // saved in the loop with 300000 rows each, and the last 100000 rows go to the
                // Parte3 file here. The Parte3 file name was set when row 600001 opened it, and
                // this sheet is named with unpadded months, "Fecha 3-4-{year}-Parte3".
                if (auxDt != null && workbook != null)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS2", StrValue = "Guardando información en disco" });
                    var sMonth = Fecha_inicial.Month.ToString().Length < 2 ? string.Format("0{0}", Fecha_inicial.Month.ToString()) : Fecha_inicial.Month.ToString();

                    auxDt.TableName = $"Fecha {Fecha_inicial.Month}-{fecha_final.Month}-{Fecha_inicial.Year}-Parte{parte}";
                    workbook.Worksheets.Add(auxDt);
                    workbook.SaveAs(FinalFileName);
                    newFile = true;
                }

                // Inside the try, so the message is skipped when an exception occurred.
                if (isthelast || !isMulti)
                {
                    MessageBox.Show("Proceso Finalizado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch (Exception ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = $"ExportToExcel: {ex.Message}" });
            }
            finally
            {
                // Same ending as ExportToExcel: close the splash only on the last or single run,
                // then reselect the captured project.
                if (isthelast || !isMulti)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "HIDESPLASH" });
                    try
                    {
                        VerifySelectProject(Proyecto);
                    }
                    catch (Exception ex)
                    {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = $"ExportToExcel: {ex.Message}" });
                    }
                }

                if (!isMulti)
                    ShowFileExport(FinalFileName);
            }
        }


        /// <summary>
        /// Runs the same setup and range query as the overload above, but writing is left to
        /// CLS_Excel.ExportReportToExcelToTable, which receives the configuration and the CallBack.
        /// </summary>
        public void ExportToExcelByFile(string FinalFileName, DateTime Fecha_inicial, DateTime fecha_final, string EntFed, string FhaPago, string RFC,
                                        CLS_ConfigExportExcel ConfigExportToExcel, bool isMulti = false, bool isthelast = false, int numVuelta = 0)
        {
            string Proyecto = CONFIG.ProjectCode;
            try
            {
                int contadorHojas = 0, contador = 0;
                int filaReco = 1;
                int parte = 1;
                var m_gMaestraSAT_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL();
                int lastMonth = 0;
                int maxdays = 0;

                string filepath = $"{Application.StartupPath}\\Temp";
                filepath = $"{filepath}\\{"empresasConfig.xml"}";
                string projConfig = string.Empty;
                string _FinalPath = FinalFileName;
                bool newFile = true;

                DataSet DataSetRules = null;

                if (File.Exists(filepath))
                {
                    DataSetRules = get_xml_data(filepath);
                }
                var auxDt = (DataTable)null;
                XLWorkbook workbook = null;
                if (String.IsNullOrWhiteSpace(projConfig))
                {
                    VerifySelectProject(Proyecto);
                    projConfig = CONFIG.CONN_STRING_BOOK;
                }

                if (numVuelta == 0 || !isMulti)
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING" });

                if (Fecha_inicial.Month == fecha_final.Month)
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS", StrValue = $"Nomina - {fecha_final:MMMM}-{Fecha_inicial.Year}" });
                else
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS", StrValue = $"Nomina - {Fecha_inicial:MMMM}-{fecha_final:MMMM}-{Fecha_inicial.Year}" });

                var dtRecibosNomina = new DataTable();
                DataTable dts = new DataTable();

                dts = null;


                if (CurrentSatellite == SatelliteType.AuditaNET)
                {
                    var nassaBal = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL();

                    if (FhaEmisionCheckEdit.Checked)
                        dts = nassaBal.GetNominaSAT(Fecha_inicial, fecha_final, EntFed, "1");
                    else
                        dts = GetNominaSATFhaPago(Fecha_inicial, fecha_final, EntFed, "1");
                }


                if (CurrentSatellite == SatelliteType.Guardata)
                {
                    m_gMaestraBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
                }



                if (dts != null && dts.Rows.Count > 0)
                {
                    // The export type is forced to eTable before the call. A null
                    // ConfigExportToExcel throws here only when rows were found, and the catch
                    // reports it as ERROR.
                    ConfigExportToExcel.ExportTypeToExcel = CLS_ConfigExportExcel.ExportType.eTable;
                    LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.ExportReportToExcelToTable(CallBack, ConfigExportToExcel, dts);


                }

                if (contador == 0 && !isMulti)
                {
                    FinalFileName = null;
                }

                if (contadorHojas == 0)
                {
                    newFile = true;
                }

                if (auxDt != null && workbook != null)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS2", StrValue = "Guardando información en disco" });
                    var sMonth = Fecha_inicial.Month.ToString().Length < 2 ? string.Format("0{0}", Fecha_inicial.Month.ToString()) : Fecha_inicial.Month.ToString();

                    auxDt.TableName = $"Fecha {Fecha_inicial.Month}-{fecha_final.Month}-{Fecha_inicial.Year}-Parte{parte}";
                    workbook.Worksheets.Add(auxDt);
                    workbook.SaveAs(FinalFileName);
                    newFile = true;
                }


                // Shown on the last or single run unless an exception skipped the rest of the try.
                if (isthelast || !isMulti)
                {
                    MessageBox.Show("Proceso Finalizado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch (Exception ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = $"ExportToExcel: {ex.Message}" });
            }
            finally
            {
                // Closes the splash and reselects the captured project exactly as the other two
                // exports do.
                if (isthelast || !isMulti)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "HIDESPLASH" });
                    try
                    {
                        VerifySelectProject(Proyecto);
                    }
                    catch (Exception ex)
                    {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = $"ExportToExcel: {ex.Message}" });
                    }
                }

                if (!isMulti)
                    ShowFileExport(FinalFileName);
            }
        }

        /// <summary>
        /// The designer's component container is disposed only on an explicit Dispose, not from a
        /// finalizer, and then the base form releases its own resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
