/*
 * Exports payroll receipt rows to Excel workbooks through ClosedXML, in three ways: one workbook
 * per day of a date range, one workbook per block of rows over the whole range, or by handing the
 * whole table to CLS_Excel. Each export picks the query from FhaEmisionCheckEdit: GetNominaSAT by
 * emission date or GetNominaSATFhaPago by payment date. Progress goes to the host through
 * CallBack.FireEvent step strings. In its finally block, each method restores the project that was
 * selected on entry and, outside a multi-run, opens the resulting file with ShowFileExport. The
 * isMulti, isthelast and numVuelta parameters let one caller chain several exports: SHOWLOADING
 * fires only when numVuelta is 0, and FINISHED and HIDESPLASH fire only on the last run.
 */
using System;
using System.IO;
using System.Data;
using System.Windows;
using System.Windows.Forms;
using System.Linq;

using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Columns;






using LORVAVEX.MINETRA.WinForms;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using DevExpress.XtraEditors;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes;
using LORVAVEX.EVRERA.Classes;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using ClosedXML.Excel;

using LORVAVEX.EVRERA.BackgroundTask;
using Ionic;

using SpreadsheetGear;


namespace AuditaNET.Forms
{
    public partial class xANC740010 : eBookGeneralRibbonForm
    {

        #region Metodos

