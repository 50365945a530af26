/*
 * Loads an Excel workbook whose non-empty sheets are each named by an invoicing date. It checks
 * each row's UUID and recomputed total against the gMaestraSat rows for that date, shows one
 * result grid per sheet in its own tab, and can export the results to a new workbook. Validation
 * runs on the UI thread: the Validar Excel button resets the 31 result tables in listTable,
 * Validar copies each sheet into TablaTemporal, and CrearTab runs ValidarExcel2 into
 * listTable[Pagina] and adds its grid. ListFechas keeps the sheet names in the same order, so the
 * export can name each output sheet after its source. The export runs on a thread through
 * CallBack, which reports back to EventCallBackGral, so the Load handler must have run first.
 */
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraTab;
using DevExpress.XtraTab.ViewInfo;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraSplashScreen;
using LORVAVEX.EVRERA.Controls;
using SpreadsheetGear;
using SpreadsheetGear.Data;
namespace AuditaNET.Forms.Utilerias
{
    public partial class xANU320011 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region Propiedades y Atributos

        /// <summary>
        /// Staging table for the sheet being validated. Its column order decides how sheet columns
        /// are mapped by position, and it is cleared and refilled for each sheet.
        /// </summary>
        DataTable TablaTemporal = new DataTable();
        /// <summary>
        /// tbvalidador and the two temp tables below get UUID, Procesado and Mensaje columns the
        /// first time a validation runs, and their rows are cleared on every run.
        /// </summary>
        DataTable tbvalidador = new DataTable();
        DataTable tbvalidadortemp = new DataTable();
        DataTable tbvalidadortemp1 = new DataTable();
        /// <summary>
        /// Wait form shown while validating. MessageToSplash creates it on demand, and CloseSplash
        /// disposes it and sets it back to null.
        /// </summary>
        private SplashScreenManager splash = null;
        /// <summary>
        /// Result tables, one per validated sheet in sheet order. Entry i belongs to ListFechas[i]
        /// and is filled while Pagina equals i.
        /// </summary>
        List<DataTable> listTable = new List<DataTable>();
        /// <summary>
        /// Names of the validated sheets, added in the same order as their result tables.
        /// </summary>
        List<string> ListFechas = new List<string>();
        /// <summary>
        /// Created in the Load handler. It carries progress, error and finish steps from the export
        /// thread to EventCallBackGral.
        /// </summary>
        LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack CallBack;

        /// <summary>
        /// Loading panel driven by the callback steps, separate from the wait form held in splash.
        /// </summary>
        private LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash Splash;
        private DevExpress.XtraGrid.GridControl control;
        private XtraTabPage page;
        private XtraTabPage savedTabPage;
        private int savedTabPageIndex;
        private string NameHoja;
        /// <summary>
        /// Index into listTable of the sheet being validated. Validar sets it and ValidarExcel2
        /// reads it.
        /// </summary>
        private int Pagina;
        /// <summary>
        /// Path picked through RutaButtonEdit. When it is set, the Validar Excel button skips its
        /// own file dialog.
        /// </summary>
        string ruta;