        /// <summary>
        /// Writes one workbook per day from Fecha_inicial to fecha_final, inclusive, into the
        /// folder given by FinalFileName. A day whose row count exceeds 500000 is split across
        /// several sheets of the same workbook. TDocumento only labels the progress text. RFC,
        /// upper-cased, picks the per-month project from the empresas config file.
        /// </summary>
        public void ExportToExcel(string FinalFileName, DateTime Fecha_inicial, DateTime fecha_final, string EntFed, string TDocumento, string RFC, bool isMulti = false, bool isthelast = false, int numVuelta = 0)
        {
            // The project selected on entry is kept so that the finally block can reselect it,
            // whatever the loop switched to.
            string currentProject = CONFIG.ProjectCode;
            try
            {
                int contadorHojas = 0;
                int contador = 0;
                int filaReco = 1;
                int parte = 1;

                CLS_gMaestraSAT_BAL MaestraBal = new CLS_gMaestraSAT_BAL();

                int currentmonth = 0;
                int currentyear = 0;
                string projectNow = string.Empty;
                string FinalPath = FinalFileName;
                bool newFile = true;

                // The config is read from Temp\empresasConfig.xml under the application startup
                // folder. When that file is missing, dsEmpresasConfig stays null, the per-month
                // project lookup is skipped, and the loop falls back to currentProject.
                string pathconfempresas = Path.Combine(System.Windows.Forms.Application.StartupPath, "Temp");
                pathconfempresas = Path.Combine(pathconfempresas, "empresasConfig.xml");
                DataSet dsEmpresasConfig = null;

                if (File.Exists(pathconfempresas))
                {
                    dsEmpresasConfig = get_xml_data(pathconfempresas);
                }
                XLWorkbook workbook = null;

                // If Fecha_inicial is later than fecha_final, the loop body never runs. The
                // finally block still fires the closing events, and outside a multi-run
                // ShowFileExport receives FinalFileName unchanged, which is still the folder path.
                for (DateTime fecha_inicial = Fecha_inicial; fecha_inicial <= fecha_final; fecha_inicial = fecha_inicial.AddDays(1))
                {
                    // The lookup runs only when the month number changes, so a range of 31 days
                    // spanning two months calls VerifySelectProject twice.
                    if (currentmonth != fecha_inicial.Month && dsEmpresasConfig != null)
                    {
                        projectNow = VerifySelectProject(fecha_inicial.Month, fecha_inicial.Year, RFC.ToUpper(), dsEmpresasConfig);
                        currentmonth = fecha_inicial.Month;
                    }

                    // newFile is true on the first day and after every day, because both the
                    // empty-day branch and the save branch set it again. Each day therefore starts
                    // a fresh workbook and resets contadorHojas, so the sheet count always refers
                    // to the current day only.
                    if (newFile)
                    {
                        workbook = new XLWorkbook();
                        FinalFileName = FinalPath;
                        // Month and day are zero-padded to two digits: month 3 becomes "03" and
                        // day 12 stays "12".
                        string strMonth = fecha_inicial.Month.ToString().Length < 2 ? string.Format("0{0}", fecha_inicial.Month.ToString()) : fecha_inicial.Month.ToString();
                        string strDay = fecha_inicial.Day.ToString().Length < 2 ? string.Format("0{0}", fecha_inicial.Day.ToString()) : fecha_inicial.Day.ToString();
                        string fileName = string.Format("{1}_{4}-{0}[Día {5}]_{2}_{3}", GetMonthName(fecha_inicial.Month), fecha_inicial.Year, EntFed, "Recibos de Nómina", strMonth, strDay);

                        FinalFileName = Path.Combine(FinalFileName, fileName);

                        FinalFileName = string.Format("{0}_OpcB.xlsx", FinalFileName);

                        contadorHojas = 0;
                        newFile = false;
                    }

                    DateTime dtTempfechaFinal = new DateTime(1999, 01, 01);

                    if (fecha_inicial.Month != 12)
                    {
                        dtTempfechaFinal = new DateTime(fecha_inicial.Year, fecha_inicial.Month + 1, 01).AddDays(-1);
                    }
                    else
                    {
                        dtTempfechaFinal = new DateTime(fecha_inicial.Year, fecha_inicial.Month, 31);
                    }


                    // If the monthly lookup returned nothing, or never ran, the project captured
                    // on entry is reselected and projectNow takes its connection string. This
                    // keeps it non-empty until a later month's lookup returns empty again.
                    if (string.IsNullOrWhiteSpace(projectNow))
                    {
                        VerifySelectProject(currentProject);
                        projectNow = CONFIG.CONN_STRING_BOOK;
                    }

                    // This call sits inside the day loop, so SHOWLOADING is fired again for every
                    // day whenever numVuelta is 0 or isMulti is false.
                    if (numVuelta == 0 || !isMulti) CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING" });
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS", StrValue = TDocumento + " - " + fecha_inicial.Date.Day.ToString() + "-" + fecha_inicial.ToString("MMMM") + "-" + fecha_inicial.Year.ToString() });

                    DataTable dt = new DataTable();
                    DataTable dtRecibosNomina = new DataTable();
                    dt = null;


                    // Only this branch assigns dt. Both queries are asked for a single day, with
                    // the same date as start and end.
                    if (CurrentSatellite == SatelliteType.AuditaNET)
                    {
                        CLS_gMaestraSAT_BAL MaBAL = new CLS_gMaestraSAT_BAL();

                        if (FhaEmisionCheckEdit.Checked) { dt = MaBAL.GetNominaSAT(fecha_inicial, fecha_inicial, EntFed, "1"); }
                        else { dt = GetNominaSATFhaPago(fecha_inicial, fecha_inicial, EntFed, "1"); }
                    }

                    if (CurrentSatellite == SatelliteType.Guardata)
                    {
                        m_gMaestraBAL = new CLS_gMaestraBAL();
                    }

                    // A null or empty result adds no sheet, which leaves contadorHojas at 0 for
                    // the day.
                    if (dt != null && dt.Rows.Count > 0)
                    {

                        dtRecibosNomina = dt;
                        dt = null;
                        // Each sheet holds at most 500000 rows, which stays below the
                        // 1,048,576-row limit of an .xlsx worksheet.
                        int limite = 500000;

                        // Example: 1,200,000 rows give three sheets of 500000, 500000 and 200000
                        // rows, named Parte1 to Parte3 on the first split day.
                        if (dtRecibosNomina.Rows.Count > limite)
                        {
                            // Clone copies only the schema. Rows are imported one by one, so auxDt
                            // gathers the current block.
                            DataTable auxDt = dtRecibosNomina.Clone();
                            filaReco = 1;

                            dtRecibosNomina.AsEnumerable().ToList().ForEach(dtrow =>
                            {
                                auxDt.ImportRow(dtrow);
                                contador++;
                                // filaReco is set to 1 before the loop and is only incremented
                                // after this check, so at the check it equals the 1-based position
                                // of the current row. The last row therefore flushes whatever
                                // remains even when the block is short of limite.
                                if (contador == limite || filaReco == dtRecibosNomina.Rows.Count)
                                {
                                    string _day = fecha_inicial.Day.ToString().Length >= 2 ? fecha_inicial.Day.ToString() : string.Format("0{0}", fecha_inicial.Day.ToString());
                                    string _month = fecha_inicial.Month.ToString().Length >= 2 ? fecha_inicial.Month.ToString() : string.Format("0{0}", fecha_inicial.Month.ToString());
                                    // Day and month are zero-padded, giving, for example, "Fecha
                                    // 05-03-2024-Parte2" as the sheet name.
                                    auxDt.TableName = string.Format("Fecha {0}-{1}-{2}-Parte{3}", _day, _month, fecha_inicial.Year, parte);
                                    workbook.Worksheets.Add(auxDt);
                                    auxDt = new DataTable();

                                    auxDt = dtRecibosNomina.Clone();
                                    contador = 0;
                                    // parte and contador are declared outside the day loop and
                                    // are never reset per day, so the part numbers carry over
                                    // from one split day to the next.
                                    parte++;
                                    contadorHojas++;
                                }
                                filaReco++;
                            });
                        }
                        else
                        {
                            string _day = fecha_inicial.Day.ToString().Length < 2 ? string.Format("0{0}", fecha_inicial.Day.ToString()) : fecha_inicial.Day.ToString();
                            string _month = fecha_inicial.Month.ToString().Length < 2 ? string.Format("0{0}", fecha_inicial.Month.ToString()) : fecha_inicial.Month.ToString();
                            // A day that fits in one sheet gets no Parte suffix, for example
                            // "Fecha 05-03-2024".
                            dtRecibosNomina.TableName = string.Format("Fecha {0}-{1}-{2}", _day, _month, fecha_inicial.Year);
                            workbook.Worksheets.Add(dtRecibosNomina);
                            contadorHojas++;
                        }

                        dtRecibosNomina = new DataTable();
                    }

                    // This applies only when the last day itself produced no sheet in a single
                    // run. FinalFileName is then cleared, so ShowFileExport receives null even if
                    // earlier days saved files.
                    if (contadorHojas == 0 && !isMulti && fecha_inicial == fecha_final)
                    {
                        FinalFileName = null;
                    }

                    // When the current day is empty and no sheet has been added, a new workbook is
                    // requested for the next day, so a later day with data gets its own file name.
                    if (contadorHojas == 0)
                    {
                        newFile = true;
                    }

                    if (contadorHojas != 0)
                    {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS2", StrValue = "Guardando información en disco" });
                        // The workbook is written to disk as soon as the day is finished. After
                        // that, only the file name survives the iteration, so ShowFileExport later
                        // receives the last saved path.
                        workbook.SaveAs(FinalFileName);
                        workbook = null;
                        newFile = true;
                    }

                    dtRecibosNomina = new DataTable();

                    // When the last day of the range is reached, the user is told that the process
                    // finished.
                    if (fecha_inicial == fecha_final)
                    {
                        // The dialog is shown inside the try block, before the finally block fires
                        // FINISHED and HIDESPLASH. It also appears on every run of a multi-export,
                        // not only the last one.
                        System.Windows.Forms.MessageBox.Show("Proceso Finalizado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }

                }
            }
            catch (Exception ex)
            {
                // Any exception ends the day loop. Files saved for earlier days stay on disk, and
                // the finally block still runs.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = string.Format("ExportToExcel: {0}", ex.Message) });
            }
            finally
            {
                // Closing events and restoring the entry project happen only for a single run or
                // the last run of a chain. A failure while restoring the project is reported as
                // ERROR instead of escaping the finally block.
                if (isthelast || !isMulti)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "HIDESPLASH" });
                    try
                    {
                        VerifySelectProject(currentProject);
                    }
                    catch (Exception ex)
                    {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = string.Format("ExportToExcel: {0}", ex.Message) });
                    }
                }
                // In a multi-run no file is opened here.
                if (!isMulti)
                    ShowFileExport(FinalFileName);
            }
        }

        /// <summary>
        /// Queries the whole range once and writes the rows to workbooks of at most 300000 rows
        /// each. Every block is saved to its own file, numbered Parte1, Parte2 and so on. FhaPago
        /// and RFC are not read by this overload.
        /// </summary>
        public void ExportToExcelByFile(string FinalFileName, DateTime Fecha_inicial, DateTime fecha_final, string EntFed, string FhaPago, string RFC, bool isMulti = false, bool isthelast = false, int numVuelta = 0)
        {
            string currentProject = CONFIG.ProjectCode;
            try
            {
                int contadorHojas = 0;
                int contador = 0;
                int filaReco = 1;
                int parte = 1;

                CLS_gMaestraSAT_BAL MaestraBal = new CLS_gMaestraSAT_BAL();

                int currentmonth = 0;
                int currentyear = 0;
                string projectNow = string.Empty;
                string _FinalPath = FinalFileName;
                bool newFile = true;

                string pathconfempresas = Path.Combine(System.Windows.Forms.Application.StartupPath, "Temp");
                pathconfempresas = Path.Combine(pathconfempresas, "empresasConfig.xml");
                DataSet dsEmpresasConfig = null;

                if (File.Exists(pathconfempresas))
                {
                    dsEmpresasConfig = get_xml_data(pathconfempresas);
                }

                DataTable auxDt = null;
                XLWorkbook workbook = null;
                // projectNow has just been set to empty, so this branch always runs and reselects
                // the project that was current on entry.
                if (string.IsNullOrWhiteSpace(projectNow))
                {
                    VerifySelectProject(currentProject);
                    projectNow = CONFIG.CONN_STRING_BOOK;
                }

                if (numVuelta == 0 || !isMulti) CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING" });

                // The progress text names one month when both dates fall in the same month number,
                // and otherwise names start and end months with the start year.
                if (Fecha_inicial.Month == fecha_final.Month)
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS", StrValue = "Nomina - " + fecha_final.ToString("MMMM") + "-" + Fecha_inicial.Year.ToString() });
                else
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS", StrValue = "Nomina - " + Fecha_inicial.ToString("MMMM") + "-" + fecha_final.ToString("MMMM") + "-" + Fecha_inicial.Year.ToString() });


                DataTable dt = new DataTable();
                DataTable dtRecibosNomina = new DataTable();
                dt = null;

                if (CurrentSatellite == SatelliteType.AuditaNET)
                {
                    CLS_gMaestraSAT_BAL MaBAL = new CLS_gMaestraSAT_BAL();

                    // Unlike ExportToExcel, a single query covers the whole range from
                    // Fecha_inicial to fecha_final.
                    if (FhaEmisionCheckEdit.Checked) { dt = MaBAL.GetNominaSAT(Fecha_inicial, fecha_final, EntFed, "1"); }
                    else { dt = GetNominaSATFhaPago(Fecha_inicial, fecha_final, EntFed, "1"); }
                }

                if (CurrentSatellite == SatelliteType.Guardata)
                {
                    m_gMaestraBAL = new CLS_gMaestraBAL();
                }

                if (dt != null && dt.Rows.Count > 0)
                {

                    dtRecibosNomina = dt;

                    int limite = 300000;
                    // filaReco starts at 0 and is incremented before the check, so at the check it
                    // equals the number of rows already imported.
                    filaReco = 0;
                    dtRecibosNomina.AsEnumerable().ToList().ForEach(dtrow =>
                    {
                        // A new workbook and a new, empty copy of the schema are created for each
                        // block. The file name carries the current parte, so blocks never share a
                        // file.
                        if (newFile)
                        {
                            auxDt = dtRecibosNomina.Clone();
                            workbook = new XLWorkbook();
                            FinalFileName = _FinalPath;
                            string strMonth = Fecha_inicial.Month.ToString().Length < 2 ? string.Format("0{0}", Fecha_inicial.Month.ToString()) : Fecha_inicial.Month.ToString();
                            string _mesnfecha = string.Format("{1}_{0}-{4}_{2}_{3}", GetMonthName(Fecha_inicial.Month), Fecha_inicial.Year, EntFed, "Recibos de Nómina", GetMonthName(fecha_final.Month));

                            FinalFileName = Path.Combine(FinalFileName, _mesnfecha);

                            FinalFileName = string.Format("{0}_Parte{1}_OpcC.xlsx", FinalFileName, parte);

                            contadorHojas = 0;
                            newFile = false;
                        }

                        auxDt.ImportRow(dtrow);
                        contador++;
                        filaReco++;
                        // A block is written as soon as it reaches 300000 rows. The last partial
                        // block is written here only when start and end dates are equal. In every
                        // other case the remainder is left in auxDt for the save after the loop.
                        if (contador == limite ||
                            workbook != null && Fecha_inicial == fecha_final && dtRecibosNomina.Rows.Count == filaReco ||
                            workbook != null && Fecha_inicial == fecha_final && dtRecibosNomina.Rows.Count == 0)
                        {
                            // str holds the padded end month only when it differs from the start
                            // month. With January to March 2024, the sheet is named "Mes
                            // 01_03-2024-Parte1", and with one month, "Mes 01-2024-Parte1".
                            string str = Fecha_inicial.Month == fecha_final.Month ? "" : fecha_final.Month.ToString().Length >= 2 ? fecha_final.Month.ToString() : string.Format("0{0}", fecha_final.Month.ToString());
                            string _day = Fecha_inicial.Day.ToString().Length >= 2 ? Fecha_inicial.Day.ToString() : string.Format("0{0}", Fecha_inicial.Day.ToString());
                            string _month = Fecha_inicial.Month.ToString().Length >= 2 ? Fecha_inicial.Month.ToString() : string.Format("0{0}", Fecha_inicial.Month.ToString());
                            string _mesnuevo = _month;
                            if (str != "")
                            {
                                _mesnuevo = _mesnuevo + "_" + str;
                            }
                            auxDt.TableName = string.Format("Mes {0}-{1}-Parte{2}", _mesnuevo, Fecha_inicial.Year, parte);
                            workbook.Worksheets.Add(auxDt);


                            CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS2", StrValue = "Guardando información en disco" });
                            workbook.SaveAs(FinalFileName);

                            // Clearing auxDt lets the check after the loop tell whether rows
                            // remain unsaved. newFile makes the next row open the next part's
                            // workbook.
                            newFile = true;
                            auxDt = null;
                            contador = 0;

                            parte++;
                            contadorHojas++;
                        }
                    });
                }

                // contador is 0 both when no rows were fetched and when the final row completed a
                // save. In either case, for a single run, ShowFileExport receives null.
                if (contador == 0 && !isMulti)
                {
                    FinalFileName = null;
                }

                if (contadorHojas == 0)
                {
                    newFile = true;
                }

                // Example: 700,000 rows across months give Parte1 and Parte2 files of 300000 rows
                // each, and this block saves the remaining 100000 to the Parte3 file. With exactly
                // 600000 rows, auxDt is null here and nothing more is written.
                if (auxDt != null && workbook != null)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS2", StrValue = "Guardando información en disco" });
                    string _day2 = Fecha_inicial.Month.ToString().Length < 2 ? string.Format("0{0}", Fecha_inicial.Month.ToString()) : Fecha_inicial.Month.ToString();
                    // This sheet name uses unpadded month numbers and the "Fecha" prefix, for
                    // example "Fecha 1-3-2024-Parte3", unlike the "Mes" names of full blocks.
                    auxDt.TableName = string.Format("Fecha {0}-{1}-{2}-Parte{3}", Fecha_inicial.Month, fecha_final.Month, Fecha_inicial.Year, parte);
                    workbook.Worksheets.Add(auxDt);
                    workbook.SaveAs(FinalFileName);
                    newFile = true;
                }

                // Unlike ExportToExcel, the dialog appears only for a single run or the last run
                // of a chain.
                if (isthelast || !isMulti)
                {
                    System.Windows.Forms.MessageBox.Show("Proceso Finalizado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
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
                        VerifySelectProject(currentProject);
                    }
                    catch (Exception ex)
                    {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = string.Format("ExportToExcel: {0}", ex.Message) });
                    }
                }

                if (!isMulti)
                    ShowFileExport(FinalFileName);
            }
        }

        /// <summary>
        /// Same query over the whole range as the other overload, but the rows are written by
        /// CLS_Excel.ExportReportToExcelToTable using the supplied configuration, not by this
        /// method.
        /// </summary>
        public void ExportToExcelByFile(string FinalFileName, DateTime Fecha_inicial, DateTime fecha_final, string EntFed, string FhaPago, string RFC, CLS_ConfigExportExcel ConfigExportToExcel, bool isMulti = false, bool isthelast = false, int numVuelta = 0)
        {
            string currentProject = CONFIG.ProjectCode;

            try
            {
                int contadorHojas = 0;
                int contador = 0;
                int filaReco = 1;
                int parte = 1;

                CLS_gMaestraSAT_BAL MaestraBal = new CLS_gMaestraSAT_BAL();

                int currentmonth = 0;
                int currentyear = 0;
                string projectNow = string.Empty;
                string _FinalPath = FinalFileName;
                bool newFile = true;

                string pathconfempresas = Path.Combine(System.Windows.Forms.Application.StartupPath, "Temp");
                pathconfempresas = Path.Combine(pathconfempresas, "empresasConfig.xml");
                DataSet dsEmpresasConfig = null;

                if (File.Exists(pathconfempresas))
                {
                    dsEmpresasConfig = get_xml_data(pathconfempresas);
                }

                DataTable dtData = null;
                XLWorkbook workbook = null;
                if (string.IsNullOrWhiteSpace(projectNow))
                {
                    VerifySelectProject(currentProject);
                    projectNow = CONFIG.CONN_STRING_BOOK;
                }

                if (numVuelta == 0 || !isMulti) CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING" });

                if (Fecha_inicial.Month == fecha_final.Month)
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS", StrValue = "Nomina - " + fecha_final.ToString("MMMM") + "-" + Fecha_inicial.Year.ToString() });
                else
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS", StrValue = "Nomina - " + Fecha_inicial.ToString("MMMM") + "-" + fecha_final.ToString("MMMM") + "-" + Fecha_inicial.Year.ToString() });


                DataTable dt = new DataTable();
                DataTable dtRecibosNomina = new DataTable();
                dt = null;

                // Only this branch assigns dt, so when it does not run, nothing is exported and
                // only the closing steps run.
                if (CurrentSatellite == SatelliteType.AuditaNET)
                {
                    CLS_gMaestraSAT_BAL MaBAL = new CLS_gMaestraSAT_BAL();

                    if (FhaEmisionCheckEdit.Checked) { dt = MaBAL.GetNominaSAT(Fecha_inicial, fecha_final, EntFed, "1"); }
                    else { dt = GetNominaSATFhaPago(Fecha_inicial, fecha_final, EntFed, "1"); }
                }

                if (CurrentSatellite == SatelliteType.Guardata)
                {
                    m_gMaestraBAL = new CLS_gMaestraBAL();
                }

                if (dt != null && dt.Rows.Count > 0)
                {
                    // The export type is forced to ExportToDataToTable on the caller's
                    // configuration object before it is passed on, so the caller sees that value
                    // afterwards.
                    ConfigExportToExcel.ExportTypeToExcel = CLS_ConfigExportExcel.ExportType.ExportToDataToTable;
                    CLS_Excel.ExportReportToExcelToTable(CallBack, ConfigExportToExcel, dt);
                }

                // contador is never incremented in this overload, so in a single run FinalFileName
                // is always set to null before it reaches ShowFileExport.
                if (contador == 0 && !isMulti)
                {
                    FinalFileName = null;
                }

                if (contadorHojas == 0)
                {
                    newFile = true;
                }

                if (dtData != null && workbook != null)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS2", StrValue = "Guardando información en disco" });
                    string _day2 = Fecha_inicial.Month.ToString().Length < 2 ? string.Format("0{0}", Fecha_inicial.Month.ToString()) : Fecha_inicial.Month.ToString();
                    dtData.TableName = string.Format("Fecha {0}-{1}-{2}-Parte{3}", Fecha_inicial.Month, fecha_final.Month, Fecha_inicial.Year, parte);
                    workbook.Worksheets.Add(dtData);
                    workbook.SaveAs(FinalFileName);
                    newFile = true;
                }

                // The completion dialog is shown only for a single run or the last run of a chain,
                // even when no rows were found.
                if (isthelast || !isMulti)
                {
                    System.Windows.Forms.MessageBox.Show("Proceso Finalizado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch (Exception ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = string.Format("ExportToExcel: {0}", ex.Message) });
            }
            finally
            {
                // As in the other exports, the entry project is reselected and the splash closed
                // only on a single or final run. A failure while doing so is reported as ERROR.
                if (isthelast || !isMulti)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "HIDESPLASH" });
                    try
                    {
                        VerifySelectProject(currentProject);
                    }
                    catch (Exception ex)
                    {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = string.Format("ExportToExcel: {0}", ex.Message) });
                    }
                }

                if (!isMulti)
                    ShowFileExport(FinalFileName);
            }
        }
        #endregion

        /// <summary>
        /// Releases the designer-created components only on an explicit dispose, then lets the base
        /// form release its own resources.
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