        /// <summary>
        /// Name of the current sheet, which ValidarExcel2 parses as a date.
        /// </summary>
        string FhaFacturacion;
        string nombrehoja;
        private DevExpress.XtraBars.BarButtonItem barButtonItem1;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup Root;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem;
        private DevExpress.XtraEditors.ButtonEdit RutaButtonEdit;
        private System.Windows.Forms.OpenFileDialog openFileDialog1;
        private DevExpress.XtraBars.BarButtonItem barButtonItem2;
        private XtraTabControl xtraTabControl1;
        private XtraTabPage xtraTabPage2;
        private DevExpress.XtraLayout.LayoutControl layoutControl2;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private XtraTabControl xtraTabControl2;
        private XtraTabPage HojaXstraTabPage;
        private DevExpress.XtraLayout.LayoutControl layoutControl3;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup2;
        #endregion
        /// <summary>
        /// Variable del diseñador requerida.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        public xANU320011()
        {
            //
            // Necesario para admitir el Diseñador de Windows Forms
            //
            InitializeComponent();
        }
        /// <summary>
        /// Validar matches these columns to sheet columns by position, so this order must follow
        /// the workbook's layout. No is int, the amounts are double and FHATIMBRADO is DateTime.
        /// </summary>
        private void CargarEstructuraTabla()
        {
            TablaTemporal.Columns.Add("No", typeof(int));
            TablaTemporal.Columns.Add("UUID");
            TablaTemporal.Columns.Add("RFCEmisor");
            TablaTemporal.Columns.Add("RfcReceptor");
            TablaTemporal.Columns.Add("Subtotal", typeof(double));
            TablaTemporal.Columns.Add("Total", typeof(double));
            TablaTemporal.Columns.Add("IVA", typeof(double));
            TablaTemporal.Columns.Add("IVAR", typeof(double));
            TablaTemporal.Columns.Add("ISRR", typeof(double));
            TablaTemporal.Columns.Add("IEPST", typeof(double));
            TablaTemporal.Columns.Add("IVAT", typeof(double));
            TablaTemporal.Columns.Add("ORIGEN");
            TablaTemporal.Columns.Add("FHATIMBRADO", typeof(DateTime));
            TablaTemporal.Columns.Add("Descuento", typeof(double));
        }   
        /// <summary>
        /// Resets what a previous run left behind (the tabs, the result tables and the sheet
        /// names), then validates either the path in ruta or a file picked here.
        /// </summary>
        private void barButtonItem1_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)

        {
            try
            {
                xtraTabControl2.TabPages.Clear();

                this.Cursor = Cursors.WaitCursor;
                bEnableEvents = false;
                ListFechas.Clear();
                listTable.Clear();
                // CrearTablas must run before CargarEstructura because the columns are added to
                // the freshly created tables. listTable was cleared just above, so no table gets
                // the columns twice.
                CrearTablas();
                CargarEstructura();
                MessageToSplash("Por favor espere...", "");
                // These staging tables keep their columns between runs, so their structure is
                // built only while it is still empty, and their rows are cleared every time.
                if (tbvalidador.Columns.Count==0) CargarEstructuraTablaGrid();                
                if (TablaTemporal.Columns.Count==0) CargarEstructuraTabla();
                if (tbvalidadortemp.Columns.Count == 0) CargarEstructuraTablaGridTemp();
                if (tbvalidadortemp1.Columns.Count == 0) CargarEstructuraTablaGridTemp1();                
                tbvalidador.Clear();
                TablaTemporal.Clear();
                tbvalidadortemp.Clear();
                tbvalidadortemp1.Clear();

                if (string.IsNullOrEmpty(ruta))
                {
                    // With no path in ruta the user is asked for a file. Cancelling the dialog
                    // leaves the tab control empty and validates nothing.
                    OpenFileDialog file = new OpenFileDialog { Filter = "Excel | *.xls;*.xlsx;", Title = "Seleccionar Archivo" };
                    if (file.ShowDialog() == DialogResult.OK)
                    {
                        string archivo = file.FileName;
                        if (File.Exists(archivo))
                        {
                            Validar(archivo);
                        }
                    }
                }
                else
                {
                    Validar(ruta);
                }
            }
            catch(Exception ex)
            {
                // Only the message is kept, prefixed with the handler name; the finally block
                // still restores the cursor and closes the wait form first.
                throw new Exception(string.Format("barButtonItem1_ItemClick: {0}", ex.Message));
            }
            finally
            {
                this.Cursor = Cursors.Default;
                bEnableEvents = false;
                CloseSplash();
            }
            
        }
      
        /// <summary>
        /// Validates the workbook: each sheet with rows is a day's report, named by its invoicing date, whose rows (in the
        /// columns of TablaTemporal, the first row holding the titles) are checked against the SAT master of that day on a
        /// tab of their own (CrearTab), one result table of listTable and one entry of ListFechas each.
        /// </summary>
        private void Validar(string archivo)
        {
            SpreadsheetGear.IWorkbook workbook = SpreadsheetGear.Factory.GetWorkbook(archivo);
            // FormattedText turns each worksheet into a DataTable named after the sheet, holding
            // the cells as formatted text.
            DataSet hojas = workbook.GetDataSet(SpreadsheetGear.Data.GetDataFlags.FormattedText);
            // The workbook can be closed at once because everything needed now lives in the
            // DataSet.
            workbook.Close();
            Pagina = 0;
            foreach (DataTable hoja in hojas.Tables)
            {
                if (hoja.Rows.Count == 0)
                    continue;
                // Stops once all 31 result tables are in use, so a 32nd sheet with rows and any
                // after it are not validated. ValidarColumnas is false when the first result table
                // has no columns.
                if (Pagina >= listTable.Count || !ValidarColumnas())
                    break;
                NameHoja = hoja.TableName;
                // The sheet name serves both as the invoicing date and as the tab title.
                FhaFacturacion = hoja.TableName;
                ListFechas.Add(NameHoja);
                TablaTemporal.Clear();
                foreach (DataRow fila in hoja.Rows)
                {
                    DataRow row = TablaTemporal.NewRow();
                    // Copies by position up to the narrower of the two tables. For example, a
                    // sheet with 10 columns fills No through IEPST and leaves IVAT, ORIGEN,
                    // FHATIMBRADO and Descuento null, and extra sheet columns are dropped. Blank
                    // or whitespace cells become DBNull.
                    for (int c = 0; c < Math.Min(hoja.Columns.Count, TablaTemporal.Columns.Count); c++)
                        row[c] = string.IsNullOrWhiteSpace(Convert.ToString(fila[c])) ? DBNull.Value : fila[c];
                    TablaTemporal.Rows.Add(row);
                }
                CrearTab(TablaTemporal, NameHoja);
                // The next sheet goes to the next result table.
                Pagina++;
            }
        }

        /// <summary>
        /// Empties the rows of every result table but keeps their columns.
        /// </summary>
        private void ClearTable()
        {
        foreach (DataTable Tabla in listTable )
            {
                Tabla.Clear();
            }
           
        }
        /// <summary>
        /// Appends 31 empty tables to listTable, the most sheets one validation can handle. It is
        /// only called right after listTable is cleared, so the list then holds exactly 31, and
        /// CargarEstructura supplies their columns.
        /// </summary>
        private void CrearTablas()
        {
            DataTable tb0 = new DataTable();
            listTable.Add(tb0);

            DataTable tb1 = new DataTable();
            listTable.Add(tb1);


            DataTable tb2 = new DataTable();
            listTable.Add(tb2);


            DataTable tb3 = new DataTable();
            listTable.Add(tb3);

            DataTable tb4 = new DataTable();
            listTable.Add(tb4);


            DataTable tb5 = new DataTable();
            listTable.Add(tb5);

            DataTable tb6 = new DataTable();
            listTable.Add(tb6);


            DataTable tb7 = new DataTable();
            listTable.Add(tb7);

            DataTable tb8 = new DataTable();
            listTable.Add(tb8);


            DataTable tb9 = new DataTable();
            listTable.Add(tb9);

            DataTable tb10 = new DataTable();
            listTable.Add(tb10);

            DataTable tb11 = new DataTable();
            listTable.Add(tb11);

            DataTable tb12 = new DataTable();
            listTable.Add(tb12);

            DataTable tb13 = new DataTable();
            listTable.Add(tb13);

            DataTable tb14 = new DataTable();
            listTable.Add(tb14);

            DataTable tb15 = new DataTable();
            listTable.Add(tb15);

            DataTable tb16 = new DataTable();
            listTable.Add(tb16);

            DataTable tb17 = new DataTable();
            listTable.Add(tb17);

            DataTable tb18 = new DataTable();
            listTable.Add(tb18);

            DataTable tb19 = new DataTable();
            listTable.Add(tb19);

            DataTable tb20 = new DataTable();
            listTable.Add(tb20);

            DataTable tb21 = new DataTable();
            listTable.Add(tb21);

            DataTable tb22 = new DataTable();
            listTable.Add(tb22);

            DataTable tb23 = new DataTable();
            listTable.Add(tb23);

            DataTable tb24 = new DataTable();
            listTable.Add(tb24);

            DataTable tb25 = new DataTable();
            listTable.Add(tb25);

            DataTable tb26 = new DataTable();
            listTable.Add(tb26);

            DataTable tb27 = new DataTable();
            listTable.Add(tb27);

            DataTable tb28 = new DataTable();
            listTable.Add(tb28);

            DataTable tb29 = new DataTable();
            listTable.Add(tb29);

            DataTable tb30 = new DataTable();
            listTable.Add(tb30);
        }
        /// <summary>
        /// Runs on the thread started by barButtonItem2_ItemClick and reaches the form through
        /// CallBack events, apart from the message boxes. Non-empty result tables become sheets in
        /// order, each named from ListFechas with the same counter. The names line up because
        /// Validar fills tables and names together and each validated sheet yields at least one
        /// result row.
        /// </summary>
        public void ExportExcel(string FinalFileName)
        {
            try
            {
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "PROGRESS",
                    StrValue = "Guardando Información"
                });

                int numero = 0, numi = 1;
                // A new workbook starts with one worksheet, so the first table reuses sheet 0 and
                // each later table adds a sheet.
                SpreadsheetGear.IWorkbook workbook = SpreadsheetGear.Factory.GetWorkbook();

                foreach (var Tabla in listTable)
                {
                    if (Tabla.Rows.Count > 0)
                    {
                        if (numero != 0)
                        {
                            workbook.Worksheets.Add();
                        }
                        IWorksheet worksheet = workbook.Worksheets[numero];
                        IRange cells = worksheet.Cells["A1"];
                        // The table is written from A1 with every value set as text.
                        cells.CopyFromDataTable(Tabla, SetDataFlags.AllText);
                        worksheet.UsedRange.Columns.AutoFit();
                        worksheet.Name = $"{ListFechas[numero]}";

                        numero++;
                        numi++;
                    }
                }
                if (numero == 0)
                {
                    MessageBox.Show("No se encontró información en el periodo seleccionado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    // No file is written. A null name makes File.Exists false, so ShowFileExport
                    // in the finally block offers nothing.
                    FinalFileName = null;
                }
                else
                {
                    // Excel8 is the 97-2003 binary format, written for .xls. OpenXMLWorkbook is
                    // written when the extension chosen in the save dialog is .xlsx.
                    workbook.SaveAs(FinalFileName, string.Equals(Path.GetExtension(FinalFileName), ".xlsx", StringComparison.OrdinalIgnoreCase) ? SpreadsheetGear.FileFormat.OpenXMLWorkbook : SpreadsheetGear.FileFormat.Excel8);
                    workbook.Close();
                }

                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "FINISHED",

                });

            }
            catch (Exception ex)
            {
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "ERROR",

                    MssgGral = $"ExportToExcel: {ex.Message}"

                });
            }
            finally
            {
                // The panel is hidden and the open-file offer is made whether the export worked or
                // failed. An error while opening the file is also reported as an ERROR step.
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "HIDESPLASH",
                });
                try
                {
                    this.ShowFileExport(FinalFileName);
                }
                catch (Exception ex)
                {
                    this.CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "ERROR",
                        MssgGral = $"ExportToExcel: {ex.Message}"
                    });
                }
            }

        }

        /// <summary>
        /// Asks to open the file only when it exists, so a cancelled or failed save shows no
        /// prompt. A failure while opening is rethrown with its message only.
        /// </summary>
        public void ShowFileExport(string FinalFileName)
        {
            if (File.Exists(FinalFileName))
            {
                if (MessageBox.Show($"Información exportada, ¿Desea abrir el archivo Excel?\n", "Seleccione una opción", MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    try
                    {
                        CLS_Excel.OpenExcelFile(FinalFileName);
                    }
                    catch (Exception ex)
                    {
                        throw new Exception(ex.Message);
                    }
                }
            }

        }

        /// <summary>
        /// Only the first result table decides: the result is true when it has columns and false
        /// when it has none. With an empty list the loop does not run and the result is false.
        /// </summary>
        private bool ValidarColumnas()
        {
            foreach (DataTable temp in listTable)
            {
                if (temp.Columns.Count > 0)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
            return false;
        }
        /// <summary>
        /// Validates the rows now in TablaTemporal and shows the result table in a new tab whose
        /// title and name are the sheet name. BeginUpdate and EndUpdate hold back repainting while
        /// the page is added, and errors are rethrown with a CrearTab prefix.
        /// </summary>
        private void CrearTab(DataTable tablaTemporal, string nombre)
        {
           
            try
            {
                Stopwatch stopwatch = new Stopwatch();
                stopwatch.Start();
                
                var tb = ValidarExcel2(TablaTemporal);
                 
                this.xtraTabControl2.BeginUpdate();
                var pagefin = new DevExpress.XtraTab.XtraTabPage();
                var  control = new DevExpress.XtraGrid.GridControl { Dock = System.Windows.Forms.DockStyle.Fill, Name = nombre };
                control.DataSource = tb;
                control.Refresh();
                pagefin.Controls.Add(control);
                
                pagefin.Text = nombre;
                pagefin.Name = nombre;
                xtraTabControl2.TabPages.Add(pagefin);
                this.xtraTabControl2.EndUpdate();
                stopwatch.Stop();
            }
            catch (Exception ex)
            {

                throw new Exception(string.Format("CrearTab: {0}", ex.Message));
            }
            
        }
        /// <summary>
        /// Creates the wait form on first use, shows it if hidden and updates its texts. It is
        /// called for every UUID, so the description follows the row being checked.
        /// </summary>
        private void MessageToSplash(string _caption, string _description)
        {
            if (this.splash == null)
                this.splash = new SplashScreenManager((Form)this, typeof(WaitForm1), false, false);
            if (!this.splash.IsSplashFormVisible)
                this.splash.ShowWaitForm();
            this.splash.SetWaitFormCaption(_caption);
            this.splash.SetWaitFormDescription(_description);
        }
        /// <summary>
        /// Disposes the manager and clears the field, so the next MessageToSplash builds a new one.
        /// </summary>
        private void CloseSplash()
        {
            if (this.splash != null)
            {
                if (this.splash.IsSplashFormVisible)
                    this.splash.CloseWaitForm();
                splash.Dispose();
                splash = null;
            }
        }
     
        /// <summary>
        /// Fills listTable[Pagina] with one UUID/Procesado/Mensaje row per source row, in source
        /// order. The master rows for the sheet's date are read once and searched in memory for
        /// each UUID, using only the first match. A row is OK when the SAT total and the recomputed
        /// total agree once both are rounded to 2 decimals.
        /// </summary>
        private DataTable ValidarExcel2(DataTable tablaTemporal)
        {
            try
            {

                // Removes rows left in this table while keeping its three columns.
                listTable[Pagina].Clear();
                // The sheet name must parse as a date in the current culture; otherwise the
                // exception is rewrapped and the sheet gets no tab.
                DateTime Fecha = DateTime.Parse(FhaFacturacion);
                // Both bounds are the same day, so this selects the rows whose FechaFacturacionSAT
                // falls on that date, whatever its time.
                var comando = "select * from gMaestraSat where  (Convert(date,FechaFacturacionSAT)) between '" + Fecha.ToString("yyyy/MM/dd") + "' and '" + Fecha.ToString("yyyy/MM/dd") + "'";
                var dt = SqlHelper.ExecuteDatatable(comando, CONFIG.SystemConnectionString);

                foreach (DataRow dr in tablaTemporal.Rows)
                {
                    DataRow row = listTable[Pagina].NewRow();
                    var uuid = dr["UUID"].ToString();
                    // Single quotes are doubled so that a UUID containing one still forms a valid
                    // filter literal.
                    var findrows = dt.Select($"UUIDSAT = '{uuid.Replace("'", "''")}'");
                    MessageToSplash("Por favor espere...", "Procesando UUID: " + dr["UUID"].ToString());
                    if (findrows.Count() > 0)
                    {
                        var total = double.Parse(findrows[0]["TotalSat"].ToString());
                        // In a matched row every amount is parsed from text. A blank cell was
                        // stored as DBNull, whose text is empty, so double.Parse throws and the
                        // whole sheet fails.
                        var IVA = (double.Parse(dr["IVAR"].ToString()) + double.Parse(dr["ISRR"].ToString())); //Suma del IVA y el ISR retenidos
                        var IVAISR = (double.Parse(dr["IEPST"].ToString()) + (double.Parse(dr["IVAT"].ToString())));
                        var descuento = double.Parse(dr["Descuento"].ToString());
                        // SubTotal finds the Subtotal column because DataTable column lookup falls
                        // back to a case-insensitive match.
                        var subtotal = (double.Parse(dr["SubTotal"].ToString()));
                        // Example: Subtotal 1000, Descuento 100, IEPST 0, IVAT 144, IVAR 96 and
                        // ISRR 10 give (1000 - 100) + 144 - 106 = 938, so a TotalSat of 938.00 is
                        // OK and 938.01 is an Error.
                        var TotalFinal = (subtotal - descuento) + IVAISR - IVA;
                        row["UUID"] = dr["UUID"].ToString();
                        row["Procesado"] = Math.Round(total, 2) == Math.Round(TotalFinal, 2) ? "OK" : "Error";
                        row["Mensaje"] = row["Procesado"].ToString() == "Error" ? $"El total no del reporte:{Math.Round(TotalFinal, 2)} es diferente al Total SAT: {Math.Round(total, 2)}  " : "Campos Validados";
                    }
                    else
                    {
                        row["UUID"] = dr["UUID"].ToString();
                        row["Procesado"] = "Error";
                        row["Mensaje"] = "No se encontro UUID en la gMaestraSat";
                    }
                    listTable[Pagina].Rows.Add(row);
                    listTable[Pagina].AcceptChanges();
                }

                return listTable[Pagina];
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("proceso crear table: {0}", ex.Message));
            }
        }
     
        /// <summary>
        /// Replaces tbvalidador with a new table holding the three result columns. barButtonItem1
        /// calls it only while the table has no columns.
        /// </summary>
        private void CargarEstructuraTablaGrid()
        {
            tbvalidador = new DataTable();
            tbvalidador.Columns.Add("UUID");
            tbvalidador.Columns.Add("Procesado");
            tbvalidador.Columns.Add("Mensaje");
        }
        private void CargarEstructuraTablaGridTemp()
        {
            tbvalidadortemp = new DataTable();
            tbvalidadortemp.Columns.Add("UUID");
            tbvalidadortemp.Columns.Add("Procesado");
            tbvalidadortemp.Columns.Add("Mensaje");
        }
        private void CargarEstructuraTablaGridTemp1()
        {
            tbvalidadortemp1 = new DataTable();
            tbvalidadortemp1.Columns.Add("UUID");
            tbvalidadortemp1.Columns.Add("Procesado");
            tbvalidadortemp1.Columns.Add("Mensaje");
        }
        /// <summary>
        /// Adds UUID, Procesado and Mensaje to every result table. Columns.Add throws on a
        /// duplicate name, so this must only run on tables that have no columns yet, as they are
        /// right after CrearTablas.
        /// </summary>
        private void CargarEstructura()
        {
            foreach (DataTable Tabla in listTable)
            {
                Tabla.Columns.Add("UUID");                                
                Tabla.Columns.Add("Procesado");
                Tabla.Columns.Add("Mensaje");
            }
        }

        /// <summary>
        /// Must run before any export, because it creates Splash and CallBack and routes CallBack's
        /// events to EventCallBackGral.
        /// </summary>
        private void xANU320011_Load(object sender, EventArgs e)
        {
            Splash = new LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.DEFULAT, HorzAlignment.Default);
            CallBack = new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack();
            this.CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(EventCallBackGral);
        }
        /// <summary>
        /// Returns the chosen path, or an empty string when the dialog is cancelled. FilterIndex 1
        /// makes .xls the preselected type.
        /// </summary>
        public string CreateNameAndSelectPathFile()
        {
            SaveFileDialog saveDialog = new SaveFileDialog();
            saveDialog.Filter = "Documentos de Excel 97(*.xls)|*.xls|Documentos de Excel(*.xlsx)|*.xlsx";
            saveDialog.FilterIndex = 1;
            saveDialog.RestoreDirectory = true;
            saveDialog.Title = "Ingrese el nombre del archivo";
            saveDialog.ShowDialog();
            return saveDialog.FileName;
        }
        
        /// <summary>
        /// listTable only has entries once the Validar Excel button has been used, so an untouched
        /// form shows a message instead. The export itself runs on a separate thread handed to
        /// CallBack.
        /// </summary>
        private void barButtonItem2_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (listTable.Count > 0)
            {
                var FinalFileName = this.CreateNameAndSelectPathFile();
                if (string.IsNullOrEmpty(FinalFileName)) return;
                CallBack.RunMethod(new Thread(() => ExportExcel(FinalFileName)));
            }
            else
            {
                MessageBox.Show("No se a Ejecutado la Validación de un Excel");
            }


        }
        /// <summary>
        /// Maps each StepCustom value to UI changes. ExportExcel sends PROGRESS, HIDESPLASH, ERROR
        /// and FINISHED, and a null Response or an unlisted step does nothing.
        /// </summary>
        private void EventCallBackGral(object sender, CLS_BackgroundResponse e)
        {
            if (e.Response != null)
            {
                switch (e.Response.StepCustom)
                {
                    case "PROGRAMMESSAGE":
                        this.SetProgramMessage(e.Response.MssgGral);                        
                        break;
                    case "WAITGRID":
                        this.bEnableEvents = false;
                        this.Splash.Show("Espere un momento", e.Response.StrValue);
                        break;
                    case "NOWAITGRID":
                        this.bEnableEvents = true;
                        this.Splash.Hide();
                        break;
                    case "SHOWMSSG":
                        this.SetProgramMessage(e.Response.MssgGral);
                        MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                    case "SHOWSPLASH":
                        this.Splash.Show(e.Response.MssgGral, e.Response.MssgDet);
                        break;
                    case "HIDESPLASH":
                        this.Splash.Hide();
                        break;
                    case "SHOWLOADING":
                        this.Cursor = Cursors.WaitCursor;
                        this.bEnableEvents = true;
                        this.Splash.SetProgressValue(0);
                        this.Splash.Show("Espere un momento", "Procesando...");
                        break;
                    case "PROGRESS":
                        // Shows StrValue after a fixed prefix. During export this reads
                        // "Procesando registros del Guardando Información".
                        this.Splash.SetDescription($"Procesando registros del {e.Response.StrValue}");
                        break;
                    case "ERROR":
                        this.bEnableEvents = true;
                        this.Splash.Hide();
                        MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                    case "FINISHED":
                        this.bEnableEvents = false;
                        this.Cursor = Cursors.Default;
                        this.Splash.Hide();

                        break;
                }
            }
        }

        private void xtraTabPage1_Paint(object sender, PaintEventArgs e)
        {

        }

        /// <summary>
        /// Double-clicking the editor and pressing its button both pick a file and store it in
        /// ruta. Typing in the editor does not change ruta.
        /// </summary>
        private void RutaButtonEdit_DoubleClick(object sender, EventArgs e)
        {
            OpenFileDialog file = new OpenFileDialog { Filter = "Excel | *.xls;*.xlsx;", Title = "Seleccionar Archivo" };
            if (file.ShowDialog() == DialogResult.OK)
            {
                var archivo = file.FileName;
                this.RutaButtonEdit.Text = archivo;
                this.ruta = archivo;
            }
        }

        private void RutaButtonEdit_ButtonPressed(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            OpenFileDialog file = new OpenFileDialog { Filter = "Excel | *.xls;*.xlsx;", Title = "Seleccionar Archivo" };
            if (file.ShowDialog() == DialogResult.OK)
            {
                var archivo = file.FileName;
                this.RutaButtonEdit.Text = archivo;
                this.ruta = archivo;
            }
        }

        /// <summary>
        /// Limpiar los recursos que se estén utilizando.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Código generado por el Diseñador de Windows Forms

        /// <summary>
        /// Designer layout: the Validar Excel and Exportar Excel ribbon buttons, the path editor
        /// above xtraTabControl2 where result tabs are added, and the event hookups for both
        /// buttons, the editor and Load.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANU320011));
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.barButtonItem1 = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageGroup2 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.barButtonItem2 = new DevExpress.XtraBars.BarButtonItem();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.layoutControl2 = new DevExpress.XtraLayout.LayoutControl();
            this.xtraTabControl2 = new DevExpress.XtraTab.XtraTabControl();
            this.HojaXstraTabPage = new DevExpress.XtraTab.XtraTabPage();
            this.layoutControl3 = new DevExpress.XtraLayout.LayoutControl();
            this.layoutControlGroup2 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.RutaButtonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.Root = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
            this.xtraTabControl1 = new DevExpress.XtraTab.XtraTabControl();
            this.xtraTabPage2 = new DevExpress.XtraTab.XtraTabPage();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl2)).BeginInit();
            this.layoutControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.xtraTabControl2)).BeginInit();
            this.xtraTabControl2.SuspendLayout();
            this.HojaXstraTabPage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RutaButtonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Root)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.xtraTabControl1)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ApplicationButtonImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image")));
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.barButtonItem1,
            this.barButtonItem2});
            this.RibbonControl.MaxItemId = 11;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
            this.RibbonControl.SearchEditItem.EditWidth = 150;
            this.RibbonControl.SearchEditItem.Id = -5000;
            this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.RibbonControl.Size = new System.Drawing.Size(800, 141);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.layoutControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 141);
            this.ClientPanel.Size = new System.Drawing.Size(800, 351);
            // 
            // GeneralSmallImageCollection
            // 
            this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
            this.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
            // 
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1,
            this.ribbonPageGroup2});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Herramientas";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.barButtonItem1);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Herramientas";
            // 
            // barButtonItem1
            // 
            this.barButtonItem1.Caption = "Validar Excel";
            this.barButtonItem1.Id = 9;
            this.barButtonItem1.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("barButtonItem1.ImageOptions.Image")));
            this.barButtonItem1.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("barButtonItem1.ImageOptions.LargeImage")));
            this.barButtonItem1.Name = "barButtonItem1";
            this.barButtonItem1.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItem1_ItemClick);
            // 
            // ribbonPageGroup2
            // 
            this.ribbonPageGroup2.ItemLinks.Add(this.barButtonItem2);
            this.ribbonPageGroup2.Name = "ribbonPageGroup2";
            this.ribbonPageGroup2.Text = "Exportar";
            // 
            // barButtonItem2
            // 
            this.barButtonItem2.Caption = "Exportar Excel";
            this.barButtonItem2.Id = 10;
            this.barButtonItem2.ImageOptions.SvgImage = ((DevExpress.Utils.Svg.SvgImage)(resources.GetObject("barButtonItem2.ImageOptions.SvgImage")));
            this.barButtonItem2.Name = "barButtonItem2";
            this.barButtonItem2.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItem2_ItemClick);
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.layoutControl2);
            this.layoutControl1.Controls.Add(this.RutaButtonEdit);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.Root = this.Root;
            this.layoutControl1.Size = new System.Drawing.Size(800, 351);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // layoutControl2
            // 
            this.layoutControl2.Controls.Add(this.xtraTabControl2);
            this.layoutControl2.Location = new System.Drawing.Point(12, 36);
            this.layoutControl2.Name = "layoutControl2";
            this.layoutControl2.Root = this.layoutControlGroup1;
            this.layoutControl2.Size = new System.Drawing.Size(776, 303);
            this.layoutControl2.TabIndex = 5;
            this.layoutControl2.Text = "layoutControl2";
            // 
            // xtraTabControl2
            // 
            this.xtraTabControl2.Location = new System.Drawing.Point(12, 12);
            this.xtraTabControl2.Name = "xtraTabControl2";
            this.xtraTabControl2.SelectedTabPage = this.HojaXstraTabPage;
            this.xtraTabControl2.Size = new System.Drawing.Size(752, 279);
            this.xtraTabControl2.TabIndex = 4;
            this.xtraTabControl2.TabPages.AddRange(new DevExpress.XtraTab.XtraTabPage[] {
            this.HojaXstraTabPage});
            // 
            // HojaXstraTabPage
            // 
            this.HojaXstraTabPage.Controls.Add(this.layoutControl3);
            this.HojaXstraTabPage.Name = "HojaXstraTabPage";
            this.HojaXstraTabPage.Size = new System.Drawing.Size(750, 254);
            this.HojaXstraTabPage.Text = "Hojas";
            // 
            // layoutControl3
            // 
            this.layoutControl3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl3.Location = new System.Drawing.Point(0, 0);
            this.layoutControl3.Name = "layoutControl3";
            this.layoutControl3.Root = this.layoutControlGroup2;
            this.layoutControl3.Size = new System.Drawing.Size(750, 254);
            this.layoutControl3.TabIndex = 0;
            this.layoutControl3.Text = "layoutControl3";
            // 
            // layoutControlGroup2
            // 
            this.layoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup2.GroupBordersVisible = false;
            this.layoutControlGroup2.Name = "layoutControlGroup2";
            this.layoutControlGroup2.Size = new System.Drawing.Size(750, 254);
            this.layoutControlGroup2.TextVisible = false;
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem2});
            this.layoutControlGroup1.Name = "layoutControlGroup1";
            this.layoutControlGroup1.Size = new System.Drawing.Size(776, 303);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.xtraTabControl2;
            this.layoutControlItem2.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(756, 283);
            this.layoutControlItem2.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem2.TextVisible = false;
            // 
            // RutaButtonEdit
            // 
            this.RutaButtonEdit.Location = new System.Drawing.Point(45, 12);
            this.RutaButtonEdit.MenuManager = this.RibbonControl;
            this.RutaButtonEdit.Name = "RutaButtonEdit";
            this.RutaButtonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.RutaButtonEdit.Size = new System.Drawing.Size(743, 20);
            this.RutaButtonEdit.StyleController = this.layoutControl1;
            this.RutaButtonEdit.TabIndex = 4;
            this.RutaButtonEdit.ButtonPressed += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.RutaButtonEdit_ButtonPressed);
            this.RutaButtonEdit.DoubleClick += new System.EventHandler(this.RutaButtonEdit_DoubleClick);
            // 
            // Root
            // 
            this.Root.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.Root.GroupBordersVisible = false;
            this.Root.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem,
            this.layoutControlItem1});
            this.Root.Name = "Root";
            this.Root.Size = new System.Drawing.Size(800, 351);
            this.Root.TextVisible = false;
            // 
            // layoutControlItem
            // 
            this.layoutControlItem.Control = this.RutaButtonEdit;
            this.layoutControlItem.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem.Name = "layoutControlItem";
            this.layoutControlItem.Size = new System.Drawing.Size(780, 24);
            this.layoutControlItem.Text = "Ruta :";
            this.layoutControlItem.TextSize = new System.Drawing.Size(30, 13);
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.layoutControl2;
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 24);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(780, 307);
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // openFileDialog1
            // 
            this.openFileDialog1.FileName = "openFileDialog1";
            // 
            // xtraTabControl1
            // 
            this.xtraTabControl1.Location = new System.Drawing.Point(40, 29);
            this.xtraTabControl1.Name = "xtraTabControl1";
            this.xtraTabControl1.Size = new System.Drawing.Size(709, 96);
            this.xtraTabControl1.TabIndex = 0;
            // 
            // xtraTabPage2
            // 
            this.xtraTabPage2.Name = "xtraTabPage2";
            this.xtraTabPage2.Size = new System.Drawing.Size(678, 114);
            // 
            // xANU320011
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(800, 516);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANU320011.IconOptions.Icon")));
            this.IsMdiContainer = true;
            this.Name = "xANU320011";
            this.Text = "xANU320011";
            this.Load += new System.EventHandler(this.xANU320011_Load);
            this.Controls.SetChildIndex(this.RibbonControl, 0);
            this.Controls.SetChildIndex(this.ClientPanel, 0);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl2)).EndInit();
            this.layoutControl2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.xtraTabControl2)).EndInit();
            this.xtraTabControl2.ResumeLayout(false);
            this.HojaXstraTabPage.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RutaButtonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Root)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.xtraTabControl1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
